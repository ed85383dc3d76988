''' <summary>
''' Drives the drawing window through the test Harness by choosing a mode radio button, clicking
''' sheet points and answering the figure dialogs registered with OnDialog, then checks the
''' resulting clsFigure records and the pixels drawn. A sheet point (x, y) maps to picture-box
''' pixels as x times the zoom factor plus the picture offset, minus the picture box position; Ink
''' uses this mapping, and EditTests repeats it for handles. Formula evaluation is tested on clsFunc
''' directly, with no window. Tests that write or depend on drawork settings wrap their work in an
''' IniKeep scope.
''' </summary>
Public Class DrawTests

    Private Shared Sub PressEnter(ByVal c As Control)
        ' OnKeyDown is protected, so reflection calls it directly; this raises the control's
        ' KeyDown handling for Enter without a real keyboard or focus.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {New KeyEventArgs(Keys.Enter)})
    End Sub

    ''' <summary>
    ''' Reports whether sheet point (x, y) has a drawn pixel. Any alpha above zero counts as ink, so
    ''' this depends on undrawn parts of pctMain.Image staying fully transparent.
    ''' </summary>
    Private Shared Function Ink(ByVal h As Harness, ByVal x As Single, ByVal y As Single) As Boolean
        Dim zm As Single = CSng(h.GetF("zmpower"))
        Dim ofs As Point = CType(h.GetF("picOffset"), Point)
        ' Worked example: at zoom 2 with offset (51, -122), sheet x 108 becomes 216 + 51 = 267
        ' before pctMain.Left is subtracted; CInt rounds fractional sheet points to the nearest
        ' pixel.
        Return CType(h.F.pctMain.Image, Bitmap).GetPixel(CInt(x * zm) + ofs.X - h.F.pctMain.Left, CInt(y * zm) + ofs.Y - h.F.pctMain.Top).A > 0
    End Function

    <Fact>
    Public Sub StartShowsSheetToDrawOn()
        ' gridShown starts True so that the later False assertion proves the checkbox was really
        ' read from the settings.
        Dim size As Size, gridText As String = Nothing, gridShown As Boolean = True, tile As Bitmap = Nothing
        Dim menus, tools As Integer, status As String = Nothing, hasImage As Boolean, siz As SizeF
        Using New IniKeep()
            ' The settings give a 640 by 560 form, a grid interval of 20 and the grid turned off;
            ' the assertions below expect each of these on the opened form.
            File.WriteAllText(IniKeep.IniPath, "[Customize]" & vbLf & "FormWidth=640" & vbLf & "FormHeight=560" & vbLf & "GridWidth=20" & vbLf & "DrawGrid=0" & vbLf)
            ' The handler is registered before Main runs, so it sees frmMain once shown, copies
            ' what it needs, and closes the form so that Main returns.
            Harness.OnDialog(Of frmMain)(Sub(f)
                                             size = f.Size : gridText = f.txtGridWidth.Text : gridShown = f.cheGridShow.Checked
                                             ' The background tile is copied because the form and
                                             ' its images go away once the form closes.
                                             tile = New Bitmap(f.pctMain.BackgroundImage) : hasImage = f.pctMain.Image IsNot Nothing
                                             menus = f.mnuMain.MenuItems.Count : tools = f.pnlToolBar.Controls.Count : status = f.lblStatus.Text
                                             ' Siz is private, so it is read by reflection; its
                                             ' width of 400 is the sheet width that the edge-stop
                                             ' tests in EditTests rely on.
                                             siz = CType(GetType(frmMain).GetField("Siz", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), SizeF)
                                             f.Close()
                                         End Sub)
            mdlMain.Main()
        End Using
        Assert.Equal(New Size(640, 560), size)
        Assert.Equal("20", gridText)
        Assert.False(gridShown)
        ' With the grid off, the tile still has the grid interval as its size (20 by 20) but is
        ' plain white.
        Assert.Equal(New Size(20, 20), tile.Size)
        Assert.Equal(Color.White.ToArgb(), tile.GetPixel(0, 0).ToArgb())
        Assert.True(hasImage)
        Assert.Equal(400.0F, siz.Width)
        Assert.True(menus >= 5 AndAlso tools >= 18)
        Assert.False(String.IsNullOrEmpty(status.Trim()))
    End Sub

    <Fact>
    Public Sub LineWithPassingPointAndRightClickCancel()
        Using h As New Harness()
            h.F.radModeLine.Checked = True
            h.Click(20, 20)
            h.Key(Keys.ControlKey, True) : h.Click(100, 20) : h.Key(Keys.ControlKey, False)
            h.Click(100, 100)
            h.Click(200, 200) : h.Click(300, 300, MouseButtons.Right)
            h.Click(300, 300)
            Dim f As clsFigure = Assert.Single(h.Figs)
            Assert.Equal(clsFigure.EFKIND.FLINE, f.FKind)
            Assert.Equal(New PointF() {New PointF(20, 20), New PointF(100, 20), New PointF(100, 100)}, f.P.Take(f.PNum).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub RectangleByTwoClicks()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            Dim f As clsFigure = Assert.Single(h.Figs)
            Assert.Equal(clsFigure.EFKIND.FRECTANGLE, f.FKind)
            Assert.Equal(New PointF(20, 30), f.O)
            ' A rectangle stores its first corner as O and its sides as vectors: U.X is 120 - 20 =
            ' 100 and V.Y is 80 - 30 = 50.
            Assert.Equal(100.0F, f.U.X)
            Assert.Equal(50.0F, f.V.Y)
        End Using
    End Sub

    <Fact>
    Public Sub EllipseByTwoClicks()
        Using h As New Harness()
            ' The corners are given bottom-right first, yet O is the top-left (40, 40), U is (100,
            ' 0) and V is (0, 60), so the click order does not matter; a new ellipse spans the
            ' full 0 to 360 degrees.
            h.DrawBox(h.F.radModeEllipse, 140, 100, 40, 40)
            Dim f As clsFigure = Assert.Single(h.Figs)
            Assert.Equal(clsFigure.EFKIND.FELLIPSE, f.FKind)
            Assert.Equal(New PointF(40, 40), f.O)
            Assert.Equal(New PointF(100, 0), f.U)
            Assert.Equal(New PointF(0, 60), f.V)
            Assert.Equal(0.0F, f.AngleS)
            Assert.Equal(360.0F, f.AngleE)
        End Using
    End Sub

    <Fact>
    Public Sub TextPlainAndWithCommands()
        Using ik As New IniKeep(), h As New Harness()
            ' The final argument matches UseCommand in the figure, as the assertions on a and b
            ' show.
            h.DrawText(40, 60, "x2", False)
            h.DrawText(40, 160, "x^{2}", True)
            Dim a As clsFigure = h.Figs(0), b As clsFigure = h.Figs(1)
            Assert.Equal(clsFigure.EFKIND.FWORD, a.FKind)
            Assert.Equal(New PointF(40, 60), a.O)
            Assert.Equal("x2", a.TStr)
            Assert.False(a.UseCommand)
            Assert.Equal("x^{2}", b.TStr)
            Assert.True(b.UseCommand)
            ' The command sets a smaller 2 raised above the line: narrower, taller.
            Assert.True(b.U.X < a.U.X)
            Assert.True(b.V.Y > a.V.Y)
            ' Symbol codes are drawn in a Symbol-encoded font, not the Latin default.
            Assert.Equal("Standard Symbols PS", CType(h.GetF("psFont"), clsPSFont).GetFontName(clsPSFont.EFONT.Symbol))
        End Using
    End Sub

    <Fact>
    Public Sub FunctionGraphCircle()
        Using ik As New IniKeep(), h As New Harness()
            h.F.radModeFunc.Checked = True
            ' The dialog answers describe a parametric circle of radius 50 (cos and sin scaled by
            ' 50) over t from 0 to 6.3, which is just past 2 pi.
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cboFuncX.Text = "cos(t)" : d.cboFuncY.Text = "sin(t)"
                                            d.cboTDomStart.Text = "0" : d.cboTDomEnd.Text = "6.3"
                                            d.cboFuncZoomX.Text = "50" : d.cboFuncZoomY.Text = "50"
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.Click(20, 20)
            h.Click(140, 140)
            ' The function figure is followed by a separate FLINE of its sampled points.
            Assert.Equal(2, h.Figs.Length)
            Assert.Equal(clsFigure.EFKIND.FFUNC, h.Figs(0).FKind)
            ' The centre is the middle of the box from (20, 20) to (140, 140).
            Assert.Equal(New PointF(80, 80), h.Figs(0).FuncCenter)
            Dim l As clsFigure = h.Figs(1)
            Assert.Equal(clsFigure.EFKIND.FLINE, l.FKind)
            Assert.Equal(64, l.PNum)
            For i As Integer = 0 To l.PNum - 1
                ' Every sample must lie 50 units from the centre, within 0.01.
                Assert.InRange(Math.Sqrt((l.P(i).X - 80) ^ 2 + (l.P(i).Y - 80) ^ 2), 49.99, 50.01)
            Next
            ' At t = 0 the point is the centre plus (50 cos 0, 50 sin 0) = (130, 80).
            Assert.Equal(New PointF(130, 80), l.P(0))
            ' The last sample is only about 0.84 units from the first when it falls at t = 6.3,
            ' since 50 times (6.3 - 2 pi) is about 0.84, so the closing gap stays under 1.
            Assert.True(AbsVector(New PointF(l.P(63).X - l.P(0).X, l.P(63).Y - l.P(0).Y)) < 1)
            Dim par() As mdlMain.TImport = CType(h.GetF("Par"), mdlMain.TImport())
            Assert.Equal(0, par(0).SI)
            Assert.Equal(2, par(0).PFNum)
        End Using
    End Sub

    <Fact>
    Public Sub FormulaRules()
        ' The lambda builds a clsFunc from the formula and evaluates it with t set to the given
        ' value.
        Dim v As Func(Of String, Double, Double) = Function(s, t) New clsFunc(s, s).CalculateX("t", t)
        Assert.Equal(7.0, v("1+2*3", 0))
        Assert.Equal(-5.0, v("3-2*2^2", 0))
        ' 2^3^2 gives 512, which is 2^9, so powers group from the right.
        Assert.Equal(512.0, v("2^3^2", 0))
        ' -t^2 at t = 3 gives -9, so the power is applied before the leading minus.
        Assert.Equal(-9.0, v("-t^2", 3))
        ' 8-3-2 gives 3, which is (8 - 3) - 2, so subtraction groups from the left.
        Assert.Equal(3.0, v("8-3-2", 0))
        ' Integer division and remainder: 7\2 = 3 and 7%4 = 3, so 3 + 3 - 3 = 3.
        Assert.Equal(3.0, v("7\2 + 7%4 - 3", 0))
        ' Comparisons and logic yield -1 for true and 0 for false, the Visual Basic Boolean
        ' values.
        Assert.Equal(-1.0, v("1 < 2", 0))
        Assert.Equal(0.0, v("2 <= 1", 0))
        Assert.Equal(-1.0, v("1 + 1 == 2", 0))
        Assert.Equal(0.0, v("1 < 2 && 2 < 1", 0))
        Assert.Equal(-1.0, v("1 < 2 || 2 < 1", 0))
        Assert.Equal(-1.0, v("!0", 0))
        Assert.Equal(1.0, v("if(t > 0, 1, 2)", 5))
        Assert.Equal(2.0, v("if(t > 0, 1, 2)", -5))
        ' Each bad formula must return 0 and set errflag instead of throwing. "x" counts as bad
        ' because the only variable name given is "t", and 1/0 is an error rather than infinity.
        For Each bad As String In {"1+", "(1", "foo(t)", "x", "1/0"}
            Dim c As New clsFunc(bad, "t")
            Assert.Equal(0.0, c.CalculateX("t", 1))
            Assert.True(c.errflag, bad)
        Next
    End Sub

    <Fact>
    Public Sub DecimalSettingsReadBackForNewFigures()
        Using ik As New IniKeep(), h As New Harness()
            Dim ini As New clsIni("drawork.ini")
            ' Fractional values are written so that reading them back must keep the decimals for
            ' figures drawn afterwards.
            ini.WriteIni("Customize", "FunctionScaleX", 0.5F)
            ini.WriteIni("Customize", "FunctionScaleY", 0.5F)
            ini.WriteIni("Customize", "StringSize", 10.5F)
            h.F.radModeWord.Checked = True
            Harness.OnDialog(Of frmFig)(Sub(d) d.btnOK.PerformClick())
            h.Click(40, 200)
            h.F.radModeFunc.Checked = True
            Harness.OnDialog(Of frmFig)(Sub(d) d.btnOK.PerformClick())
            h.Click(20, 20)
            h.Click(140, 140)
            Assert.Equal(10.5F, h.Figs(0).FontSize)
            Assert.Equal(New PointF(0.5F, 0.5F), h.Figs(1).Scale)
            ' -120 fits half of the 120-unit box width divided by the 0.5 scale, that is 60 / 0.5.
            Assert.Equal(-120.0F, h.Figs(1).DomainS)
        End Using
    End Sub

    <Fact>
    Public Sub GridControlsZoomAndScroll()
        Using ik As New IniKeep(), h As New Harness()
            h.F.cheGridShow.Checked = False
            Assert.Equal(Color.White.ToArgb(), CType(h.F.pctMain.BackgroundImage, Bitmap).GetPixel(0, 0).ToArgb())
            h.F.cheGridShow.Checked = True
            ' The entry 12.5 is expected to be applied as an interval of 12 once Enter is pressed.
            h.F.txtGridWidth.Text = "12.5"
            PressEnter(h.F.txtGridWidth)
            Assert.Equal(12, CInt(h.GetF("gridInterval")))
            h.F.cheGridFit.Checked = False
            ' With grid fitting off, the odd corner (23, 37) must be stored unsnapped.
            h.DrawBox(h.F.radModeRectangle, 23, 37, 61, 77)
            Assert.Equal(New PointF(23, 37), h.Figs(0).O)
            h.F.cheGridFit.Checked = True
            ' The click falls inside the first rectangle, which puts its handle 0 at (23, 37);
            ' that handle is checked again after the zoom and scroll below.
            h.Click(40, 50)

            h.F.cboZoom.SelectedIndex = 1
            Harness.Scroll(h.F.vscrMain, 250)
            Harness.Scroll(h.F.hscrMain, 77)
            Assert.Equal(h.HandleAt(23, 37), CType(h.GetF("lblPlace"), Label())(0).Location)
            Dim ofs As Point = CType(h.GetF("picOffset"), Point)
            Assert.Equal(2.0F, CSng(h.GetF("zmpower")))
            ' After scrolling by (77, 250) at zoom 2, the offset is (128 - 77, 128 - 250) = (51,
            ' -122).
            Assert.Equal(New Point(128 - 77, 128 - 250), ofs)
            ' At zoom 2 the 400-unit sheet is 801 pixels wide, which is 400 times 2 plus 1; the
            ' picture box must cover only the visible part of that sheet.
            Dim sheet As New Rectangle(ofs, New Size(801, 801))
            Assert.Equal(Rectangle.Intersect(sheet, h.F.pnlMain.ClientRectangle), h.F.pctMain.Bounds)
            Assert.Equal(h.F.pctMain.Size, h.F.pctMain.Image.Size)
            ' The grid dot of the tile falls on a multiple of 12 sheet units, 24 pixels at 200%.
            Dim tile As Bitmap = CType(h.F.pctMain.BackgroundImage, Bitmap)
            Assert.Equal(New Size(24, 24), tile.Size)
            Dim dot As Point = Enumerable.Range(0, 24 * 24).Select(Function(i) New Point(i Mod 24, i \ 24)).Single(Function(p) tile.GetPixel(p.X, p.Y).R < 200)
            ' The dot's position on the sheet, relative to the picture offset, must be a multiple
            ' of 24, so the tile lines up with sheet coordinates and not with the panel.
            Assert.Equal(0, (dot.X + h.F.pctMain.Left - ofs.X) Mod 24)
            Assert.Equal(0, (dot.Y + h.F.pctMain.Top - ofs.Y) Mod 24)
            h.DrawBox(h.F.radModeRectangle, 60, 156, 108, 204)
            Assert.Equal(New PointF(60, 156), h.Figs(1).O)
            ' Both rectangles' corners are inked, but the centre (84, 180) of the second one is
            ' not, so rectangles are outlined and not filled.
            Assert.True(Ink(h, 108, 204))
            Assert.True(Ink(h, 61, 77))
            Assert.False(Ink(h, 84, 180))
        End Using
    End Sub

    <Fact>
    Public Sub HandlesFollowSheetOnResize()
        Using h As New Harness()
            h.F.Size = New Size(600, 600)
            h.DrawBox(h.F.radModeRectangle, 40, 60, 120, 100)
            h.Click(80, 80)
            Dim before As Point = CType(h.GetF("picOffset"), Point)
            h.F.Size = New Size(1000, 1000)
            ' DoEvents lets the resize layout run before the offset and handle positions are read.
            Application.DoEvents()
            Assert.NotEqual(before, CType(h.GetF("picOffset"), Point))
            Assert.Equal(h.HandleAt(40, 60), CType(h.GetF("lblPlace"), Label())(0).Location)
        End Using
    End Sub

    <Fact>
    Public Sub LineKindsOnScreen()
        Using ik As New IniKeep(), h As New Harness()
            h.F.radModeLine.Checked = True
            h.Click(20, 50) : h.Click(380, 50)
            h.F.radModeArea.Checked = True
            ' For each line kind, the expected run of inked (#) and blank (.) pixels along x 100
            ' to 139 on the line y = 50; kind 0 is solid.
            Dim motif() As String = {"########################", "####.####.", ".#.#.#.#.#", "##########.#.#"}
            For k As Integer = 0 To 3
                ' The loop variable is copied so the dialog lambda captures this pass's value.
                Dim kind As Integer = k
                ' Select all, register the dialog answer, then mnuFig applies the chosen line kind
                ' to the selected line.
                h.F.mnuAll.PerformClick()
                Harness.OnDialog(Of frmFig)(Sub(d)
                                                d.cboLKind.SelectedIndex = kind
                                                d.btnOK.PerformClick()
                                            End Sub)
                h.F.mnuFig.PerformClick()
                Assert.Equal(CType(k, clsFigure.LINEKIND), h.Figs(0).Dot)
                Dim row As String = String.Concat(Enumerable.Range(100, 40).Select(Function(x) If(Ink(h, x, 50), "#", ".")))
                Assert.Contains(motif(k), row)
                ' Every kind except the solid one must leave at least one gap in the sampled row.
                If k > 0 Then Assert.Contains(".", row)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ShapesAndTextOnScreen()
        Using ik As New IniKeep(), h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 40, 80, 140, 120)
            h.DrawBox(h.F.radModeEllipse, 200, 80, 300, 140)
            h.F.radModeWord.Checked = True
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cboWord.Text = "Hello" : d.cheWordCommand.Checked = False : d.cboFontSize.Text = "12"
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.Click(100, 220)
            h.F.radModeArea.Checked = True
            ' For the rectangle, both side edges at y 100 are inked but the middle is not. For the
            ' ellipse from (200, 80) to (300, 140), the right and top extremes are inked but the
            ' centre (250, 110) is not.
            Assert.True(Ink(h, 40, 100) AndAlso Ink(h, 140, 100) AndAlso Not Ink(h, 90, 100))
            Assert.True(Ink(h, 300, 110) AndAlso Ink(h, 250, 80) AndAlso Not Ink(h, 250, 110))
            Dim t As clsFigure = h.Figs(2)
            Dim inside, outside As Integer
            For y As Integer = 200 To 270
                For x As Integer = 80 To 180
                    If Ink(h, x, y) Then
                        ' Ink within one unit of the text box counts as inside; anything else
                        ' counts as outside, which must be zero.
                        If x >= t.O.X - 1 AndAlso x <= t.O.X + t.U.X + 1 AndAlso y >= t.O.Y - 1 AndAlso y <= t.O.Y + t.V.Y + 1 Then inside += 1 Else outside += 1
                    End If
                Next
            Next
            Assert.True(inside > 20)
            Assert.Equal(0, outside)
            Dim u As PointF = t.U, v As PointF = t.V
            ' Clicking the middle of the text box selects the text figure, so the dialog below
            ' edits it.
            h.Click(t.O.X + t.U.X / 2, t.O.Y + t.V.Y / 2)
            Assert.Equal(1, h.SelNum)
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cboFontSize.Text = "24"
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.F.mnuFig.PerformClick()
            ' Doubling the font size from 12 to 24 should roughly double both box sides, while U.Y
            ' stays 0 so the box is not rotated.
            Assert.InRange(t.U.X / u.X, 1.8F, 2.2F)
            Assert.InRange(t.V.Y / v.Y, 1.8F, 2.2F)
            Assert.Equal(0.0F, t.U.Y)
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cboWord.Text = "ゴシック縦" : d.cboFontSize.Text = "12" : d.cboFont.SelectedIndex = 15 : d.cboFontStyle.SelectedIndex = 1
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.F.mnuFig.PerformClick()
            Dim top As Single = t.O.Y + t.V.Y, bottom As Single = t.O.Y, left As Single = t.O.X + t.U.X, right As Single = t.O.X
            For y As Single = t.O.Y To t.O.Y + t.V.Y
                For x As Single = t.O.X To t.O.X + t.U.X
                    If Ink(h, x, y) Then top = Math.Min(top, y) : bottom = Math.Max(bottom, y) : left = Math.Min(left, x) : right = Math.Max(right, x)
                Next
            Next
            ' The test scans inked pixels inside the text box for their extent; a vertical font
            ' lays the glyphs out as a column more than three times taller than wide.
            Assert.True(bottom - top > 3 * (right - left)) ' a vertical text is a column
        End Using
    End Sub
End Class
