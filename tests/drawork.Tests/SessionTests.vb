Public Class SessionTests

    Private Shared Function Handle0(ByVal h As Harness) As Point
        Return CType(h.GetF("lblPlace"), Label())(0).Location
    End Function

    Private Shared Function Expected(ByVal h As Harness, ByVal x As Single, ByVal y As Single) As Point
        Dim zm As Single = CSng(h.GetF("zmpower"))
        Dim ofs As Point = CType(h.GetF("picOffset"), Point)
        Return New Point(CInt(x * zm) + ofs.X - 2, CInt(y * zm) + ofs.Y - 2)
    End Function

    <Fact>
    Public Sub HandlesFollowSheetOnResizeAndScroll()
        Using h As New Harness()
            h.F.Size = New Size(600, 600)
            h.DrawBox(h.F.radModeRectangle, 40, 60, 120, 100)
            h.Click(80, 80)
            Dim before As Point = CType(h.GetF("picOffset"), Point)
            h.F.Size = New Size(1000, 1000)
            Application.DoEvents()
            Assert.NotEqual(before, CType(h.GetF("picOffset"), Point))
            Assert.Equal(Expected(h, 40, 60), Handle0(h))
            h.F.cboZoom.SelectedIndex = 1
            Harness.Scroll(h.F.hscrMain, 90)
            Assert.Equal(Expected(h, 40, 60), Handle0(h))
            Harness.Scroll(h.F.vscrMain, 70)
            Assert.Equal(New Point(128 - 90, 128 - 70), CType(h.GetF("picOffset"), Point))
            Assert.Equal(Expected(h, 40, 60), Handle0(h))
        End Using
    End Sub

End Class
