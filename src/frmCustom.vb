''' <summary>
''' Declares the public class frmCustom; this body defines no members, fields or behavior.
''' </summary>
Public Class frmCustom

End Class
