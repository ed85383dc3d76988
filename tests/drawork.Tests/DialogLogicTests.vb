Public Class DialogLogicTests

    ''' <summary>Puts drawork.ini back as it was, since the dialogs write the next defaults into it.</summary>
    Private Class IniKeep
        Implements IDisposable
        Private Shared ReadOnly IniPath As String = Path.Combine(Application.StartupPath, "drawork.ini")
        Private ReadOnly bytes() As Byte = If(File.Exists(IniPath), File.ReadAllBytes(IniPath), Nothing)
        Public Sub Dispose() Implements IDisposable.Dispose
            If bytes Is Nothing Then File.Delete(IniPath) Else File.WriteAllBytes(IniPath, bytes)
        End Sub
    End Class

    <Fact>
    Public Sub DecimalSheetSizeIsKeptForTheNextNewDrawing()
        Using keep As New IniKeep(), h As New Harness()
            Harness.OnDialog(Of frmParts)(Sub(d)
                                              d.txtWidth.Text = "210.5"
                                              d.txtHeight.Text = "297.25"
                                              d.btnOK.PerformClick()
                                          End Sub)
            h.F.mnuParts.PerformClick()
            h.SetF("dirty", False)
            h.F.mnuNew.PerformClick()
            Assert.Equal(New SizeF(210.5F, 297.25F), CType(h.GetF("Siz"), SizeF))
        End Using
    End Sub

End Class
