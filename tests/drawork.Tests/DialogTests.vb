''' <summary>
''' UI tests that drive frmMain through a Harness. Each test draws or selects figures with simulated
''' clicks and keys, registers an OnDialog handler for the next dialog of a given type, and then
''' clicks the menu item that opens it. The handler fills in fields and ends with OK or Cancel, and
''' the test checks the figures, the sheet size or the values the dialog showed. In every test, the
''' handler is registered before the click that opens the dialog. Tests that change stored settings
''' run inside an IniKeep, and one of them edits the file at IniKeep.IniPath directly.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' OnDoubleClick is protected, so it is called through reflection on pctMain. DoEvents then
    ''' lets the queued work run before the test goes on.
    ''' </summary>
    Private Shared Sub DoubleClick(ByVal h As Harness)
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(h.F.pctMain, New Object() {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A depth-first search through nested controls that clicks the first Button with exactly this
    ''' text. It returns True so that outer loops stop after one click.
    ''' </summary>
    Private Shared Function ClickButton(ByVal c As Control, ByVal text As String) As Boolean
        For Each k As Control In c.Controls
            If TypeOf k Is Button AndAlso k.Text = text Then CType(k, Button).PerformClick() : Return True
            If ClickButton(k, text) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds a line from three clicks, the middle one with Ctrl held, selects everything in area
    ''' mode and sets every line option. The inner handler is registered before the colour combo
    ''' changes, because that change opens another form; it presses that form's OK. The test expects
    ''' the blue set on lblColor to become the stroke colour.
    ''' </summary>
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
                                            Harness.OnDialog(Of Form)(Sub(c) ClickButton(c, "OK"))
                                            d.cboColor.SelectedIndex = 1
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.F.mnuFig.PerformClick()
            Dim f As clsFigure = h.Figs(0)
            ' Line kind index 2 is expected as DOT, and arrow index 2 is stored as the byte 2.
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

    ''' <summary>
    ''' Two rectangles differ in stroke colour, fill colour and width, so the dialog shows
    ''' INDETERMINATESTRING in all three combos. Only the round rate is changed, so it reaches both
    ''' figures while each keeps its own colours and widths.
    ''' </summary>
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
            ' a keeps the width it was drawn with, and b keeps 3.
            Assert.Equal(1.0F, a.LWidth)
            Assert.Equal(3.0F, b.LWidth)
            Assert.Equal(0.2F, a.RoundRate.X)
            Assert.Equal(0.2F, b.RoundRate.X)
        End Using
    End Sub

    ''' <summary>
    ''' A double-click on a selection of a rectangle and an ellipse opens the figure dialog. The
    ''' rectangle gets the round rate and the ellipse gets the angles.
    ''' </summary>
    <Fact>
    Public Sub FigDialogByDoubleClickSetsRoundRateAndArc()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 20, 120, 80)
            h.DrawBox(h.F.radModeEllipse, 200, 20, 300, 80)
            h.Click(70, 50)
            h.Key(Keys.ControlKey, True) : h.Click(250, 50) : h.Key(Keys.ControlKey, False)
            Assert.Equal(2, h.SelNum)
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cboRoundX.Text = "0.5"
                                            d.cboRoundY.Text = "0.25"
                                            d.cboAngleStart.Text = "30"
                                            d.cboAngleEnd.Text = "-90"
                                            d.cheClose.Checked = True
                                            d.btnOK.PerformClick()
                                        End Sub)
            DoubleClick(h)
            Assert.Equal(New PointF(0.5F, 0.25F), h.Figs(0).RoundRate)
            Assert.Equal(30.0F, h.Figs(1).AngleS)
            ' The end angle of -90 is expected back as -90 + 360 = 270.
            Assert.Equal(270.0F, h.Figs(1).AngleE)
            Assert.True(h.Figs(1).Closed)
        End Using
    End Sub

    ''' <summary>
    ''' In word mode, a click places text through the dialog. Font index 10 with style 1 is expected
    ''' as Palatino_B, and an untouched Y zoom stays 1. At the second click the dialog shows the
    ''' previous entries, and Cancel adds no figure.
    ''' </summary>
    <Fact>
    Public Sub FigDialogSetsTextAndKeepsItAsNextDefault()
        Using keep As New IniKeep(), h As New Harness()
            h.F.radModeWord.Checked = True
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cboWord.Text = "x^{2}"
                                            d.cheWordCommand.Checked = True
                                            d.cboFont.SelectedIndex = 10
                                            d.cboFontStyle.SelectedIndex = 1
                                            d.cboFontSize.Text = "20"
                                            d.cboWordZoomX.Text = "2"
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.Click(50, 50)
            Dim f As clsFigure = Assert.Single(h.Figs)
            Assert.Equal("x^{2}", f.TStr)
            Assert.True(f.UseCommand)
            Assert.Equal(clsPSFont.EFONT.Palatino_B, f.FontKind)
            Assert.Equal(20.0F, f.FontSize)
            Assert.Equal(New PointF(2, 1), f.Zoom)
            Dim shown As String = Nothing
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            shown = d.cboWord.Text & "|" & d.cheWordCommand.Checked & "|" & d.cboFont.Text & "|" & d.cboFontStyle.SelectedIndex & "|" & d.cboFontSize.Text
                                            d.btnCancel.PerformClick()
                                        End Sub)
            h.Click(150, 50)
            Assert.Equal("x^{2}|True| Palatino|1|20", shown)
            Assert.Single(h.Figs)
        End Using
    End Sub

    ''' <summary>
    ''' In function mode, the two formulas are stored joined as "t;t*t", and the t step is kept in
    ''' LWidth.
    ''' </summary>
    <Fact>
    Public Sub FigDialogSetsFunctionFormulasDomainAndScale()
        Using keep As New IniKeep(), h As New Harness()
            h.F.radModeFunc.Checked = True
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cboFuncX.Text = "t"
                                            d.cboFuncY.Text = "t*t"
                                            d.cboTDomStart.Text = "-2"
                                            d.cboTDomEnd.Text = "2"
                                            d.cboTInterval.Text = "0.5"
                                            d.cboFuncZoomX.Text = "20"
                                            d.cboFuncZoomY.Text = "10"
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.Click(100, 100) : h.Click(300, 200)
            Dim fn As clsFigure = h.Figs(0)
            Assert.Equal(clsFigure.EFKIND.FFUNC, fn.FKind)
            Assert.Equal("t;t*t", fn.TStr)
            Assert.Equal(-2.0F, fn.DomainS)
            Assert.Equal(2.0F, fn.DomainE)
            Assert.Equal(0.5F, fn.LWidth)
            Assert.Equal(New PointF(20, 10), fn.Scale)
            ' The figure at index 1 is expected to hold (2 - -2) / 0.5 + 1 = 9 points.
            Assert.Equal(9, h.Figs(1).PNum)
        End Using
    End Sub

    ''' <summary>
    ''' Two text figures share font index 3, with styles 0 and 3, so the second is Times_BI.
    ''' Choosing font index 14 for both then leaves a single kind, Ryumin_H, with no style left
    ''' over.
    ''' </summary>
    <Fact>
    Public Sub FigDialogNewFontKindDropsMixedStyles()
        Using keep As New IniKeep(), h As New Harness()
            h.F.radModeWord.Checked = True
            For Each style As Integer In New Integer() {0, 3}
                Harness.OnDialog(Of frmFig)(Sub(d)
                                                d.cboFont.SelectedIndex = 3
                                                d.cboFontStyle.SelectedIndex = style
                                                d.btnOK.PerformClick()
                                            End Sub)
                h.Click(50, 50 + style * 20)
            Next
            Assert.Equal(clsPSFont.EFONT.Times_BI, h.Figs(1).FontKind)
            h.F.radModeArea.Checked = True
            h.F.mnuAll.PerformClick()
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cboFont.SelectedIndex = 14
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.F.mnuFig.PerformClick()
            Assert.All(h.Figs, Sub(f) Assert.Equal(clsPSFont.EFONT.Ryumin_H, f.FontKind))
        End Using
    End Sub

    ''' <summary>
    ''' Reads frmMain's Siz value through the harness.
    ''' </summary>
    Private Shared Function Siz(ByVal h As Harness) As SizeF
        Return CType(h.GetF("Siz"), SizeF)
    End Function

    <Fact>
    Public Sub ExtendAllBy200DoublesSheetAndFigures()
        Using h As New Harness()
            Dim s0 As SizeF = Siz(h)
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            Harness.OnDialog(Of frmExtend)(Sub(d)
                                               d.txtExtend.Text = "200"
                                               d.btnOK.PerformClick()
                                           End Sub)
            h.F.mnuExtAll.PerformClick()
            Assert.Equal(New SizeF(s0.Width * 2, s0.Height * 2), Siz(h))
            Dim f As clsFigure = h.Figs(0)
            Assert.Equal(New PointF(40, 60), f.O)
            Assert.Equal(New PointF(200, 0), f.U)
            Assert.Equal(New PointF(0, 100), f.V)
            Assert.Equal(2.0F, f.LWidth)
        End Using
    End Sub

    ''' <summary>
    ''' A left quarter turn on a 400×300 sheet maps (x, y) to (y, 400 - x). The corners (20, 30) and
    ''' (120, 80) land at (30, 380) and (80, 280), and S and E hold the lower and upper corners of
    ''' the result.
    ''' </summary>
    <Fact>
    Public Sub RotateAllBy90SwapsSheetSidesAndKeepsFiguresOnIt()
        Using keep As New IniKeep(), h As New Harness()
            Harness.OnDialog(Of frmParts)(Sub(d)
                                              d.txtWidth.Text = "400"
                                              d.txtHeight.Text = "300"
                                              d.btnOK.PerformClick()
                                          End Sub)
            h.F.mnuParts.PerformClick()
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            Harness.OnDialog(Of frmExtend)(Sub(d)
                                               d.radRotateL.Checked = True
                                               d.cboRotate.Text = "90"
                                               d.btnOK.PerformClick()
                                           End Sub)
            h.F.mnuExtAll.PerformClick()
            Assert.Equal(300.0, Siz(h).Width, 3)
            Assert.Equal(400.0, Siz(h).Height, 3)
            Dim f As clsFigure = h.Figs(0)
            Assert.Equal(30.0, f.S.X, 3) : Assert.Equal(280.0, f.S.Y, 3)
            Assert.Equal(80.0, f.E.X, 3) : Assert.Equal(380.0, f.E.Y, 3)
        End Using
    End Sub

    ''' <summary>
    ''' The left mirror flips the selected rectangle within its own box: O moves from (20, 30) to
    ''' (120, 30) and U becomes (-100, 0). The move of (15, -10) then gives (135, 20), while the
    ''' unselected rectangle stays at (200, 30).
    ''' </summary>
    <Fact>
    Public Sub TransformSelectedMirrorsThenMovesOnlyTheSelection()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            h.DrawBox(h.F.radModeRectangle, 200, 30, 300, 80)
            h.Click(70, 50)
            Harness.OnDialog(Of frmExtend)(Sub(d)
                                               d.radMirrorL.Checked = True
                                               d.btnOK.PerformClick()
                                           End Sub)
            h.F.mnuExtFig.PerformClick()
            Assert.Equal(New PointF(120, 30), h.Figs(0).O)
            Assert.Equal(New PointF(-100, 0), h.Figs(0).U)
            Harness.OnDialog(Of frmExtend)(Sub(d)
                                               d.radMove.Checked = True
                                               d.txtMoveX.Text = "15"
                                               d.txtMoveY.Text = "-10"
                                               d.btnOK.PerformClick()
                                           End Sub)
            h.F.mnuExtFig.PerformClick()
            Assert.Equal(New PointF(135, 20), h.Figs(0).O)
            Assert.Equal(New PointF(200, 30), h.Figs(1).O)
        End Using
    End Sub

    ''' <summary>
    ''' A non-numeric extension must not leave the selected rectangle with a zero or negative side.
    ''' </summary>
    <Fact>
    Public Sub ExtendByNonNumberLeavesTheSelectionDrawable()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            h.Click(70, 50)
            Harness.OnDialog(Of frmExtend)(Sub(d)
                                               d.txtExtend.Text = "abc"
                                               d.btnOK.PerformClick()
                                           End Sub)
            h.F.mnuExtFig.PerformClick()
            Assert.True(h.Figs(0).U.X > 0 And h.Figs(0).V.Y > 0)
        End Using
    End Sub

    ''' <summary>
    ''' With the radABR anchor, the figure moves by the growth of the sheet: 20 + 200.5 = 220.5 and
    ''' 30 + 100.25 = 130.25. A second Harness must start at the new size.
    ''' </summary>
    <Fact>
    Public Sub SheetSizeDialogMovesFiguresByAnchorAndIsKeptForNewDrawings()
        Using keep As New IniKeep()
            Dim shown As String = Nothing
            Using h As New Harness()
                Dim s0 As SizeF = Siz(h)
                h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
                Harness.OnDialog(Of frmParts)(Sub(d)
                                                  shown = d.lblSizeOldText.Text
                                                  d.txtWidth.Text = (s0.Width + 200.5).ToString
                                                  d.txtHeight.Text = (s0.Height + 100.25).ToString
                                                  d.radABR.Checked = True
                                                  d.btnOK.PerformClick()
                                              End Sub)
                h.F.mnuParts.PerformClick()
                Assert.Equal(s0.Width & "×" & s0.Height, shown)
                Assert.Equal(New SizeF(s0.Width + 200.5F, s0.Height + 100.25F), Siz(h))
                Assert.Equal(New PointF(220.5F, 130.25F), h.Figs(0).O)
                shown = Siz(h).ToString
            End Using
            Using h As New Harness()
                Assert.Equal(shown, Siz(h).ToString)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The values set in the environment dialog must come back in a new Harness. After the three
    ''' keys are removed from the settings file, the dialog must show True, 10 and True.
    ''' </summary>
    <Fact>
    Public Sub EnvironmentDialogValuesSurviveRestartAndMissingKeysGiveDefaults()
        Using keep As New IniKeep()
            Using h As New Harness()
                Harness.OnDialog(Of frmCustom)(Sub(d)
                                                   d.cheGridShow.Checked = False
                                                   d.txtGridWidth.Text = "25"
                                                   d.cheAutoSave.Checked = False
                                                   d.btnOK.PerformClick()
                                               End Sub)
                h.F.mnuEnvironment.PerformClick()
                Assert.Equal("25", h.F.txtGridWidth.Text)
            End Using
            Dim shown As String = Nothing
            ' Opens the environment dialog in a fresh Harness, records what it shows and cancels
            ' it.
            Dim readBack As Action = Sub()
                                         Using h As New Harness()
                                             Harness.OnDialog(Of frmCustom)(Sub(d)
                                                                                shown = d.cheGridShow.Checked & "|" & d.txtGridWidth.Text & "|" & d.cheAutoSave.Checked
                                                                                d.btnCancel.PerformClick()
                                                                            End Sub)
                                             h.F.mnuEnvironment.PerformClick()
                                         End Using
                                     End Sub
            readBack()
            Assert.Equal("False|25|False", shown)
            File.WriteAllLines(IniKeep.IniPath, File.ReadAllLines(IniKeep.IniPath).Where(Function(l) Not l.StartsWith("DrawGrid=") AndAlso Not l.StartsWith("GridWidth=") AndAlso Not l.StartsWith("AutoBackup=")))
            readBack()
            Assert.Equal("True|10|True", shown)
        End Using
    End Sub

    ''' <summary>
    ''' The shortcut menu selects all and sets a width of 4 on both figures. A click away from both
    ''' boxes followed by a click on the first selects only that one for cmnuStaticN. Deleting the
    ''' second must leave the first, with its layer unchanged.
    ''' </summary>
    <Fact>
    Public Sub ShortcutMenuItemsDoWhatTheMainMenuDoes()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            h.DrawBox(h.F.radModeRectangle, 200, 30, 300, 80)
            h.F.cmnuAll.PerformClick()
            Assert.Equal(2, h.SelNum)
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cboLWidth.Text = "4"
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.F.cmnuFig.PerformClick()
            Assert.All(h.Figs, Sub(f) Assert.Equal(4.0F, f.LWidth))
            h.Click(150, 200) : h.Click(70, 50)
            h.F.cmnuStaticN.PerformClick()
            Assert.NotEqual(CByte(0), h.Figs(0).Layer)
            h.Click(250, 50)
            Assert.Equal(1, h.SelNum)
            h.F.cmnuDelete.PerformClick()
            Assert.Same(h.Figs(0), Assert.Single(h.Figs))
            Assert.NotEqual(CByte(0), h.Figs(0).Layer)
        End Using
    End Sub

    ''' <summary>
    ''' Reads the two labels and closes the version dialog with OK.
    ''' </summary>
    <Fact>
    Public Sub VersionDialogShowsTheVersion()
        Using h As New Harness()
            Dim shown As String = Nothing
            Harness.OnDialog(Of frmVersion)(Sub(d)
                                                shown = d.lblTitle.Text & " " & d.lblVersion.Text
                                                d.btnOK.PerformClick()
                                            End Sub)
            h.F.mnuVersion.PerformClick()
            Assert.Equal("drawork Version 1.3.1", shown)
        End Using
    End Sub

    ''' <summary>
    ''' CodeBase gives the file URI of the loaded assembly, and LocalPath turns it into a folder
    ''' path. The Win32Exception must pass out of the menu click without closing the main form.
    ''' </summary>
    <Fact>
    Public Sub HelpFileShipsAndIsHandedToTheSystem()
        ' The build puts drawork.chm beside drawork.exe; Mono cannot shell-open a document, so Process.Start raises.
        Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(New Uri(GetType(frmMain).Assembly.CodeBase).LocalPath), "drawork.chm")))
        Using h As New Harness()
            Assert.Throws(Of System.ComponentModel.Win32Exception)(Sub() h.F.mnuHelpFile.PerformClick())
            Assert.False(h.F.IsDisposed)
        End Using
    End Sub

End Class
