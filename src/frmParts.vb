''' <summary>
''' Anchor buttons carry Tag 0 to 8 row by row from top-left, which starts checked.
''' </summary>
Public Class frmParts

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

End Class
