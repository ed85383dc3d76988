Public Class InternalsTests

    Private Shared Function Parts(ByVal h As Harness) As String
        Dim par() As mdlMain.TImport = CType(h.GetF("Par"), mdlMain.TImport())
        Dim s As String = ""
        For i As Integer = 0 To CInt(h.GetF("ParNum")) - 1
            s &= "[" & par(i).SI & "," & par(i).PFNum & "]"
        Next
        Return s
    End Function

    <Fact>
    Public Sub CopyPasteKeepsEveryGroupStartingAtOneFigure()
        Using h As New Harness()
            h.F.radModeFunc.Checked = True
            h.Click(100, 100)
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cboFuncZoomX.Text = "10" : d.cboFuncZoomY.Text = "10"
                                            d.cboTDomStart.Text = "-5" : d.cboTDomEnd.Text = "5"
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.Click(200, 200)
            h.DrawBox(h.F.radModeRectangle, 300, 100, 350, 150)
            h.Click(150, 150)
            h.Key(Keys.ControlKey, True) : h.Click(320, 120) : h.Key(Keys.ControlKey, False)
            h.F.mnuGroupN.PerformClick()
            Assert.Equal("[0,2][0,3]", Parts(h))
            h.F.mnuCopy.PerformClick()
            h.Mouse("Move", 50, 250)
            h.F.mnuPaste.PerformClick()
            Assert.Equal("[0,2][0,3][3,2][3,3]", Parts(h))
            ' Ungrouped, the pasted graph still owns its line.
            h.F.mnuGroupR.PerformClick()
            Assert.Equal("[0,2][0,3][3,2]", Parts(h))
        End Using
    End Sub

    <Fact>
    Public Sub PieToLinesLeavesTheLastGroupAlone()
        Using h As New Harness()
            h.DrawBox(h.F.radModeEllipse, 200, 100, 300, 150)
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cheClose.Checked = True
                                            d.cboAngleEnd.Text = "270"
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.Click(220, 135)
            h.F.mnuFig.PerformClick()
            h.DrawBox(h.F.radModeRectangle, 10, 10, 50, 50)
            h.DrawBox(h.F.radModeRectangle, 100, 10, 150, 50)
            h.Click(30, 30)
            h.Key(Keys.ControlKey, True) : h.Click(120, 30) : h.Key(Keys.ControlKey, False)
            h.F.mnuGroupN.PerformClick()
            h.Click(220, 135)
            h.F.mnuToLine.PerformClick()
            Assert.Equal(4, h.Figs.Length)
            Assert.Equal("[1,2]", Parts(h))
            Assert.Equal(2, h.SelNum)
        End Using
    End Sub

End Class
