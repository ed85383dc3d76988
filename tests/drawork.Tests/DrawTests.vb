Public Class DrawTests

    <Fact>
    Public Sub StartShowsSheetToDrawOn()
        Using h As New Harness()
            Assert.True(h.F.Visible)
            Assert.NotNull(h.F.pctMain.Image)
            Assert.Equal(400.0F, CType(h.GetF("Siz"), SizeF).Width)
            Assert.False(String.IsNullOrEmpty(h.F.lblStatus.Text.Trim()))
        End Using
    End Sub

    <Fact>
    Public Sub RectangleByTwoClicks()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            Dim f As clsFigure = Assert.Single(h.Figs)
            Assert.Equal(clsFigure.EFKIND.FRECTANGLE, f.FKind)
            Assert.Equal(New PointF(20, 30), f.O)
            Assert.Equal(100.0F, f.U.X)
            Assert.Equal(50.0F, f.V.Y)
        End Using
    End Sub
End Class
