Option Strict Off
Option Explicit On
Imports System.Drawing.Imaging

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "

#End Region

#Region " Windows Form Designer generated code "

#End Region

#Region "Windows Form Designer generated code "

#End Region
End Class
