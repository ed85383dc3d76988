Partial Public Class frmMain
    Inherits Form

#Region "PS文字列構造体"
    ''' <summary>
    ''' Value type: an element read from a list is a copy, so edits must be stored back.
    ''' </summary>
    Private Structure TWord
        Public Str As String
        Public Kind As clsPSFont.EFONT
        Public Siz As Single
        Public Fnt As Font
        Public SF As StringFormat
        Public Ofs As RectangleF
        Public Rect As RectangleF
        Public BL As Single
    End Structure
#End Region

End Class
