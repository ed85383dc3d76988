Public Class DialogLogicTests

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
