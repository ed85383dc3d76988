''' <summary>
''' Checks reading and writing of drawing files by driving the form through a Harness and calling
''' its private SaveFig, SetNewOpen and LoadFig by name. A drawing is built, saved to a temp file,
''' cleared with New and opened again, and its figures, groups (from Parts) and sheet size are
''' compared. Importing with LoadFig and True appends a file's figures as one more part. Older file
''' layouts are written inline and must open as the same figure kinds; the remaining tests cover the
''' timed backup file, opening a file named on a separate mono process's command line, and which
''' drops the sheet accepts.
''' </summary>
Public Class FileTests

    ''' <summary>
    ''' Draws one line, rectangle, ellipse, word and function graph through the mode buttons and
    ''' their dialogs, then returns to area mode; the graph brings a line of its own, so six figures
    ''' come back.
    ''' </summary>
    Private Shared Function Draw5Kinds(ByVal h As Harness) As clsFigure()
        h.F.radModeLine.Checked = True
        h.Click(20, 20) : h.Click(100, 60)
        h.DrawBox(h.F.radModeRectangle, 20, 80, 120, 130)
        h.DrawBox(h.F.radModeEllipse, 140, 80, 220, 150)
        h.F.radModeWord.Checked = True
        Harness.OnDialog(Of frmFig)(Sub(d)
                                        d.cboWord.Text = "Hello"
                                        d.btnOK.PerformClick()
                                    End Sub)
        h.Click(40, 200)
        h.F.radModeFunc.Checked = True
        Harness.OnDialog(Of frmFig)(Sub(d)
                                        d.cboFuncY.Text = "t*t/4"
                                        d.btnOK.PerformClick()
                                    End Sub)
        h.Click(240, 200) : h.Click(320, 280)
        h.F.radModeArea.Checked = True
        Return h.Figs
    End Function

    ''' <summary>
    ''' Writes the current drawing to a fresh temp file through the private SaveFig and returns the
    ''' file name.
    ''' </summary>
    Private Shared Function Save(ByVal h As Harness) As String
        Dim fn As String = Harness.TempFile("dpr")
        h.Run("SaveFig", fn)
        Return fn
    End Function

    <Fact>
    Public Sub SaveNewOpenRoundTripsEachKind()
        Using h As New Harness()
            Dim f() As clsFigure = Draw5Kinds(h)
            ' The trailing FLINE belongs to the graph, which Parts later shows as the part [4,2].
            Assert.Equal(New clsFigure.EFKIND() {clsFigure.EFKIND.FLINE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE, clsFigure.EFKIND.FWORD, clsFigure.EFKIND.FFUNC, clsFigure.EFKIND.FLINE},
                         Array.ConvertAll(f, Function(x) x.FKind))
            f(0).Arrow = 2 : f(0).SColor = 255 : f(0).Layer = 3
            f(1).RoundRate = New PointF(0.2, 0.3) : f(1).FColor = 65280 : f(1).Filled = True
            f(2).AngleS = 30 : f(2).AngleE = 200 : f(2).LWidth = 2.5
            f(3).UseCommand = True : f(3).FontSize = 14 : f(3).Zoom = New PointF(2, 1.5)
            h.Run("DrawFig")
            ' an existing file, so Save writes to it without the Save As dialog
            Dim fn As String = Harness.TempFile("dpr")
            File.WriteAllText(fn, "")
            CType(h.GetF("_fileinf"), clsFile).FName = fn
            h.F.mnuSave.PerformClick()
            ' A completed save clears dirty, and New then empties the figure list.
            Assert.False(CBool(h.GetF("dirty")))
            h.F.mnuNew.PerformClick()
            Assert.Empty(h.Figs)
            h.Run("SetNewOpen", fn)
            Dim g() As clsFigure = h.Figs
            Assert.Equal(6, g.Length)
            Assert.Equal(New PointF() {New PointF(20, 20), New PointF(100, 60)}, g(0).P)
            Assert.Equal(CByte(2), g(0).Arrow) : Assert.Equal(255, g(0).SColor) : Assert.Equal(CByte(3), g(0).Layer)
            Assert.Equal(New PointF(20, 80), g(1).O) : Assert.Equal(New PointF(100, 0), g(1).U) : Assert.Equal(New PointF(0, 50), g(1).V)
            Assert.Equal(New PointF(0.2, 0.3), g(1).RoundRate) : Assert.Equal(65280, g(1).FColor) : Assert.True(g(1).Filled)
            Assert.Equal(30.0F, g(2).AngleS) : Assert.Equal(200.0F, g(2).AngleE) : Assert.Equal(2.5F, g(2).LWidth)
            Assert.Equal("Hello", g(3).TStr) : Assert.True(g(3).UseCommand) : Assert.Equal(14.0F, g(3).FontSize)
            Assert.Equal(f(3).FontKind, g(3).FontKind) : Assert.Equal(New PointF(2, 1.5), g(3).Zoom)
            ' The graph's text holds both expressions joined by a semicolon, with t before the
            ' typed t*t/4.
            Assert.Equal("t;t*t/4", g(4).TStr) : Assert.Equal(f(4).DomainS, g(4).DomainS) : Assert.Equal(f(4).Scale, g(4).Scale)
            Assert.Equal(f(4).FuncCenter, g(4).FuncCenter) : Assert.Equal(f(5).PNum, g(5).PNum)
            Assert.Equal("[4,2]", h.Parts())
            ' saving what was read writes the same file
            Assert.Equal(File.ReadAllText(fn), File.ReadAllText(Save(h)))
        End Using
    End Sub

    <Fact>
    Public Sub OpenKeepsSheetFractionAndDropsOldParts()
        Using h As New Harness()
            ' A fractional sheet size is set and saved with no figures.
            h.SetF("Siz", New SizeF(210.5F, 297.25F))
            Dim fn As String = Save(h)
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            h.DrawBox(h.F.radModeEllipse, 140, 30, 200, 80)
            ' All figures are grouped and dirty is cleared before the saved file is opened over
            ' them.
            h.F.mnuAll.PerformClick()
            h.F.mnuGroupN.PerformClick()
            h.SetF("dirty", False)
            h.Run("SetNewOpen", fn)
            Assert.Equal(New SizeF(210.5F, 297.25F), CType(h.GetF("Siz"), SizeF))
            ' Opening replaces the groups with the file's, which has none, so a click on the edge
            ' of a new box selects that box alone.
            Assert.Equal("", h.Parts())
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            h.Click(20, 50)
            Assert.Equal(1, h.SelNum)
        End Using
    End Sub

    <Fact>
    Public Sub ImportAddsFileAsPart()
        Using h As New Harness()
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            h.DrawBox(h.F.radModeEllipse, 140, 30, 200, 80)
            h.F.mnuAll.PerformClick()
            h.F.mnuGroupN.PerformClick()
            ' The saved file holds two figures grouped as [0,2].
            Dim fn As String = Save(h)
            h.SetF("dirty", False)
            h.F.mnuNew.PerformClick()
            h.DrawBox(h.F.radModeRectangle, 10, 10, 50, 50)
            h.Run("LoadFig", fn, True)
            Assert.Equal(New clsFigure.EFKIND() {clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE},
                         Array.ConvertAll(h.Figs, Function(x) x.FKind))
            Assert.Equal(New PointF(140, 30), h.Figs(2).O)
            ' Import keeps the new box at index 0 and appends the file's figures from index 1, so
            ' the file's group moves to [1,2] and the import adds its own part [1,2].
            Assert.Equal("[1,2][1,2]", h.Parts())
            ' The sheet width is still 400 after the import.
            Assert.Equal(400.0F, CType(h.GetF("Siz"), SizeF).Width)
        End Using
    End Sub

    ' old format: VB Write # records; kinds 1 line, 2 rectangle (+ round rate), 3 ellipse, 4 text, 5 no fields
    Private Const OLDFILE As String =
        "300,200,5" & vbCrLf &
        "1,2,1,10,20,110,70,255,0" & vbCrLf &
        "2,30,40,130,90,1,0.2,0.2,0,16777215" & vbCrLf &
        "3,150,40,250,100,3,0,65280" & vbCrLf &
        "4,20,150,0,""Old text"",5,12,2,255" & vbCrLf &
        "5" & vbCrLf &
        "1" & vbCrLf & "1,2" & vbCrLf

    <Fact>
    Public Sub OldFormatOpensAndImports()
        Dim fn As String = Harness.TempFile("dpr")
        File.WriteAllText(fn, OLDFILE)
        Using h As New Harness()
            h.Run("SetNewOpen", fn)
            ' The first record gives sheet width, height and figure count, and the last two lines
            ' give one part of two figures starting at 1.
            Assert.Equal(New SizeF(300, 200), CType(h.GetF("Siz"), SizeF))
            Dim g() As clsFigure = h.Figs
            ' Kind 5 opens as a function graph although it has no fields.
            Assert.Equal(New clsFigure.EFKIND() {clsFigure.EFKIND.FLINE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE, clsFigure.EFKIND.FWORD, clsFigure.EFKIND.FFUNC},
                         Array.ConvertAll(g, Function(x) x.FKind))
            Assert.Equal(New PointF() {New PointF(10, 20), New PointF(110, 70)}, g(0).P)
            Assert.Equal(255, g(0).SColor)
            ' Rectangle corners 30,40 and 130,90 become sides U (100, 0) and V (0, 50).
            Assert.Equal(New PointF(100, 0), g(1).U) : Assert.Equal(New PointF(0, 50), g(1).V)
            Assert.Equal(New PointF(0.2, 0.2), g(1).RoundRate) : Assert.Equal(16777215, g(1).FColor)
            ' Ellipse corners 150,40 and 250,100 give origin (150, 40) and V (0, 60).
            Assert.Equal(New PointF(150, 40), g(2).O) : Assert.Equal(New PointF(0, 60), g(2).V) : Assert.Equal(65280, g(2).FColor)
            ' a whole ellipse: its region is not empty
            Assert.True(g(2).GetFigRegionPath().PointCount > 0)
            Assert.Equal("Old text", g(3).TStr) : Assert.Equal(12.0F, g(3).FontSize)
            ' The old text opens with U pointing along negative y and with zoom (-1, 1).
            Assert.Equal(0.0F, g(3).U.X) : Assert.True(g(3).U.Y < 0) : Assert.Equal(New PointF(-1, 1), g(3).Zoom)
            Assert.Equal("[1,2]", h.Parts())
            h.Run("LoadFig", fn, True)
            ' Importing the same file appends five more figures: the import part [5,5] and the
            ' file's group moved up by five to [6,2], whose rectangle at index 6 keeps its round
            ' rate.
            Assert.Equal(10, h.Figs.Length)
            Assert.Equal("[1,2][5,5][6,2]", h.Parts())
            Assert.Equal(New PointF(0.2, 0.2), h.Figs(6).RoundRate)
            Assert.True(h.Figs(7).GetFigRegionPath().PointCount > 0)
            ' A file that declares zero figures opens to an empty sheet with no parts.
            File.WriteAllText(fn, "300,200,0" & vbCrLf)
            h.Run("SetNewOpen", fn)
            Assert.Empty(h.Figs) : Assert.Equal("", h.Parts())
        End Using
    End Sub

    <Fact>
    Public Sub OldDataVersionEllipseIsWhole()
        Dim fn As String = Harness.TempFile("dpr")
        ' Version 4 layout: sheet size, figure count, then kind line D 0 and origin, U and V; V
        ' (0, 40) must survive for the ellipse to have an area.
        File.WriteAllText(fn, "DataVersion 4" & vbCrLf & "400 400" & vbCrLf & "1" & vbCrLf &
                          "D 0" & vbCrLf & "10 20 80 0 0 40" & vbCrLf & "1 1" & vbCrLf & "0 0" & vbCrLf & "0" & vbCrLf)
        Using h As New Harness()
            h.Run("SetNewOpen", fn)
            Dim e As clsFigure = Assert.Single(h.Figs)
            Assert.Equal(New PointF(0, 40), e.V)
            Assert.True(e.GetFigRegionPath().PointCount > 0)
        End Using
    End Sub

    <Fact>
    Public Sub Version2CommandFontTextOpensAsCommandText()
        Dim fn As String = Harness.TempFile("dpr")
        ' A single version-2 text figure whose text x^{2} uses command syntax.
        File.WriteAllText(fn, "DataVersion 2" & vbCrLf & "400 400" & vbCrLf & "1" & vbCrLf & "4" & vbCrLf & "50 50 1 0 0 1" & vbCrLf & "0" & vbCrLf &
                          "x^{2}" & vbCrLf & "40 17" & vbCrLf & "1 1" & vbCrLf & "255" & vbCrLf & "0" & vbCrLf)
        Using h As New Harness()
            h.Run("SetNewOpen", fn)
            Dim w As clsFigure = Assert.Single(h.Figs)
            ' font 17 was the command font before version 3, as &H27 was before version 5
            Assert.Equal(clsPSFont.EFONT.Times_R, w.FontKind)
            Assert.True(w.UseCommand)
        End Using
        File.Delete(fn)
    End Sub

    <Fact>
    Public Sub AutoBackupWritesBesideFileAndNewRemovesIt()
        Using h As New Harness()
            ' Autosave is turned on and the file info's private timer _tmr is cut to 50 ms by
            ' reflection, so a backup is written soon.
            h.SetF("autosavebool", True)
            h.DrawBox(h.F.radModeRectangle, 20, 30, 120, 80)
            Dim fn As String = Harness.TempFile("dpr")
            File.WriteAllText(fn, "")
            Dim fi As clsFile = CType(h.GetF("_fileinf"), clsFile)
            fi.FName = fn
            CType(GetType(clsFile).GetField("_tmr", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(fi), Timer).Interval = 50
            Dim t As DateTime = DateTime.Now.AddSeconds(5)
            ' Messages are pumped so the timer can fire; after 5 s the loop gives up, and
            ' ReadAllLines then throws if there is no backup.
            While Not File.Exists(fn & ".bak") AndAlso DateTime.Now < t
                Application.DoEvents()
            End While
            Dim l() As String = File.ReadAllLines(fn & ".bak")
            ' ReDim Preserve sets the array to exactly five lines, padding with Nothing if fewer,
            ' so only the header and the first figure are compared.
            ReDim Preserve l(4)
            ' C 0 is the rectangle's kind line, and 20 30 100 0 0 50 is its origin, U and V.
            Assert.Equal(New String() {"DataVersion 5", "400 400", "1", "C 0", "20 30 100 0 0 50"}, l)
            ' Saving and then choosing New removes the backup.
            h.F.mnuSave.PerformClick()
            h.F.mnuNew.PerformClick()
            Assert.False(File.Exists(fn & ".bak"))
        End Using
    End Sub

    <Fact>
    Public Sub CommandLineFileOpens()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "drawork_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' The file name contains a space and sits in its own temp folder, which checks that the
        ' quoted argument reaches the program whole.
        Dim fn As String = Path.Combine(dir, "a b.dpr")
        File.WriteAllText(fn, "DataVersion 5" & vbLf & "400 400" & vbLf & "0" & vbLf & "0" & vbLf)
        ' the program as built in src (its copy here loads other library versions)
        Dim exe As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(New Uri(GetType(FileTests).Assembly.CodeBase).LocalPath), "../../../../../src/bin/Debug/net48/drawork.exe"))
        ' IniKeep is given the program's own ini, since the launched program writes to that file.
        Dim ini As String = Path.Combine(Path.GetDirectoryName(exe), "drawork.ini")
        Dim psi As New System.Diagnostics.ProcessStartInfo("mono", """" & exe & """ """ & fn & """") With {.UseShellExecute = False}
        Using ik As New IniKeep(ini), p As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)
            ' the program opens the file and remembers its folder in drawork.ini
            Dim t As DateTime = DateTime.Now.AddSeconds(30)
            ' Polls for up to 30 s until the folder appears in the ini, stopping early if the
            ' process exits.
            While Not (File.Exists(ini) AndAlso File.ReadAllText(ini).Contains("Dir_dpr=" & dir)) AndAlso DateTime.Now < t AndAlso Not p.HasExited
                Threading.Thread.Sleep(200)
            End While
            Dim ok As Boolean = File.Exists(ini) AndAlso File.ReadAllText(ini).Contains("Dir_dpr=" & dir)
            ' The process is killed before the assert, so a failure does not leave it running.
            If Not p.HasExited Then p.Kill() : p.WaitForExit()
            Assert.True(ok)
        End Using
    End Sub

    <Fact>
    Public Sub SheetTakesFileDropsOnly()
        Using h As New Harness()
            ' OnDragEnter is protected, so it is called through reflection on the sheet panel.
            Dim m As MethodInfo = GetType(Control).GetMethod("OnDragEnter", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim files As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {"/tmp/a.dpr"}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            Dim text As New DragEventArgs(New DataObject(DataFormats.Text, "a"), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            m.Invoke(h.F.pnlMain, New Object() {files})
            m.Invoke(h.F.pnlMain, New Object() {text})
            ' A file list is accepted with Copy, while plain text keeps None.
            Assert.Equal(DragDropEffects.Copy, files.Effect)
            Assert.Equal(DragDropEffects.None, text.Effect)
        End Using
    End Sub

End Class
