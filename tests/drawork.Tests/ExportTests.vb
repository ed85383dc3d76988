''' <summary>
''' Drives the drawing form through a Harness: menus are clicked with PerformClick, figures are
''' drawn with clicks or DrawBox, and results are read back through Figs, SelNum, Parts and private
''' fields fetched by name. Undo and redo, copy, cut and paste through the clipboard, and grouping
''' are checked through the figure list and the selection. Bitmap, EPS and TeX export run through
''' the form's own save routines into temp files, and the tests then compare the files' text or
''' pixels. Dialogs are answered by handlers registered with Harness.OnDialog before the action that
''' opens them, because those dialogs are modal.
''' </summary>
Public Class ExportTests

    ''' <summary>Types path into the next Mono save dialog and presses its Save button.</summary>
    Private Shared Sub OnSaveDialog(ByVal path As String)
        ' The file name box is taken to be an editable combo box, so every DropDown-style combo
        ' that is a direct child of the form gets the path; nested controls are not searched.
        Harness.OnDialog(Of Form)(Sub(frm)
                                      For Each c As Control In frm.Controls
                                          If TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then c.Text = path
                                      Next
                                      ' Save is pressed only after the name is typed, so the
                                      ' dialog has the path when it closes.
                                      For Each c As Control In frm.Controls
                                          If TypeOf c Is Button AndAlso c.Text = "Save" Then CType(c, Button).PerformClick()
                                      Next
                                  End Sub)
    End Sub

    ''' <summary>
    ''' Draws four horizontal lines from x 20 to x 180 at y 20, 50, 80 and 110, each placed by two
    ''' clicks in line mode. It then returns to area mode and gives line k the k-th entry of kinds
    ''' and the given width; the EPS and TeX tests find these lines by those y values.
    ''' </summary>
    Private Shared Sub Lines(ByVal h As Harness, ByVal width As Single)
        Dim kinds() As clsFigure.LINEKIND = {clsFigure.LINEKIND.SOLID, clsFigure.LINEKIND.DASH, clsFigure.LINEKIND.DOT, clsFigure.LINEKIND.DASHDOT}
        h.F.radModeLine.Checked = True
        For k As Integer = 0 To 3
            h.Click(20, 20 + k * 30)
            h.Click(180, 20 + k * 30)
        Next
        h.F.radModeArea.Checked = True
        For k As Integer = 0 To 3
            h.Figs(k).Dot = kinds(k)
            h.Figs(k).LWidth = width
        Next
    End Sub

    ''' <summary>
    ''' The title carries " * " before the program name while the drawing has unsaved changes.
    ''' </summary>
    Private Shared Function TitleDirty(ByVal h As Harness) As Boolean
        Return h.F.Text.EndsWith(" * - drawork")
    End Function

    <Fact>
    Public Sub UndoRedoStepThroughFifteenSnapshots()
        Using h As New Harness()
            ' Seventeen boxes at x 10 + 20k give one snapshot each; undo stops after 15 steps,
            ' which leaves the first two boxes at x 10 and 30.
            For k As Integer = 0 To 16
                h.DrawBox(h.F.radModeRectangle, 10 + k * 20, 10, 20 + k * 20, 20)
            Next
            Dim n As Integer = 0
            ' n < 20 caps the loop in case Undo stays enabled.
            Do While h.F.mnuUndo.Enabled AndAlso n < 20
                h.F.mnuUndo.PerformClick() : n += 1
            Loop
            Assert.Equal(15, n)
            Assert.Equal({10.0F, 30.0F}, Array.ConvertAll(h.Figs, Function(f) f.O.X))
            n = 0
            Do While h.F.mnuRedo.Enabled AndAlso n < 20
                h.F.mnuRedo.PerformClick() : n += 1
            Loop
            ' Redo walks the same 15 steps back, so all 17 boxes return and the last sits at 10 +
            ' 16 × 20 = 330.
            Assert.Equal(15, n)
            Assert.Equal(17, h.Figs.Length)
            Assert.Equal(330.0F, h.Figs(16).O.X)
        End Using
    End Sub

    <Fact>
    Public Sub UndoRedoIsCleanOnlyOnTheSavedSnapshot()
        Using h As New Harness()
            ' An existing empty file set as the private file info's name lets Save write at once,
            ' without the Save As dialog.
            Dim path As String = Harness.TempFile("dpr")
            File.WriteAllText(path, "")
            CType(h.GetF("_fileinf"), clsFile).FName = path
            h.DrawBox(h.F.radModeRectangle, 20, 20, 60, 60)
            h.DrawBox(h.F.radModeRectangle, 100, 20, 140, 60)
            h.F.mnuSave.PerformClick()
            ' The title is clean only on the saved snapshot: one undo makes it dirty and redo back
            ' makes it clean again.
            Assert.False(TitleDirty(h))
            h.F.mnuUndo.PerformClick()
            Assert.True(TitleDirty(h))
            h.F.mnuRedo.PerformClick()
            Assert.False(TitleDirty(h))
            ' The saved snapshot is overwritten by another drawing: redo reaches that one, not the saved one.
            h.F.mnuUndo.PerformClick()
            h.DrawBox(h.F.radModeEllipse, 100, 20, 140, 60)
            h.F.mnuUndo.PerformClick()
            h.F.mnuRedo.PerformClick()
            ' The redone state holds the ellipse, so dirty stays set even though the figure count
            ' matches the saved drawing.
            Assert.Equal(clsFigure.EFKIND.FELLIPSE, h.Figs(1).FKind)
            Assert.True(CBool(h.GetF("dirty")))
            Assert.True(TitleDirty(h))
            File.Delete(path)
        End Using
    End Sub

    <Fact>
    Public Sub CopyPastesFigureDataAtTheMouse()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            ' Clicking inside the box selects it for Copy, and the clipboard text then starts with
            ' the FigureData marker and a Chr(29) separator.
            h.Click(70, 55)
            h.F.mnuCopy.PerformClick()
            Assert.StartsWith("FigureData" & Chr(29), Clipboard.GetText())
            ' Paste puts the figure's origin at the last mouse position, so the copy lands at
            ' (200, 250) with U and V unchanged from the 100 by 50 box.
            h.Mouse("Move", 200, 250)
            h.F.mnuPaste.PerformClick()
            Assert.Equal(2, h.Figs.Length)
            Dim f As clsFigure = h.Figs(1)
            Assert.Equal(clsFigure.EFKIND.FRECTANGLE, f.FKind)
            Assert.Equal(New PointF(200, 250), f.O)
            Assert.Equal(New PointF(100, 0), f.U)
            Assert.Equal(New PointF(0, 50), f.V)
            ' Only the pasted figure is selected, and the paste can be undone.
            Assert.Equal(1, h.SelNum)
            Assert.True(h.F.mnuUndo.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CutGroupPastesAsAGroupAndOtherTextPastesNothing()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 20, 60, 60)
            h.DrawBox(h.F.radModeEllipse, 100, 20, 140, 60)
            h.DrawBox(h.F.radModeEllipse, 200, 20, 240, 60)
            ' The rectangle and the first ellipse are selected with Control-click and grouped; cut
            ' removes both and leaves only the third ellipse.
            h.Click(40, 40)
            h.Key(Keys.ControlKey, True) : h.Click(120, 40) : h.Key(Keys.ControlKey, False)
            h.F.mnuGroupN.PerformClick()
            h.F.mnuCut.PerformClick()
            Assert.Single(h.Figs)
            h.F.mnuPaste.PerformClick()
            Assert.Equal(3, h.Figs.Length)
            ' Parts lists each group as [first index, count]: the pasted pair is appended at index
            ' 1 and is still a group of two.
            Assert.Equal("[1,2]", h.Parts())
            ' A click on empty space clears the selection, and a click on one pasted figure then
            ' selects both.
            h.Click(300, 300)
            h.Click(h.Figs(2).Center.X, h.Figs(2).Center.Y)
            Assert.Equal(2, h.SelNum)
            ' Text without the FigureData prefix and separator is not figure data, so paste adds
            ' nothing and leaves nothing selected.
            Clipboard.SetText("FigureDatum")
            h.F.mnuPaste.PerformClick()
            Assert.Equal(3, h.Figs.Length)
            Assert.Equal(0, h.SelNum)
        End Using
    End Sub

    <Fact>
    Public Sub CopyPasteKeepsEveryGroupStartingAtOneFigure()
        Using h As New Harness()
            ' A function graph is placed by two clicks around a dialog that sets its zoom and
            ' domain; as Parts shows, the graph takes two figures that form a part of their own.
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
            ' [0,2] is the graph's own part and [0,3] is the new group of graph plus rectangle, so
            ' several parts may start at one index.
            Assert.Equal("[0,2][0,3]", h.Parts())
            h.F.mnuCopy.PerformClick()
            h.Mouse("Move", 50, 250)
            h.F.mnuPaste.PerformClick()
            ' The pasted copy repeats both parts, starting at index 3.
            Assert.Equal("[0,2][0,3][3,2][3,3]", h.Parts())
            ' Ungrouped, the pasted graph still owns its line.
            h.F.mnuGroupR.PerformClick()
            ' Ungroup removes only the outer pasted group [3,3].
            Assert.Equal("[0,2][0,3][3,2]", h.Parts())
        End Using
    End Sub

    <Fact>
    Public Sub GroupSelectsTogetherUntilUngrouped()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 20, 60, 60)
            h.DrawBox(h.F.radModeEllipse, 100, 20, 140, 60)
            h.DrawBox(h.F.radModeRectangle, 200, 20, 240, 60)
            h.Click(40, 40)
            h.Key(Keys.ControlKey, True) : h.Click(220, 40) : h.Key(Keys.ControlKey, False)
            h.F.mnuGroupN.PerformClick()
            ' The group moves to the front, keeping its order.
            Assert.Equal({100.0F, 20.0F, 200.0F}, Array.ConvertAll(h.Figs, Function(f) f.O.X))
            h.Click(300, 300)
            ' Clicking either member selects both.
            h.Click(220, 40)
            Assert.Equal(2, h.SelNum)
            h.F.mnuGroupR.PerformClick()
            ' ParNum counts groups: it is 0 after ungroup, so a click then selects one figure, and
            ' undo restores the group.
            Assert.Equal(0, CInt(h.GetF("ParNum")))
            h.Click(300, 300)
            h.Click(220, 40)
            Assert.Equal(1, h.SelNum)
            h.F.mnuUndo.PerformClick()
            Assert.Equal(1, CInt(h.GetF("ParNum")))
        End Using
    End Sub

    <Fact>
    Public Sub NestedGroupsUngroupOuterFirst()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 20, 60, 60)
            h.DrawBox(h.F.radModeRectangle, 100, 20, 140, 60)
            h.DrawBox(h.F.radModeRectangle, 200, 20, 240, 60)
            h.Click(40, 40)
            h.Key(Keys.ControlKey, True) : h.Click(120, 40) : h.Key(Keys.ControlKey, False)
            h.F.mnuGroupN.PerformClick()
            ' Grouping the same two figures a second time adds no group, so ParNum stays 1.
            h.F.mnuGroupN.PerformClick()
            Assert.Equal(1, CInt(h.GetF("ParNum")))
            ' Control-click adds the third box to the current selection, and grouping all three
            ' nests the pair inside a new outer group.
            h.Key(Keys.ControlKey, True) : h.Click(220, 40) : h.Key(Keys.ControlKey, False)
            h.F.mnuGroupN.PerformClick()
            Assert.Equal(2, CInt(h.GetF("ParNum")))
            h.Click(300, 300)
            h.Click(40, 40)
            ' A click selects the outermost group of three; ungroup drops that group, and the next
            ' click selects only the inner pair.
            Assert.Equal(3, h.SelNum)
            h.F.mnuGroupR.PerformClick()
            h.Click(300, 300)
            h.Click(40, 40)
            Assert.Equal(2, h.SelNum)
        End Using
    End Sub

    <Fact>
    Public Sub BitmapExportWritesEachFormat()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 100, 100, 200, 200)
            ' A filled black box 100 wide is selected by the click, so the final check shows that
            ' export leaves nothing selected.
            h.Figs(0).Filled = True
            h.Figs(0).FColor = 0
            h.Click(150, 150)
            ' Each format is recognised by the first two bytes of its file.
            Dim magic As New Dictionary(Of String, Byte()) From {
                {"bmp", New Byte() {&H42, &H4D}}, {"jpg", New Byte() {&HFF, &HD8}},
                {"tif", New Byte() {&H49, &H49}}, {"png", New Byte() {&H89, &H50}}}
            For Each kv As KeyValuePair(Of String, Byte()) In magic
                Dim path As String = Harness.TempFile(kv.Key)
                h.Run("SaveBmp", path, kv.Key)
                Dim b() As Byte = File.ReadAllBytes(path)
                Assert.Equal(kv.Value, New Byte() {b(0), b(1)})
                Using bmp As New Bitmap(path)
                    ' The 400-unit sheet is written as a 401 by 401 image, with a dark pixel
                    ' inside the box and a light one outside it.
                    Assert.Equal(New Size(401, 401), bmp.Size)
                    Assert.True(bmp.GetPixel(150, 150).GetBrightness() < 0.2F)
                    Assert.True(bmp.GetPixel(50, 50).GetBrightness() > 0.8F)
                End Using
                File.Delete(path)
            Next
            Assert.Equal(0, h.SelNum)
        End Using
    End Sub

    <Fact>
    Public Sub BitmapTextZoomedTwiceAcrossIsTwiceAsWide()
        Using ik As New IniKeep(), h As New Harness()
            h.DrawText(40, 60, "WW\alpha WW", True)
            Dim widths(2) As Integer
            For k As Integer = 0 To 2
                'k = 2: the same text drawn below, after the one stretched twice across
                If k = 2 Then h.DrawText(40, 160, "WW\alpha WW", True)
                ' Math.Min(k, 1) + 1 gives zooms across of 1, 2 and 2 for k = 0, 1 and 2, so pass
                ' 0 is plain and passes 1 and 2 stretch the first text.
                h.Figs(0).Zoom = New PointF(Math.Min(k, 1) + 1, 1)
                Dim path As String = Harness.TempFile("png")
                h.Run("SaveBmp", path, "png")
                Using bmp As New Bitmap(path)
                    Dim x0 As Integer = bmp.Width, x1 As Integer = 0
                    For x As Integer = 0 To bmp.Width - 1
                        ' k \ 2 scans rows 0 to 119 for k 0 and 1, and rows 120 to 239 for k 2,
                        ' where only the second text lies.
                        For y As Integer = (k \ 2) * 120 To (k \ 2) * 120 + 119
                            ' x0 and x1 end as the leftmost and rightmost dark columns in the
                            ' band.
                            If bmp.GetPixel(x, y).GetBrightness() < 0.5F Then x0 = Math.Min(x0, x) : x1 = x
                        Next
                    Next
                    widths(k) = x1 - x0
                End Using
                File.Delete(path)
            Next
            ' Stretching doubles the ink width to within 10%, and the second, unstretched text
            ' keeps the plain width within 2 pixels and the same U.X to one decimal place.
            Assert.InRange(widths(1) / widths(0), 1.8, 2.2)
            Assert.InRange(widths(2), widths(0) - 2, widths(0) + 2)
            Assert.Equal(h.Figs(0).U.X, h.Figs(1).U.X, 1)
        End Using
    End Sub

    <Fact>
    Public Sub EpsWritesEachLineKind()
        Using h As New Harness()
            Lines(h, 2)
            Dim path As String = Harness.TempFile("eps")
            h.Run("SaveEps", path)
            Dim eps As String = File.ReadAllText(path).Replace(vbCrLf, vbLf)
            ' EPS flips y against the 400-high bounding box, so the line at y 20 is written at 380
            ' and the others at 350, 320 and 290.
            Assert.StartsWith("%!PS-Adobe-3.0 EPSF-3.0" & vbLf & "%%BoundingBox: 0 0 400 400" & vbLf, eps)
            Assert.Contains("[] 2 0" & vbLf & "SetLine" & vbLf & "20 380" & vbLf & "180 380" & vbLf & "1 0 0" & vbLf & "DrawLine", eps)
            ' The dash arrays follow the order of kinds, and only the dot kind has 1 as the value
            ' after the width.
            Assert.Contains("[8 2] 2 0" & vbLf & "SetLine" & vbLf & "20 350", eps)
            Assert.Contains("[0 4] 2 1" & vbLf & "SetLine" & vbLf & "20 320", eps)
            Assert.Contains("[20 2 2 2] 2 0" & vbLf & "SetLine" & vbLf & "20 290", eps)
            Assert.EndsWith("showpage" & vbLf & "%%Trailer" & vbLf & "%%EOF" & vbLf, eps)
            File.Delete(path)
        End Using
    End Sub

    <Fact>
    Public Sub EpsTextWithCommandsUsesSymbolItalicAndRaisedPieces()
        Using h As New Harness()
            ' The word dialog is answered before the text is placed; command mode is checked so
            ' the text is read as commands.
            Harness.OnDialog(Of frmFig)(Sub(d)
                                            d.cboWord.Text = "$x^{2}$ \alpha \\ \textbf{b} \pm"
                                            d.cboFontSize.Text = "20"
                                            d.cheWordCommand.Checked = True
                                            d.btnOK.PerformClick()
                                        End Sub)
            h.F.radModeWord.Checked = True
            h.Click(40, 200)
            h.F.radModeArea.Checked = True
            Dim path As String = Harness.TempFile("eps")
            h.Run("SaveEps", path)
            Dim eps() As String = File.ReadAllLines(path)
            Assert.Contains("/Font12 /Symbol def", eps)
            ' After InitString come the x piece in Font10 at size 20, an offset line at i + 3
            ' whose two numbers are both positive, then InitStringMul and the superscript 2 in
            ' Font08 at size 14.
            Dim i As Integer = Array.IndexOf(eps, "InitString")
            Assert.Equal("Font10 20 (x)", eps(i + 1))
            Dim up() As String = eps(i + 3).Split(" "c)
            Assert.Equal("InitStringMul", eps(i + 4))
            Assert.StartsWith("Font08 14 (2)", eps(i + 5))
            Assert.True(CSng(up(0)) > 0 AndAlso CSng(up(1)) > 0)
            ' \alpha and \pm come out in the Symbol font Font12, as (a) and as the octal escape
            ' \261.
            Assert.Contains("Font12 20 (a)", eps)
            Assert.Contains("Font12 20 (\261)", eps)
            Dim b As Integer = Array.IndexOf(eps, "Font09 20 (b)")
            ' The \\ breaks the line, so the offset two lines before the bold b moves it down by
            ' more than the font size of 20.
            Assert.True(CSng(eps(b - 2).Split(" "c)(1)) < -20)
            File.Delete(path)
        End Using
    End Sub

    <Fact>
    Public Sub EpsJapaneseTextIsShiftJisHex()
        Using ik As New IniKeep(), h As New Harness()
            h.DrawText(40, 60, "日本", False)
            ' Ryumin_H gives Font35, and the text is written as a hex string in angle brackets
            ' instead of in parentheses.
            h.Figs(0).FontKind = clsPSFont.EFONT.Ryumin_H
            Dim path As String = Harness.TempFile("eps")
            h.Run("SaveEps", path)
            Assert.Contains("Font35 ", File.ReadAllText(path))
            Assert.Contains(" <93FA967B>", File.ReadAllText(path))
            File.Delete(path)
        End Using
    End Sub

    <Fact>
    Public Sub EpsMenuWritesTheChosenFile()
        Using h As New Harness()
            Lines(h, 1)
            h.DrawText(40, 200, "f(x\y", False)
            Dim path As String = Harness.TempFile("eps")
            ' The dialog handler must be registered before the menu click, because the click opens
            ' the modal dialog.
            OnSaveDialog(path)
            h.F.mnuEps.PerformClick()
            Assert.Contains("[] 1 0", File.ReadAllText(path))
            ' Parentheses and backslash in text are escaped with a backslash, so f(x\y is written
            ' as (f\(x\\y).
            Assert.Contains(" (f\(x\\y)", File.ReadAllText(path))
            File.Delete(path)
        End Using
    End Sub

    <Fact>
    Public Sub EpsColoursGoStrokeThenFill()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 20, 60, 60)
            h.DrawBox(h.F.radModeRectangle, 100, 20, 140, 60)
            h.DrawBox(h.F.radModeRectangle, 200, 20, 240, 60)
            Dim f() As clsFigure = h.Figs
            ' Colours hold red in the low byte, so &HFF is written as 255 0 0 and &HFF8000 as 0
            ' 128 255.
            f(0).Stroked = True : f(0).SColor = &HFF : f(0).Filled = True : f(0).FColor = &HFF8000
            f(1).Filled = True : f(1).FColor = &H8000
            f(2).Stroked = True : f(2).SColor = &HFF0000
            Dim path As String = Harness.TempFile("eps")
            h.Run("SaveEps", path)
            Dim eps As String = File.ReadAllText(path).Replace(vbCrLf, vbLf)
            ' A stroked and filled box writes the stroke colour, then the fill colour, then
            ' origin, U and V with y negated, ending with 3; fill only writes one colour and 2,
            ' and stroke only writes one colour and 1.
            Assert.Contains("SetLine" & vbLf & "255 0 0" & vbLf & "0 128 255" & vbLf & "20 380 40 0 0 -40 3" & vbLf & "DrawRectangle", eps)
            Assert.Contains("SetLine" & vbLf & "0 128 0" & vbLf & "100 380 40 0 0 -40 2" & vbLf, eps)
            Assert.Contains("SetLine" & vbLf & "0 0 255" & vbLf & "200 380 40 0 0 -40 1" & vbLf, eps)
            File.Delete(path)
        End Using
    End Sub

    <Fact>
    Public Sub TexWritesEachLineKind()
        Using h As New Harness()
            Lines(h, 2)
            Dim path As String = Harness.TempFile("tex")
            h.Run("SaveTex", path)
            Dim tex As String = File.ReadAllText(path).Replace(vbCrLf, vbLf)
            ' TeX uses 13.837 units per sheet unit: 401 × 13.837 gives the picture size 5548.637,
            ' x 20 and 180 give 276.74 and 2490.66, y 50 gives 691.85, and width 2 gives pn
            ' 27.674.
            Assert.Contains("\begin{picture}(5548.637,5548.637)(0,-5548.637)", tex)
            Dim pa As String = "\special{pn 27.674}%" & vbLf & "\special{pa 276.74 {0}}%" & vbLf & "\special{pa 2490.66 {0}}%" & vbLf
            ' In the order of kinds, the four lines end with fp, da 0.055, fp and dt 0.028.
            Assert.Contains(pa.Replace("{0}", "276.74") & "\special{fp}%", tex)
            Assert.Contains(pa.Replace("{0}", "691.85") & "\special{da 0.055}%", tex)
            Assert.Contains(pa.Replace("{0}", "1106.96") & "\special{fp}%", tex)
            Assert.Contains(pa.Replace("{0}", "1522.07") & "\special{dt 0.028}%", tex)
            Assert.EndsWith("\end{picture}" & vbLf, tex)
            File.Delete(path)
        End Using
    End Sub

    <Fact>
    Public Sub TexShadesWhiteLightAndBlackDark()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 20, 60, 60)
            h.DrawBox(h.F.radModeRectangle, 100, 20, 140, 60)
            h.Figs(0).Filled = True : h.Figs(0).FColor = &HFFFFFF
            h.Figs(1).Filled = True : h.Figs(1).FColor = 0
            Dim path As String = Harness.TempFile("tex")
            h.Run("SaveTex", path)
            Dim sh() As String = Array.FindAll(File.ReadAllLines(path), Function(l) l.StartsWith("\special{sh "))
            ' The sh value follows the fill: a white fill writes 0 and a black fill writes 1, in
            ' figure order.
            Assert.Equal({"\special{sh 0}%", "\special{sh 1}%"}, sh)
            File.Delete(path)
        End Using
    End Sub
End Class
