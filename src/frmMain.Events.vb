' Handles the main form's menus, toolbar, context menu, mode radios, scrolling, zoom, resizing,
' load/close and drag-and-drop. Toolbar buttons and context-menu items call the main menu items'
' Click handlers through PerformClick, so every route runs the same steps. File commands first
' call CancelArea, then ask CheckDirty whether to save or stop, and remember dialog folders in the
' ini through IniLoadFolder/IniSaveFolder and NowDir. InitDialogPnt and ShowDialogPnt move the
' selected points of the first selected figure through frmPoint. SetPictureSize and SetScrollBar
' fit pctMain's bitmap to the visible part of the sheet at zmpower, and each view change then
' repaints with PaintGrid, DrawFig and SetSelPoint.
Option Strict On
Option Explicit On 
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads frmPoint's two combo boxes with the selected points of Fig(Sel(0)) only, formatted
    ''' "0.###" (2 shows as "2", 1.23456 as "1.235"). Each selected point is sent to the same box in
    ''' turn, so SetComboBox decides what a box shows when points differ. Fig(Sel(0)) must exist, so
    ''' this needs at least one selected figure.
    ''' </summary>
    Private Sub InitDialogPnt(ByRef f As frmPoint)
        Dim i As Integer
        Dim pnt As PointF
        Dim xEnabled, yEnabled As Boolean
        ' Line figures read .P at each selected index. Word figures read .O once, whatever points
        ' are selected. Every other kind computes the point from .O, .U and .V.
        Select Case Fig(Sel(0)).FKind
            Case clsFigure.EFKIND.FLINE
                For i = 0 To selPointNum - 1
                    f.SetComboBox(f.cboPosX, Fig(Sel(0)).P(selPoint(i)).X.ToString("0.###"))
                    f.SetComboBox(f.cboPosY, Fig(Sel(0)).P(selPoint(i)).Y.ToString("0.###"))
                Next
                f.lblPosX.Enabled = True
                f.lblPosY.Enabled = True
            Case clsFigure.EFKIND.FWORD
                f.SetComboBox(f.cboPosX, Fig(Sel(0)).O.X.ToString("0.###"))
                f.SetComboBox(f.cboPosY, Fig(Sel(0)).O.Y.ToString("0.###"))
                f.lblPosX.Enabled = True
                f.lblPosY.Enabled = True
            Case Else
                For i = 0 To selPointNum - 1
                    pnt = GetSelPointAreaLocation(selPoint(i), Fig(Sel(0)).O, Fig(Sel(0)).U, Fig(Sel(0)).V)
                    ' LBLMC is the one handle read from FuncCenter instead of the computed
                    ' location.
                    If selPoint(i) = LBLMC Then pnt = Fig(Sel(0)).FuncCenter
                    xEnabled = True
                    yEnabled = True
                    ' The four labels listed get both axes disabled: their values go through
                    ' SetComboBoxN and their labels are not enabled here. If every selected point
                    ' is one of these, lblPosX and lblPosY keep the state frmPoint gives them.
                    Select Case selPoint(i)
                        Case LBLTC, LBLMR, LBLBC, LBLML
                            xEnabled = False
                            yEnabled = False
                    End Select
                    If xEnabled Then
                        f.SetComboBox(f.cboPosX, pnt.X.ToString("0.###"))
                        f.lblPosX.Enabled = True
                    Else
                        f.SetComboBoxN(f.cboPosX, pnt.X.ToString("0.###"))
                    End If
                    If yEnabled Then
                        f.SetComboBox(f.cboPosY, pnt.Y.ToString("0.###"))
                        f.lblPosY.Enabled = True
                    Else
                        f.SetComboBoxN(f.cboPosY, pnt.Y.ToString("0.###"))
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Shows frmPoint and writes back the X and Y typed; a box left indeterminate changes nothing.
    ''' </summary>
    Private Function ShowDialogPnt() As DialogResult
        Dim ret As DialogResult = DialogResult.Cancel
        Dim i As Integer, pnt As PointF, po2, pu2, pv2 As PointF
        ' Using disposes the dialog even if writing back throws.
        Using df As New frmPoint
            InitDialogPnt(df)
            ret = df.ShowDialog(Me)
            ' Only OK writes anything. Each selected point is read again the same way
            ' InitDialogPnt read it, so `old` holds the value before the edit. Area kinds here
            ' pick FuncCenter for any index at or above LBLNUMA.
            If ret = DialogResult.OK Then
                With Fig(Sel(0))
                    For i = 0 To selPointNum - 1
                        Select Case .FKind
                            Case clsFigure.EFKIND.FLINE : pnt = .P(selPoint(i))
                            Case clsFigure.EFKIND.FWORD : pnt = .O
                            Case Else
                                If selPoint(i) < LBLNUMA Then pnt = GetSelPointAreaLocation(selPoint(i), .O, .U, .V) Else pnt = .FuncCenter
                        End Select
                        Dim old As PointF = pnt
                        ' A coordinate changes only when its box is enabled and not showing
                        ' INDETERMINATESTRING. The text goes through GetNumSng with ±MAXPARSIZEW
                        ' for X and ±MAXPARSIZEH for Y. `And` evaluates both sides.
                        If df.cboPosX.Enabled And df.cboPosX.Text <> INDETERMINATESTRING Then pnt.X = GetNumSng(df.cboPosX.Text, -MAXPARSIZEW, MAXPARSIZEW)
                        If df.cboPosY.Enabled And df.cboPosY.Text <> INDETERMINATESTRING Then pnt.Y = GetNumSng(df.cboPosY.Text, -MAXPARSIZEH, MAXPARSIZEH)
                        Select Case .FKind
                            Case clsFigure.EFKIND.FLINE : .P(selPoint(i)) = pnt
                            Case clsFigure.EFKIND.FWORD : .O = pnt
                            Case Else
                                If selPoint(i) < LBLNUMA Then
                                    ' An area handle moves by a delta rather than an absolute
                                    ' value. Typing X = 12 where it was 10 gives (2, 0), which
                                    ' MultiplyInverseVector converts using .U and .V.
                                    ' SetAreaExtend then returns the new .O/.U/.V in po2/pu2/pv2.
                                    ' Each later point is read from the already-updated figure.
                                    Dim d As PointF = MultiplyInverseVector(.U, .V, New PointF(pnt.X - old.X, pnt.Y - old.Y))
                                    SetAreaExtend(selPoint(i), .O, .U, .V, d.X, d.Y, po2, pu2, pv2)
                                    .O = po2 : .U = pu2 : .V = pv2
                                Else
                                    .FuncCenter = pnt
                                End If
                        End Select
                    Next
                    ' The function line is rebuilt by SetFuncLine only after all points are
                    ' written, then CheckFigArea runs. Redraw, marker refresh and SetDirty follow
                    ' only on OK.
                    If .FKind = clsFigure.EFKIND.FFUNC Then SetFuncLine(Sel(0))
                    .CheckFigArea()
                End With
                DrawFig() : SetSelPoint()
                SetDirty()
            End If
        End Using
        ShowDialogPnt = ret
    End Function

#Region "フォーム イベント"
    ''' <summary>
    ''' CheckDirty's Cancel stops the command. Yes saves through mnuSave, which falls through to
    ''' Save As when there is no file name. SetNew then runs for both Yes and No.
    ''' </summary>
    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
        CancelArea()
        Select Case CheckDirty()
            Case DialogResult.Cancel
                Exit Sub
            Case DialogResult.Yes
                mnuSave.PerformClick()
        End Select
        SetNew()
    End Sub
    ''' <summary>
    ''' Uses the same dirty check as New. The dialog opens in the folder remembered under "Dir_dpr".
    ''' The chosen name in fstrDlg gets ".dpr" through AddFileExtension, and the file is opened only
    ''' if the name is not empty and Dir finds it.
    ''' </summary>
    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        Dim ostr As String
        CancelArea()
        Select Case CheckDirty()
            Case DialogResult.Cancel
                Exit Sub
            Case DialogResult.Yes
                mnuSave.PerformClick()
        End Select
        IniLoadFolder("Dir_dpr")
        If ShowDialogOpen("パーツファイル(*.dpr)|*.dpr|すべてのファイル(*.*)|*.*", NowDir, "", False) = DialogResult.OK Then
            ostr = AddFileExtension(fstrDlg, New String() {".dpr"})
            If ostr <> "" And Dir(ostr) <> "" Then SetNewOpen(ostr)
        End If
    End Sub
    ''' <summary>
    ''' An empty name, or a file that Dir no longer finds, is routed to Save As. Otherwise the
    ''' drawing is written in place and the dirty flag cleared.
    ''' </summary>
    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        CancelArea()
        If fileinf.FName = "" Or Dir(fileinf.FName) = "" Then
            mnuSaveAs.PerformClick()
        Else
            SaveFig(fileinf.FName)
            EraseDirty()
        End If
    End Sub
    ''' <summary>
    ''' NowDir and the "Dir_dpr" memory are updated before SaveFig writes. saveEnd is set by
    ''' frmMain_Closing: after a successful save the form closes again, and a cancelled dialog
    ''' clears saveEnd so a later save does not close the window.
    ''' </summary>
    Private Sub mnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click
        Dim ostr As String
        CancelArea()
        IniLoadFolder("Dir_dpr")
        If ShowDialogSave("パーツファイル(*.dpr)|*.dpr|すべてのファイル(*.*)|*.*", 0, NowDir, fileinf.GetTitle, "名前を付けて保存") = DialogResult.OK Then
            ostr = AddFileExtension(fstrDlg, New String() {".dpr"})
            If ostr <> "" Then
                fileinf.FName = ostr
                NowDir = GetFolderName(ostr)
                IniSaveFolder("Dir_dpr")
                SaveFig(fileinf.FName)
                EraseDirty()
                If saveEnd Then Me.Close()
            End If
        Else
            saveEnd = False
        End If
    End Sub
    ''' <summary>
    ''' Import keeps its own folder memory, "Dir_dpr_Import". It calls LoadFig with True where Open
    ''' uses False, does not reset undo, and marks the drawing dirty instead of clean.
    ''' </summary>
    Private Sub mnuImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImport.Click
        Dim ostr As String
        CancelArea()
        IniLoadFolder("Dir_dpr_Import")
        If ShowDialogOpen("パーツファイル(*.dpr)|*.dpr|すべてのファイル(*.*)|*.*", NowDir, "", True) = DialogResult.OK Then
            ostr = AddFileExtension(fstrDlg, New String() {".dpr"})
            If ostr <> "" And Dir(ostr) <> "" Then
                NowDir = GetFolderName(ostr)
                IniSaveFolder("Dir_dpr_Import")
                LoadFig(ostr, True)
                DrawFig()
                SetDirty()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Preselects the dialog filter from the last extension stored under "PictureExtension", which
    ''' is compared without its dot. bmp/dib map to 1, the four jpeg forms to 2, tif/tiff to 3 and
    ''' png to 4; no match leaves 0. For example, "jpeg" matches index 3, which gives filter 2.
    ''' </summary>
    Private Sub mnuBmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBmp.Click
        Dim sExt As String
        Dim sExts() As String = New String() {".bmp", ".dib", ".jpg", ".jpeg", ".jpe", ".jfif", ".tif", ".tiff", ".png"}
        Dim iExt As Integer = 0
        CancelArea()
        IniLoadFolder("Dir_bmp")
        sExt = ini.GetIniStr(SEC_NAME, "PictureExtension", DEFPICEXT)
        For i As Integer = 0 To sExts.Length - 1
            If sExts(i).Substring(1) = sExt Then
                Select Case i
                    Case 0, 1
                        iExt = 1
                    Case 2, 3, 4, 5
                        iExt = 2
                    Case 6, 7
                        iExt = 3
                    Case 8
                        iExt = 4
                End Select
                Exit For
            End If
        Next
        If ShowDialogSave("bmpファイル(*.bmp)|*.bmp|jpegファイル(*.jpg)|*.jpg|tiffファイル(*.tif)|*.tif|pngファイル(*.png)|*.png|すべてのファイル(*.*)|*.*", iExt, NowDir, fileinf.GetTitle, "画像ファイル出力") = DialogResult.OK Then
            Dim ostr As String = AddFileExtension(fstrDlg, sExts)
            ' The extension is taken from fstrDlg and written to the ini before ostr is checked,
            ' so it is remembered even when no file is written. SaveBmp receives it along with the
            ' path.
            sExt = GetFileExtension(fstrDlg)
            ini.WriteIni(SEC_NAME, "PictureExtension", sExt)
            If ostr <> "" Then
                NowDir = GetFolderName(ostr)
                IniSaveFolder("Dir_bmp")
                SaveBmp(ostr, sExt)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same flow as the picture export but with one filter: ".eps" is appended if missing and the
    ''' folder is kept under "Dir_eps".
    ''' </summary>
    Private Sub mnuEps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEps.Click
        Dim ostr As String
        CancelArea()
        IniLoadFolder("Dir_eps")
        If ShowDialogSave("epsファイル(*.eps)|*.eps|すべてのファイル(*.*)|*.*", 0, NowDir, fileinf.GetTitle, "eps形式で出力") = DialogResult.OK Then
            ostr = AddFileExtension(fstrDlg, New String() {".eps"})
            If ostr <> "" Then
                NowDir = GetFolderName(ostr)
                IniSaveFolder("Dir_eps")
                SaveEps(ostr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same flow as the EPS export, with ".tex" and the "Dir_tex" folder memory.
    ''' </summary>
    Private Sub mnuTeX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTex.Click
        Dim ostr As String
        CancelArea()
        IniLoadFolder("Dir_tex")
        If ShowDialogSave("texファイル(*.tex)|*.tex|すべてのファイル(*.*)|*.*", 0, NowDir, fileinf.GetTitle, "tex形式で出力") = DialogResult.OK Then
            ostr = AddFileExtension(fstrDlg, New String() {".tex"})
            If ostr <> "" Then
                NowDir = GetFolderName(ostr)
                IniSaveFolder("Dir_tex")
                SaveTex(ostr)
            End If
        End If
    End Sub
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        CancelArea()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Undo and Redo share this handler, and the sender picks the direction. dirty is recomputed as
    ''' nowUD &lt;&gt; clnUD, so stepping back to the saved position clears it without a save.
    ''' </summary>
    Private Sub mnuUndoRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUndo.Click, mnuRedo.Click
        CancelArea()
        GetUndo(sender Is mnuRedo)
        dirty = (nowUD <> clnUD)
        SetCaption()
    End Sub
    ''' <summary>
    ''' Cut is Copy followed by RemoveSelFig, and only Cut marks the drawing dirty here.
    ''' </summary>
    Private Sub mnuCutCopyPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCut.Click, mnuPaste.Click, mnuCopy.Click
        CancelArea()
        If sender Is mnuCut Then
            CopyFig()
            RemoveSelFig()
            SetDirty()
        ElseIf sender Is mnuCopy Then
            CopyFig()
        ElseIf sender Is mnuPaste Then
            PasteFig()
        End If
    End Sub
    ''' <summary>
    ''' These commands do not call CancelArea, and only whole-figure delete calls SetDirty here.
    ''' </summary>
    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click, mnuDeletePnt.Click
        If sender Is mnuDelete Then
            RemoveSelFig()
            SetDirty()
        ElseIf sender Is mnuDeletePnt Then
            RemoveSelFigPoint()
        End If
    End Sub
    ''' <summary>
    ''' After selecting all figures or all points, the point markers are rebuilt before redrawing.
    ''' </summary>
    Private Sub mnuAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAll.Click, mnuAllPnt.Click
        If sender Is mnuAll Then
            AddSel()
        ElseIf sender Is mnuAllPnt Then
            AddSelPoint()
        End If
        SetSelPoint()   '点選択
        DrawFig()
    End Sub

    ''' <summary>
    ''' The menu only checks the matching radio button. The mode itself changes in
    ''' radMode_CheckedChanged, so menu and radio take the same path.
    ''' </summary>
    Private Sub mnuMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuModeArea.Click, mnuModeLine.Click, mnuModeRectangle.Click, mnuModeEllipse.Click, mnuModeWord.Click, mnuModeFunc.Click
        If sender Is mnuModeArea Then
            radModeArea.Checked = True
        ElseIf sender Is mnuModeLine Then
            radModeLine.Checked = True
        ElseIf sender Is mnuModeRectangle Then
            radModeRectangle.Checked = True
        ElseIf sender Is mnuModeEllipse Then
            radModeEllipse.Checked = True
        ElseIf sender Is mnuModeWord Then
            radModeWord.Checked = True
        ElseIf sender Is mnuModeFunc Then
            radModeFunc.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' ShowDialogExtend takes True for the whole-drawing command and False for the figure command.
    ''' </summary>
    Private Sub mnuDialog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFig.Click, mnuParts.Click, mnuExtAll.Click, mnuExtFig.Click, mnuPnt.Click
        CancelArea()
        If sender Is mnuParts Then
            ShowDialogParts()
        ElseIf sender Is mnuFig Then
            ShowDialogFig()
        ElseIf sender Is mnuPnt Then
            ShowDialogPnt()
        ElseIf sender Is mnuExtAll Then
            ShowDialogExtend(True)
        ElseIf sender Is mnuExtFig Then
            ShowDialogExtend(False)
        End If
    End Sub
    Private Sub mnuOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOrderFront.Click, mnuOrderBack.Click
        CancelArea()
        SetSelFigOrder(sender Is mnuOrderFront)
    End Sub
    ''' <summary>
    ''' SetPar groups and ReleasePar ungroups, and the drawing is marked dirty either way.
    ''' </summary>
    Private Sub mnuGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGroupR.Click, mnuGroupN.Click
        CancelArea()
        If sender Is mnuGroupN Then
            SetPar()
        ElseIf sender Is mnuGroupR Then
            ReleasePar()
        End If
        SetDirty()
    End Sub
    ''' <summary>
    ''' After the layer change the selection is cleared before marking dirty and redrawing.
    ''' </summary>
    Private Sub mnuStatic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStaticN.Click, mnuStaticA.Click, mnuStaticU.Click, mnuStaticE.Click
        CancelArea()
        If sender Is mnuStaticN Then
            SetLayer(LAYERSTATIC)
        ElseIf sender Is mnuStaticA Then
            SetLayerAll(LAYERSTATIC)
        ElseIf sender Is mnuStaticU Then
            SetLayerAll(LAYERNORMAL)
        ElseIf sender Is mnuStaticE Then
            ReverseLayerAll()
        End If
        RemoveSel()
        SetDirty()
        DrawFig()
    End Sub

    Private Sub mnuConnectPnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConnectPnt.Click
        ConnectFigPoint()
        SetDirty()
        DrawFig()
    End Sub

    Private Sub mnuSlicePnt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSlicePnt.Click
        SliceFigPoint()
        SetDirty()
        DrawFig()
    End Sub

    ''' <summary>
    ''' SetSelPoint runs after the redraw here as well, for the converted figure.
    ''' </summary>
    Private Sub mnuToLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToLine.Click
        ChangeToLineFigure()
        SetDirty()
        DrawFig()
        SetSelPoint()
    End Sub

    ''' <summary>
    ''' Try/Finally disposes frmCustom even if applying the settings throws. The grid and redraw
    ''' after it run whether the dialog returned OK or not.
    ''' </summary>
    Private Sub mnuEnvironment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnvironment.Click
        Dim frmC As frmCustom
        CancelArea()
        frmC = New frmCustom
        Try
            frmC.cheGridShow.Checked = SGridBool
            frmC.cheGridFit.Checked = FGridBool
            frmC.txtGridWidth.Text = gridInterval.ToString
            frmC.cheAutoSave.Checked = autosavebool
            If frmC.ShowDialog(Me) = DialogResult.OK Then
                ' The grid width text is converted by GetNumInt with MINDOTWIDTH and MAXDOTWIDTH as
                ' its limits.
                SetGrid(frmC.cheGridShow.Checked, frmC.cheGridFit.Checked, GetNumInt(frmC.txtGridWidth.Text, MINDOTWIDTH, MAXDOTWIDTH))
                autosavebool = frmC.cheAutoSave.Checked
                IniSetCustom()
            End If
        Finally
            If Not frmC Is Nothing Then frmC.Dispose()
        End Try
        GetGrid()
        DrawFig()
    End Sub

    Private Sub mnuHelpFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpFile.Click
        ' Starts the help file stored next to the executable through the shell.
        System.Diagnostics.Process.Start(Application.StartupPath + "\drawork.chm")
    End Sub
    Private Sub mnuVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVersion.Click
        Using frmV As New frmVersion
            frmV.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Each context-menu item runs its main-menu twin's Click handler through PerformClick, so the
    ''' CancelArea and dirty handling stay in one place.
    ''' </summary>
    Private Sub cmnu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuCut.Click, cmnuCopy.Click, cmnuPaste.Click, cmnuDelete.Click, cmnuDeletePnt.Click, cmnuFig.Click, cmnuExtFig.Click, cmnuGroupR.Click, cmnuOrderFront.Click, cmnuOrderBack.Click, cmnuPnt.Click, cmnuAll.Click, cmnuAllPnt.Click, cmnuGroupN.Click, cmnuStaticN.Click, cmnuStaticA.Click, cmnuStaticU.Click, cmnuStaticE.Click
        If sender Is cmnuCut Then
            mnuCut.PerformClick()
        ElseIf sender Is cmnuCopy Then
            mnuCopy.PerformClick()
        ElseIf sender Is cmnuPaste Then
            mnuPaste.PerformClick()
        ElseIf sender Is cmnuDelete Then
            mnuDelete.PerformClick()
        ElseIf sender Is cmnuDeletePnt Then
            mnuDeletePnt.PerformClick()
        ElseIf sender Is cmnuFig Then
            mnuFig.PerformClick()
        ElseIf sender Is cmnuExtFig Then
            mnuExtFig.PerformClick()
        ElseIf sender Is cmnuGroupR Then
            mnuGroupR.PerformClick()
        ElseIf sender Is cmnuOrderFront Then
            mnuOrderFront.PerformClick()
        ElseIf sender Is cmnuOrderBack Then
            mnuOrderBack.PerformClick()
        ElseIf sender Is cmnuPnt Then
            mnuPnt.PerformClick()
        ElseIf sender Is cmnuAll Then
            mnuAll.PerformClick()
        ElseIf sender Is cmnuAllPnt Then
            mnuAllPnt.PerformClick()
        ElseIf sender Is cmnuGroupN Then
            mnuGroupN.PerformClick()
        ElseIf sender Is cmnuStaticN Then
            mnuStaticN.PerformClick()
        ElseIf sender Is cmnuStaticA Then
            mnuStaticA.PerformClick()
        ElseIf sender Is cmnuStaticU Then
            mnuStaticU.PerformClick()
        ElseIf sender Is cmnuStaticE Then
            mnuStaticE.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' Toolbar buttons forward to the main menu items the same way the context menu does.
    ''' </summary>
    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click, btnOpen.Click, btnSave.Click, btnUndo.Click, btnRedo.Click, btnCut.Click, btnCopy.Click, btnPaste.Click, btnImport.Click, btnEps.Click, btnTex.Click, btnBmp.Click
        If sender Is btnNew Then
            mnuNew.PerformClick()
        ElseIf sender Is btnOpen Then
            mnuOpen.PerformClick()
        ElseIf sender Is btnSave Then
            mnuSave.PerformClick()
        ElseIf sender Is btnImport Then
            mnuImport.PerformClick()
        ElseIf sender Is btnBmp Then
            mnuBmp.PerformClick()
        ElseIf sender Is btnEps Then
            mnuEps.PerformClick()
        ElseIf sender Is btnTex Then
            mnuTex.PerformClick()
        ElseIf sender Is btnCut Then
            mnuCut.PerformClick()
        ElseIf sender Is btnCopy Then
            mnuCopy.PerformClick()
        ElseIf sender Is btnPaste Then
            mnuPaste.PerformClick()
        ElseIf sender Is btnUndo Then
            mnuUndo.PerformClick()
        ElseIf sender Is btnRedo Then
            mnuRedo.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' All six menu checks are copied from the radios on every call. Changing mode raises this for
    ''' the radio turning off as well as the one turning on, and each call sets WMode from its own
    ''' sender, so WMode ends as set by whichever call runs last. The status text, area, selection
    ''' and drawing are then reset.
    ''' </summary>
    Private Sub radMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radModeArea.CheckedChanged, radModeLine.CheckedChanged, radModeRectangle.CheckedChanged, radModeEllipse.CheckedChanged, radModeWord.CheckedChanged, radModeFunc.CheckedChanged
        mnuModeArea.Checked = radModeArea.Checked
        mnuModeLine.Checked = radModeLine.Checked
        mnuModeRectangle.Checked = radModeRectangle.Checked
        mnuModeEllipse.Checked = radModeEllipse.Checked
        mnuModeWord.Checked = radModeWord.Checked
        mnuModeFunc.Checked = radModeFunc.Checked

        If sender Is radModeArea Then
            WMode = EMODE.MAREA
        ElseIf sender Is radModeLine Then
            WMode = EMODE.MLINE
        ElseIf sender Is radModeRectangle Then
            WMode = EMODE.MRECTANGLE
        ElseIf sender Is radModeEllipse Then
            WMode = EMODE.MELLIPSE
        ElseIf sender Is radModeWord Then
            WMode = EMODE.MWORD
        ElseIf sender Is radModeFunc Then
            WMode = EMODE.MFUNC
        End If
        SetFigMsg()
        CancelArea()
        RemoveSel()
        DrawFig()
    End Sub
    ''' <summary>
    ''' The figure dialog opens only when at least one figure is selected.
    ''' </summary>
    Private Sub pctMain_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pctMain.DoubleClick
        If SelNum > 0 Then mnuFig.PerformClick()
    End Sub
    ''' <summary>
    ''' Has no Handles clause; when run, it opens the point dialog only if points are selected.
    ''' </summary>
    Private Sub lblPlace_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If selPointNum > 0 Then mnuPnt.PerformClick()
    End Sub
#End Region

#Region "フォーム ロード/クローズ"
    ''' <summary>
    ''' The three helper objects are created first because the ini reads and drawing below use them.
    ''' autoResizeBool is raised while the saved width and height are applied, so frmMain_Resize
    ''' returns without laying out the sheet.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cmd() As String     'コマンドプロンプトから実行
        'ini,pct,clsShp必須(psFont別)
        shp = New clsShape(pctMain)
        ini = New clsIni(INI_NAME)
        psFont = New clsPSFont

        autoResizeBool = True
        Width = ini.GetIniInt(SEC_NAME, "FormWidth", DEFFORMSIZEW)
        Height = ini.GetIniInt(SEC_NAME, "FormHeight", DEFFORMSIZEH)
        autoResizeBool = False

        IniGetCustom()
        GetGrid()

        ' SetNew always runs before any file loads, so fileinf and the empty drawing exist.
        cmd = GetCommandFile()      'コマンドプロンプトからファイル取得

        'ファイル生成
        SetNew()

        ' The first argument is loaded into this window, and all four folder memories are pointed
        ' at its folder. Undo is reset after loading so the file is the first, clean undo state.
        If cmd.Length > 0 Then
            If cmd(0) <> "" And Dir(cmd(0)) <> "" Then
                fileinf.FName = cmd(0)
                NowDir = GetFolderName(fileinf.FName)
                IniSaveFolder("Dir_dpr")
                IniSaveFolder("Dir_eps")
                IniSaveFolder("Dir_tex")
                IniSaveFolder("Dir_bmp")

                LoadFig(fileinf.FName, False)
                SetPictureSize()
                DrawFig()
                RemoveSel()

                ResetUndo()
                SetUndo(True)
                SetDoEnabled(False, False)
                EraseDirty()
            End If
            ' Every later argument, up to index MAXSHELLNUM - 1, starts a new copy of this program
            ' with the path quoted. For example, with three files and MAXSHELLNUM at least 3,
            ' files two and three each get their own process.
            If cmd.Length > 1 Then
                For i As Integer = 1 To Math.Min(cmd.Length, MAXSHELLNUM) - 1
                    System.Diagnostics.Process.Start(Application.ExecutablePath, """" & cmd(i) & """")
                Next
            End If
        End If
        Call SetMsg(1)
    End Sub

    ''' <summary>
    ''' Cancel keeps the form open. Yes also cancels this close, sets saveEnd and runs Save As even
    ''' when a file name exists; a successful save then calls Me.Close again. The window size is
    ''' written only on No and only in the Normal state, so maximised or minimised sizes are not
    ''' stored.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Select Case CheckDirty()
            Case DialogResult.Cancel
                e.Cancel = True
            Case DialogResult.Yes
                e.Cancel = True
                saveEnd = True
                mnuSaveAs.PerformClick()
            Case DialogResult.No
                If WindowState = FormWindowState.Normal Then
                    ini.WriteIni(SEC_NAME, "FormWidth", Width)
                    ini.WriteIni(SEC_NAME, "FormHeight", Height)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Index 0 is the executable path and is skipped. Each non-empty argument that Dir reports as
    ''' existing is appended by growing the array by one. No such arguments give an empty array, not
    ''' Nothing.
    ''' </summary>
    Private Function GetCommandFile() As String()
        Dim str() As String
        Dim comstr() As String = New String() {}
        str = Environment.GetCommandLineArgs()
        For i As Integer = 1 To str.Length - 1
            If str(i) <> "" And Dir(str(i)) <> "" Then
                ReDim Preserve comstr(comstr.Length)
                comstr(comstr.Length - 1) = str(i)
            End If
        Next
        Return comstr
    End Function
    ''' <summary>
    ''' fileinf and the picture bitmap are disposed; the other helpers are only dropped.
    ''' </summary>
    Private Sub DisposeMemory()
        If Not fileinf Is Nothing Then fileinf.Dispose()
        If Not pctMain.Image Is Nothing Then pctMain.Image.Dispose()
        If Not shp Is Nothing Then shp = Nothing
        If Not psFont Is Nothing Then psFont = Nothing
        If Not ini Is Nothing Then ini = Nothing
    End Sub
#End Region

#Region "フォーム サイズ/範囲変更/倍率変更 イベント"
    ''' <summary>
    ''' Clears the bitmap to transparent and drops all figures and groups. The sheet size comes from
    ''' ini strings converted with CSng. A new clsFile with an empty name makes the next Save go to
    ''' Save As. autoScrollBool is raised while cboZoom.Text is set to "100%". SetPictureSize with
    ''' b2 True puts both scroll bars back at 0.
    ''' </summary>
    Private Sub SetNew()
        Dim g As Graphics
        g = Graphics.FromImage(pctMain.Image)
        Try
            g.Clear(Color.Transparent)
        Finally
            If Not g Is Nothing Then g.Dispose()
        End Try
        CancelArea()
        RemoveSel()
        'clear
        Fig = Nothing
        Par = Nothing
        FigNum = 0
        ParNum = 0
        'size
        Siz.Width = CSng(ini.GetIniStr(SEC_NAME, "SizeWidth", DEFSIZEW.ToString))
        Siz.Height = CSng(ini.GetIniStr(SEC_NAME, "SizeHeight", DEFSIZEH.ToString))

        If Not fileinf Is Nothing Then fileinf.Dispose()
        fileinf = New clsFile("", "dpr")
        zmpower = 1
        autoScrollBool = True
        cboZoom.Text = "100%"
        autoScrollBool = False
        SetPictureSize(zmpower, True, True)
        PaintGrid()
        DrawFig()

        ResetUndo()
        SetUndo(True)
        SetDoEnabled(False, False)
        EraseDirty()
    End Sub
    ''' <summary>
    ''' Ends like SetNew, but LoadFig replaces the figures and the current zmpower is kept rather
    ''' than reset to 100%.
    ''' </summary>
    Private Sub SetNewOpen(ByRef ostr As String)
        If Not fileinf Is Nothing Then fileinf.Dispose()
        fileinf = New clsFile(ostr, "dpr")
        NowDir = GetFolderName(ostr)
        IniSaveFolder("Dir_dpr")
        LoadFig(fileinf.FName, False)
        RemoveSel()
        SetPictureSize(zmpower, True, True)
        PaintGrid()
        DrawFig()

        ResetUndo()
        SetUndo(True)
        SetDoEnabled(False, False)
        EraseDirty()
    End Sub
    ''' <summary>
    ''' Recomputes the scroll ranges but keeps positions, clamped into the new range.
    ''' </summary>
    Private Sub SetPictureSize()
        SetPictureSize(zmpower, True, False)
    End Sub
    ''' <summary>
    ''' Lays the sheet out at zoom zm; b1 recomputes the scroll ranges, b2 also resets them.
    ''' </summary>
    Private Sub SetPictureSize(ByVal zm As Single, ByVal b1 As Boolean, ByVal b2 As Boolean)
        ' Sheet size at zoom, plus one pixel. For example, width 400 at zoom 1.5 gives 601.
        ' pctMain covers only the part of the sheet placed at picOffset that lies inside the
        ' panel, never smaller than 1×1.
        Dim sz As New Size(CInt(Siz.Width * zm) + 1, CInt(Siz.Height * zm) + 1)
        Dim r As Rectangle
        picOffset.X = SetScrollBar(hscrMain, sz.Width, pnlMain.ClientSize.Width, b1, b2)
        picOffset.Y = SetScrollBar(vscrMain, sz.Height, pnlMain.ClientSize.Height, b1, b2)
        r = Rectangle.Intersect(New Rectangle(picOffset, sz), pnlMain.ClientRectangle)
        r.Size = New Size(Math.Max(r.Width, 1), Math.Max(r.Height, 1))
        pctMain.Bounds = r
        ' The bitmap is replaced only when the visible size changed, and the old one is disposed
        ' first. Scrolling a sheet larger than the view keeps the same bitmap.
        If Not pctMain.Image Is Nothing Then
            If pctMain.Image.Size = r.Size Then Exit Sub
            pctMain.Image.Dispose()
        End If
        pctMain.Image = New Bitmap(r.Width, r.Height)
    End Sub
    ''' <summary>
    ''' Returns the panel position of the sheet's edge; a sheet that fits is centred.
    ''' </summary>
    Private Function SetScrollBar(ByVal scr As ScrollBar, ByVal size_pic As Integer, ByVal view_pic As Integer, ByVal b1 As Boolean, ByVal b2 As Boolean) As Integer
        ' If the sheet plus SCROLLMARGIN on both sides fits, the bar is disabled and the sheet
        ' centred. For example, view 800 and size 601 with margin 10: 621 ≤ 800, so the offset is
        ' (800 - 601) \ 2 = 99.
        If size_pic + SCROLLMARGIN * 2 <= view_pic Then
            scr.Enabled = False
            Return (view_pic - size_pic) \ 2
        End If
        ' Ranges are rebuilt when asked to, or when the bar was disabled and now has to scroll.
        ' The highest reachable Value is size + 2 × margin - view. For example, 1201 + 20 - 800 =
        ' 421. b2 resets Value to 0; otherwise Value is clamped to the new top.
        If b1 Or Not scr.Enabled Then
            scr.Minimum = 0
            scr.LargeChange = SCROLLLARGECHANGE
            scr.Maximum = size_pic + SCROLLMARGIN * 2 - view_pic + SCROLLLARGECHANGE - 1
            If b2 Then scr.Value = 0 Else scr.Value = Math.Min(scr.Value, scr.Maximum - SCROLLLARGECHANGE + 1)
            scr.Enabled = True
        End If
        ' At Value 0 the sheet edge sits at the margin. At 421 it sits at 10 - 421 = -411, putting
        ' the far edge at 790, one margin inside the view.
        Return SCROLLMARGIN - scr.Value
    End Function
    ''' <summary>
    ''' Skipped while frmMain_Load applies the stored size.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If autoResizeBool = True Then Exit Sub
        SetPictureSize()
        PaintGrid()
        DrawFig()
        SetSelPoint()
    End Sub
    ''' <summary>
    ''' b1 False keeps the scroll range, so only the offset follows the new Value.
    ''' </summary>
    Private Sub hscrMain_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscrMain.Scroll
        Call SetPictureSize(zmpower, False, False)
        Call PaintGrid()
        '描画
        Call DrawFig()
        Call SetSelPoint()
    End Sub
    Private Sub vscrMain_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscrMain.Scroll
        Call SetPictureSize(zmpower, False, False)
        Call PaintGrid()
        '描画
        Call DrawFig()
        Call SetSelPoint()
    End Sub
    ''' <summary>
    ''' Drops the last character (the "%") and divides by 100, so "150%" gives 1.5. The text must be
    ''' a number followed by one character.
    ''' </summary>
    Private Sub cboZoom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboZoom.SelectedIndexChanged
        zmpower = CSng(CSng(cboZoom.Text.Substring(0, cboZoom.Text.Length - 1)) / 100.0)
        SetPictureSize()
        PaintGrid()
        DrawFig()
        SetSelPoint()
    End Sub
#End Region

#Region "メッセージ表示/ドラッグアンドドロップ"
    ''' <summary>
    ''' Codes 1 to 5 choose the status-help lines. Slots a code does not fill stay Nothing and join
    ''' as empty text, so any other code shows four blank lines like code 0.
    ''' </summary>
    Private Sub SetMsg(ByVal num As Integer)
        Dim msg(3) As String
        Select Case num
            Case 0
                msg(0) = ""
                msg(1) = ""
                msg(2) = ""
            Case 1
                msg(0) = "左クリック:範囲始点/図形選択(+PageUp:強制的に範囲始点)"
                msg(1) = "図形を左ダブルクリック:図形設定"
            Case 2
                msg(0) = "左クリック:範囲始点/図形選択(+PageDown:下層の図形選択)(+Ctrl:複数選択)"
                msg(1) = "図形を左ダブルクリック:図形設定"
                msg(2) = "図形を左ドラッグ:移動(+Shift:外枠を越えて移動)"
                msg(3) = "点を左ドラッグ:移動(+Shift:外枠を越えて移動)(+Ctrl:点挿入(複数回押しで切替))"
            Case 3
                msg(0) = "左クリック:始点"
            Case 4
                msg(0) = "左クリック:終点(+Shift:外枠を越えて移動)"
                msg(1) = "右クリック:キャンセル"
            Case 5
                msg(0) = "左クリック:終点(+Shift:外枠を越えて移動)(+Ctrl:通過点)"
                msg(1) = "右クリック:キャンセル"
        End Select
        lblStatus.Text = msg(0) & vbCrLf & msg(1) & vbCrLf & msg(2) & vbCrLf & msg(3)
    End Sub
    ''' <summary>
    ''' Area mode shows the selection help; every drawing mode shows the start-point prompt.
    ''' </summary>
    Private Sub SetFigMsg()
        Select Case WMode
            Case EMODE.MAREA
                Call SetMsg(1)
            Case EMODE.MLINE, EMODE.MELLIPSE, EMODE.MRECTANGLE, EMODE.MWORD, EMODE.MFUNC
                Call SetMsg(3)
        End Select
    End Sub

    ''' <summary>
    ''' Only file drops are accepted, as a copy.
    ''' </summary>
    Private Sub pnlMain_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlMain.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub
    ''' <summary>
    ''' Dropped files never replace the current drawing. Each one, up to MAXSHELLNUM, opens in a new
    ''' copy of the program with its path quoted.
    ''' </summary>
    Private Sub pnlMain_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles pnlMain.DragDrop
        Dim ostrs() As String
        ostrs = CType(e.Data.GetData(DataFormats.FileDrop), String())
        For i As Integer = 0 To Math.Min(ostrs.Length, MAXSHELLNUM) - 1
            System.Diagnostics.Process.Start(Application.ExecutablePath, """" & ostrs(i) & """")
        Next
    End Sub
#End Region

End Class
