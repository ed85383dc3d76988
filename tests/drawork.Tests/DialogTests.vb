Public Class DialogTests

    ''' <summary>Presses OK on the next colour dialog, which opens on the colour the caller gave it.</summary>
    Private Shared Sub OnColorDialogOK()
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms
                                     If frm.Visible AndAlso Not TypeOf frm Is frmFig AndAlso Not TypeOf frm Is frmMain Then
                                         tmr.Stop() : tmr.Dispose()
                                         ClickButton(frm, "OK")
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tmr.Start()
    End Sub

    Private Shared Function ClickButton(ByVal c As Control, ByVal text As String) As Boolean
        For Each k As Control In c.Controls
            If TypeOf k Is Button AndAlso k.Text = text Then CType(k, Button).PerformClick() : Return True
            If ClickButton(k, text) Then Return True
        Next
        Return False
    End Function

    <Fact>
    Public Sub FigDialogSetsLineProperties()
        Using h As New Harness()
            h.F.radModeLine.Checked = True
            h.Click(20, 20)
            h.Key(Keys.ControlKey, True) : h.Click(100, 20) : h.Key(Keys.ControlKey, False)
            h.Click(100, 60)
            h.F.radModeArea.Checked = True
            h.F.mnuAll.PerformClick()
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cboLKind.SelectedIndex = 2
                                            d.cboLWidth.Text = "2.5"
                                            d.cboArrow.SelectedIndex = 2
                                            d.cheCurve.Checked = True
                                            d.cheClose.Checked = True
                                            d.cheUnlock.Checked = True
                                            d.lblColor.BackColor = Color.Blue
                                            OnColorDialogOK()
                                            d.cboColor.SelectedIndex = 1
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.F.mnuFig.PerformClick()
            Dim f As clsFigure = h.Figs(0)
            Assert.Equal(clsFigure.LINEKIND.DOT, f.Dot)
            Assert.Equal(2.5F, f.LWidth)
            Assert.Equal(CByte(2), f.Arrow)
            Assert.True(f.Curved)
            Assert.True(f.Closed)
            Assert.True(f.Unlocked)
            Assert.True(f.Stroked)
            Assert.Equal(ColorTranslator.ToWin32(Color.Blue), f.SColor)
        End Using
    End Sub

    <Fact>
    Public Sub FigDialogLeavesMixedColoursAlone()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 20, 80, 80)
            h.DrawBox(h.F.radModeRectangle, 120, 20, 180, 80)
            Dim a As clsFigure = h.Figs(0), b As clsFigure = h.Figs(1)
            a.Stroked = True : a.SColor = ColorTranslator.ToWin32(Color.Red)
            b.Stroked = True : b.SColor = ColorTranslator.ToWin32(Color.Blue)
            b.Filled = True : b.FColor = ColorTranslator.ToWin32(Color.Green)
            b.LWidth = 3
            h.F.mnuAll.PerformClick()
            Dim shown As String = Nothing
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            shown = d.cboColor.Text & "|" & d.cboFColor.Text & "|" & d.cboLWidth.Text
                                            d.cboRoundX.Text = "0.2"
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.F.mnuFig.PerformClick()
            Assert.Equal(INDETERMINATESTRING & "|" & INDETERMINATESTRING & "|" & INDETERMINATESTRING, shown)
            Assert.Equal(ColorTranslator.ToWin32(Color.Red), a.SColor)
            Assert.Equal(ColorTranslator.ToWin32(Color.Blue), b.SColor)
            Assert.False(a.Filled)
            Assert.True(b.Filled)
            Assert.Equal(ColorTranslator.ToWin32(Color.Green), b.FColor)
            Assert.Equal(1.0F, a.LWidth)
            Assert.Equal(3.0F, b.LWidth)
            Assert.Equal(0.2F, a.RoundRate.X)
            Assert.Equal(0.2F, b.RoundRate.X)
        End Using
    End Sub

End Class
