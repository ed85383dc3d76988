' Stores the custom settings in the ini file, tracks held keys in the shift bitmask, and turns
' mouse events on pctMain (and on pnlMain while a shape is pending) into selecting, moving and
' drawing figures. Each mouse handler puts the pointer into pctMain client coordinates, snaps it
' with SnapToGridP, and maps it to figure coordinates by subtracting margin_pic and dividing by
' zmpower. Drawing is two-click: the first ScreenMouseDown sets AreaBool, dragStart_pic and the
' shp preview, ScreenMouseMove stretches shp, and the next ScreenMouseDown commits the figure.
' Moving a selection in MAREA mode works differently: ScreenMouseDown sets DragBool,
' ScreenMouseMove moves the preview, and ScreenMouseUp applies the move through MoveSelFig. The
' shared fields AreaBool, DragBool, LinkBool, dragStart_pic and shift carry the state between
' these events.
Partial Public Class frmMain
    Inherits Form

#Region "設定"
    ''' <summary>
    ''' Reads grid drawing, snapping, grid width and auto-backup from section SEC_NAME, with the DEF
    ''' constants as fallbacks.
    ''' </summary>
    Private Sub IniGetCustom()
        SGridBool = ini.GetIniBool(SEC_NAME, "DrawGrid", DEFSGRIDBOOL)
        FGridBool = ini.GetIniBool(SEC_NAME, "SnapToGrid", DEFFGRIDBOOL)
        gridInterval = ini.GetIniInt(SEC_NAME, "GridWidth", DEFDOTWIDTH)
        ' The stored grid width is clamped to MINDOTWIDTH through MAXDOTWIDTH, so a stored 2
        ' becomes 4.
        gridInterval = Math.Max(gridInterval, MINDOTWIDTH)
        gridInterval = Math.Min(gridInterval, MAXDOTWIDTH)
        autosavebool = ini.GetIniBool(SEC_NAME, "AutoBackup", DEFAUTOSAVEBOOL)
    End Sub
    ''' <summary>
    ''' Writes the same four keys that IniGetCustom reads, so both methods must use the same key
    ''' names.
    ''' </summary>
    Private Sub IniSetCustom()
        ini.WriteIni(SEC_NAME, "DrawGrid", SGridBool)
        ini.WriteIni(SEC_NAME, "SnapToGrid", FGridBool)
        ini.WriteIni(SEC_NAME, "GridWidth", gridInterval)
        ini.WriteIni(SEC_NAME, "AutoBackup", autosavebool)
    End Sub
    ''' <summary>
    ''' Reads a folder path stored under key kStr; when the stored string is empty, NowDir keeps its
    ''' current value.
    ''' </summary>
    Private Sub IniLoadFolder(ByVal kStr As String)
        Dim tStr As String
        tStr = ini.GetIniStr(SEC_NAME, kStr, "")
        If tStr <> "" Then
            NowDir = tStr
        End If
    End Sub
    ''' <summary>
    ''' Saves NowDir under kStr, and IniLoadFolder must read it back with the same key.
    ''' </summary>
    Private Sub IniSaveFolder(ByVal kStr As String)
        ini.WriteIni(SEC_NAME, kStr, NowDir)
    End Sub
#End Region

#Region "マウスクリック"
    ''' <summary>
    ''' Sets one bit in shift for each held key. PageDown and PageUp act as held modifiers here
    ''' (KEYHIDE and KEYAREA), and Escape abandons a pending shape through CancelArea.
    ''' </summary>
    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.ShiftKey
                shift = shift Or KEYSHIFT
            Case Keys.ControlKey
                shift = shift Or KEYCTRL
            Case Keys.Menu
                shift = shift Or KEYALT
            Case Keys.PageDown
                shift = shift Or KEYHIDE
            Case Keys.PageUp
                shift = shift Or KEYAREA
            Case Keys.Escape
                CancelArea()
        End Select
    End Sub
    ''' <summary>
    ''' Clears the bit that KeyDown set. Releasing Ctrl also increments ctrlCount.
    ''' </summary>
    Private Sub frmMain_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.ShiftKey
                shift = shift And Not KEYSHIFT
            Case Keys.ControlKey
                shift = shift And Not KEYCTRL
                ctrlCount = ctrlCount + 1
            Case Keys.Menu
                shift = shift And Not KEYALT
            Case Keys.PageDown
                shift = shift And Not KEYHIDE
            Case Keys.PageUp
                shift = shift And Not KEYAREA
        End Select
    End Sub
    ''' <summary>
    ''' Clears every modifier bit, because a key released while another window has focus never
    ''' reaches KeyUp and would otherwise stay set.
    ''' </summary>
    Private Sub frmMain_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        shift = 0
    End Sub
    ''' <summary>
    ''' Handles a press on pctMain, or on pnlMain while AreaBool is set. The result depends on WMode
    ''' and on whether a shape is already pending.
    ''' </summary>
    Private Sub ScreenMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim selStart_pic, selMax_pic, selMin_pic As PointF
        Dim res As Boolean
        Dim resIdx As Integer
        Dim selStartIdx, selIdx As Integer
        Dim A_pic, margin_pic, snap_pic As Point
        Dim selEnd_pic As PointF
        Dim m As Single
        Dim gridPoint_pic As Point
        Dim funcIdx As Integer
        m = zmpower
        ' This offset and m map picture pixels to figure units: with margin 10 and m = 2, pixel x
        ' 50 becomes (50 - 10) / 2 = 20.
        margin_pic = New Point(picOffset.X - pctMain.Left, picOffset.Y - pctMain.Top)
        ' A right click never reaches the mode logic. It abandons a pending shape, or else opens
        ' the context menu.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If AreaBool Then
                CancelArea()
            Else
                ShowShortCut(sender, e)
            End If
            Exit Sub
        End If
        ' sender can be pctMain or pnlMain. Going through screen coordinates gives a point in
        ' pctMain's client space either way.
        A_pic = pctMain.PointToClient(sender.PointToScreen(New Point(e.X, e.Y)))
        ' The flag passed to SnapToGridP is False only in MAREA mode when no drag is in progress.
        snap_pic = SnapToGridP(A_pic, shift, DragBool Or WMode <> EMODE.MAREA, m, margin_pic)
        selEnd_pic = New PointF((snap_pic.X - margin_pic.X) / m, (snap_pic.Y - margin_pic.Y) / m)
        ' dragStart_pic holds the first click only while a shape is pending, so the start point is
        ' computed only then.
        If AreaBool Then
            selStart_pic = New PointF((dragStart_pic.X - margin_pic.X) / m, (dragStart_pic.Y - margin_pic.Y) / m)
        End If
        Select Case WMode
            Case EMODE.MAREA
                ' Second click of a selection band. Min/max puts the corners in order whatever the
                ' drag direction: start (30,10) and end (5,40) give min (5,10) and max (30,40).
                If AreaBool Then
                    shp.Visible = False
                    selMin_pic.X = Math.Min(selEnd_pic.X, selStart_pic.X)
                    selMax_pic.X = Math.Max(selEnd_pic.X, selStart_pic.X)
                    selMin_pic.Y = Math.Min(selEnd_pic.Y, selStart_pic.Y)
                    selMax_pic.Y = Math.Max(selEnd_pic.Y, selStart_pic.Y)
                    CheckContain(selMin_pic, selMax_pic)
                    DrawFig()
                    SetSelPoint()
                    AreaBool = False
                    If SelNum > 0 Then
                        SetMsg(2)
                    Else
                        SetMsg(1)
                    End If
                Else
                    ' First click in MAREA mode. The figure under the pointer is hit-tested, and
                    ' holding PageUp (KEYAREA) forces a miss so that a band starts even over a
                    ' figure.
                    selStartIdx = GetSelFig(A_pic.X, A_pic.Y, (shift And KEYHIDE) > 0, m, margin_pic)
                    If (shift And KEYAREA) > 0 Then
                        selStartIdx = -1
                    End If
                    ' Clicking empty space while something is selected only clears the selection.
                    ' A band starts only when the selection is already empty.
                    If selStartIdx = -1 Then
                        If SelNum > 0 Then
                            RemoveSel()
                            SetMsg(1)
                        Else
                            dragStart_pic.X = snap_pic.X
                            dragStart_pic.Y = snap_pic.Y
                            shp.P1 = New PointF(dragStart_pic.X, dragStart_pic.Y)
                            shp.P2 = New PointF(dragStart_pic.X, dragStart_pic.Y)
                            shp.ShapeStyle = clsShape.ESHAPEMODE.SHAPEMODEDASHEDRECTANGLE
                            shp.Visible = True
                            AreaBool = True
                            SetMsg(4)
                        End If
                    Else
                        ' Finds whether the hit figure is already selected; resIdx ends up as the
                        ' last matching position in Sel.
                        For selIdx = 0 To SelNum - 1
                            If selStartIdx = Sel(selIdx) Then
                                res = True
                                resIdx = selIdx
                            End If
                        Next
                        If res Then
                            ' Ctrl-clicking a selected figure removes just that figure from the
                            ' selection.
                            If (shift And KEYCTRL) > 0 Then
                                RemoveSel(resIdx)
                                SetSelEnabled(SelNum > 0)
                                SetSelPoint()
                            Else
                                ' Begins a drag of the whole selection. The hit figure is swapped
                                ' to position 0 between RemoveSelPoint and SetSelPoint, and the
                                ' drag start is snapped with the flag forced True. DragBool then
                                ' hands the gesture to ScreenMouseMove and ScreenMouseUp.
                                gridPoint_pic = SnapToGridP(A_pic, shift, True, m, margin_pic)
                                RemoveSelPoint()
                                ExchangeSel(resIdx, 0)
                                SetSelPoint()
                                dragStart_pic.X = gridPoint_pic.X
                                dragStart_pic.Y = gridPoint_pic.Y
                                SetSelMove(True, m, margin_pic)
                                DragBool = True
                            End If
                        Else
                            ' Clicking an unselected figure replaces the selection, or adds to it
                            ' when Ctrl is held.
                            If (shift And KEYCTRL) = 0 Then
                                RemoveSel()
                            End If
                            AddSel(selStartIdx)
                            SetSelPoint()
                            SetMsg(2)
                        End If
                    End If
                    DrawFig()
                End If
            ' Line mode. The second click either adds a point to the last figure (when LinkBool is
            ' set) or creates a new two-point FLINE.
            Case EMODE.MLINE
                If AreaBool Then
                    shp.Visible = False
                    If LinkBool Then
                        Fig(FigNum - 1).AddFigPoint(selEnd_pic.X, selEnd_pic.Y)
                    Else
                        ' The size passed is the signed offset from start to end: start (10,10)
                        ' and end (4,20) give -6 and 10.
                        AddFig(clsFigure.EFKIND.FLINE, selStart_pic.X, selStart_pic.Y, selEnd_pic.X - selStart_pic.X, selEnd_pic.Y - selStart_pic.Y)
                        Fig(FigNum - 1).AddFigPoint(selStart_pic.X, selStart_pic.Y)
                        Fig(FigNum - 1).AddFigPoint(selEnd_pic.X, selEnd_pic.Y)
                    End If
                    Fig(FigNum - 1).CheckFigArea()
                    SetDirty()
                    DrawFig()
                    LinkBool = False
                    ' Holding Ctrl on the second click sets LinkBool and, in the branch below,
                    ' immediately starts a new line at this click. The next click then extends the
                    ' same figure.
                    If (shift And KEYCTRL) > 0 Then
                        LinkBool = True
                    End If
                End If
                If Not AreaBool Or (shift And KEYCTRL) > 0 Then
                    dragStart_pic.X = snap_pic.X
                    dragStart_pic.Y = snap_pic.Y
                    shp.P1 = New PointF(dragStart_pic.X, dragStart_pic.Y)
                    shp.P2 = New PointF(dragStart_pic.X, dragStart_pic.Y)
                    shp.ShapeStyle = clsShape.ESHAPEMODE.SHAPEMODELINE
                    shp.Visible = True
                    AreaBool = True
                    SetMsg(5)
                Else
                    AreaBool = False
                    SetMsg(3)
                End If
            ' Rectangle, ellipse and function modes share the two-click box. The first click
            ' records the corner, and the second builds the figure from the ordered min/max
            ' corners.
            Case EMODE.MRECTANGLE, EMODE.MELLIPSE, EMODE.MFUNC
                If AreaBool Then
                    shp.Visible = False
                    selMin_pic.X = Math.Min(selEnd_pic.X, selStart_pic.X)
                    selMax_pic.X = Math.Max(selEnd_pic.X, selStart_pic.X)
                    selMin_pic.Y = Math.Min(selEnd_pic.Y, selStart_pic.Y)
                    selMax_pic.Y = Math.Max(selEnd_pic.Y, selStart_pic.Y)
                    ' This compares snapped pixel positions. A box with zero width or zero height
                    ' creates nothing, but the pending state is still cleared below.
                    If snap_pic.X <> dragStart_pic.X And snap_pic.Y <> dragStart_pic.Y Then
                        Select Case WMode
                            Case EMODE.MRECTANGLE
                                AddFig(clsFigure.EFKIND.FRECTANGLE, selMin_pic.X, selMin_pic.Y, selMax_pic.X - selMin_pic.X, selMax_pic.Y - selMin_pic.Y)
                                Fig(FigNum - 1).FStyle = 0
                                Fig(FigNum - 1).CheckFigArea()
                                SetDirty()
                            Case EMODE.MELLIPSE
                                AddFig(clsFigure.EFKIND.FELLIPSE, selMin_pic.X, selMin_pic.Y, selMax_pic.X - selMin_pic.X, selMax_pic.Y - selMin_pic.Y)
                                Fig(FigNum - 1).AddFigPoint(0, 360)
                                Fig(FigNum - 1).FStyle = 0
                                Fig(FigNum - 1).CheckFigArea()
                                SetDirty()
                            Case EMODE.MFUNC
                                ' A function figure centred in the box. Its scales and t interval
                                ' come from the ini file, and its domain runs symmetrically over
                                ' half the box width divided by Scale.X: a width of 100 with
                                ' Scale.X 25 gives -2 to 2.
                                AddFig(clsFigure.EFKIND.FFUNC, selMin_pic.X, selMin_pic.Y, selMax_pic.X - selMin_pic.X, selMax_pic.Y - selMin_pic.Y)
                                Fig(FigNum - 1).AddFigPoint((selMax_pic.X + selMin_pic.X) / 2, (selMax_pic.Y + selMin_pic.Y) / 2)
                                Fig(FigNum - 1).AddFigPoint(-1, 1)
                                Fig(FigNum - 1).TStr = "t;0"
                                Fig(FigNum - 1).AddFigPoint(ini.GetIniStr(SEC_NAME, "FunctionScaleX", DEFFUNCZOOMX), ini.GetIniStr(SEC_NAME, "FunctionScaleY", DEFFUNCZOOMY))
                                Fig(FigNum - 1).LWidth = ini.GetIniStr(SEC_NAME, "FunctionTInterval", DEFTINTERVAL)
                                Fig(FigNum - 1).DomainS = -(selMax_pic.X - selMin_pic.X) / 2 / Fig(FigNum - 1).Scale.X
                                Fig(FigNum - 1).DomainE = -Fig(FigNum - 1).DomainS
                                Fig(FigNum - 1).PNum = 2
                                funcIdx = FigNum - 1
                                ' A curved horizontal FLINE is added across the box middle and
                                ' linked to the function by AddPar(funcIdx, 2).
                                AddFig(clsFigure.EFKIND.FLINE, snap_pic.X, snap_pic.Y, 0, 0)
                                Fig(FigNum - 1).AddFigPoint(selMin_pic.X, (selMax_pic.Y + selMin_pic.Y) / 2)
                                Fig(FigNum - 1).AddFigPoint(selMax_pic.X, (selMax_pic.Y + selMin_pic.Y) / 2)
                                Fig(FigNum - 1).Curved = True
                                AddPar(funcIdx, 2)
                                AddSel(funcIdx)
                                DrawFig()
                                ' If the dialog is cancelled, the link and both new figures are
                                ' removed. The loop walks from FigNum - 1 down to funcIdx so that
                                ' removing one figure does not shift the index of the next.
                                If ShowDialogFig() = DialogResult.OK Then
                                    RemoveSel()
                                Else
                                    RemoveSel()
                                    RemovePar(ParNum - 1)
                                    For selIdx = FigNum - 1 To funcIdx Step -1
                                        RemoveFigPrimary(selIdx)
                                    Next
                                End If
                        End Select
                    End If
                    DrawFig()
                    AreaBool = False
                    SetMsg(3)
                Else
                    ' First click: the start point is recorded and the preview style is chosen for
                    ' the current mode.
                    dragStart_pic.X = snap_pic.X
                    dragStart_pic.Y = snap_pic.Y
                    Select Case WMode
                        Case EMODE.MRECTANGLE
                            shp.ShapeStyle = clsShape.ESHAPEMODE.SHAPEMODERECTANGLE
                        Case EMODE.MELLIPSE
                            shp.ShapeStyle = clsShape.ESHAPEMODE.SHAPEMODEELLIPSE
                        Case EMODE.MFUNC
                            shp.ShapeStyle = clsShape.ESHAPEMODE.SHAPEMODEDOTTEDRECTANGLE
                    End Select
                    shp.P1 = New PointF(dragStart_pic.X, dragStart_pic.Y)
                    shp.P2 = New PointF(dragStart_pic.X, dragStart_pic.Y)
                    shp.Visible = True
                    AreaBool = True
                    SetMsg(4)
                End If
            ' Text mode needs only one click. A text figure is created at the snapped point with
            ' defaults from the ini file, selected, and edited in the dialog; cancelling the
            ' dialog deletes it.
            Case EMODE.MWORD
                AddFig(clsFigure.EFKIND.FWORD, selEnd_pic.X, selEnd_pic.Y, 1, 1)
                Fig(FigNum - 1).AddFigPoint(ini.GetIniStr(SEC_NAME, "StringSize", DEFWORDSIZE), ini.GetIniInt(SEC_NAME, "StringFont", DEFWORDFONT))
                Fig(FigNum - 1).AddFigPoint(ini.GetIniInt(SEC_NAME, "StringScaleX", 1), ini.GetIniInt(SEC_NAME, "StringScaleY", 1))
                Fig(FigNum - 1).TStr = ini.GetIniStr(SEC_NAME, "String", DEFWORDSTR)
                Fig(FigNum - 1).PNum = 0
                Fig(FigNum - 1).UseCommand = ini.GetIniBool(SEC_NAME, "StringCommand", DEFWORDCOMMAND)
                AddSel(FigNum - 1)
                DrawFig()
                If ShowDialogFig() = DialogResult.OK Then
                    RemoveSel()
                Else
                    RemoveSel()
                    RemoveFigPrimary(FigNum - 1)
                End If
                DrawFig()
        End Select
    End Sub
    ''' <summary>
    ''' Updates the coordinate label, the rubber band and the drag preview as the pointer moves. It
    ''' never commits any change to the figures.
    ''' </summary>
    Private Sub ScreenMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim selStart_pic, selEnd_pic As PointF
        Dim A_pic, margin_pic, snap_pic As Point
        Dim m As Single
        m = zmpower
        margin_pic = New Point(picOffset.X - pctMain.Left, picOffset.Y - pctMain.Top)
        A_pic = pctMain.PointToClient(sender.PointToScreen(New Point(e.X, e.Y)))
        snap_pic = SnapToGridP(A_pic, shift, DragBool Or WMode <> EMODE.MAREA, m, margin_pic)
        selEnd_pic = New PointF((snap_pic.X - margin_pic.X) / m, (snap_pic.Y - margin_pic.Y) / m)
        If AreaBool Or DragBool Then
            selStart_pic = New PointF((dragStart_pic.X - margin_pic.X) / m, (dragStart_pic.Y - margin_pic.Y) / m)
        End If
        ' mousePoint_pic is always snapped with the flag True, whatever the mode.
        mousePoint_pic = SnapToGridP(A_pic, shift, True, m, margin_pic)
        If AreaBool Then
            ' The label shows start, end and the signed size, for example (1.000, 2.000)-(4.000,
            ' 6.000)[3.000×4.000].
            lblCrd.Text = "(" & selStart_pic.X.ToString("0.000") & ", " & selStart_pic.Y.ToString("0.000") & ")-(" & selEnd_pic.X.ToString("0.000") & ", " & selEnd_pic.Y.ToString("0.000") & ")[" & (selEnd_pic.X - selStart_pic.X).ToString("0.000") & "×" & (selEnd_pic.Y - selStart_pic.Y).ToString("0.000") & "]"
        Else
            lblCrd.Text = "(" & selEnd_pic.X.ToString("0.000") & ", " & selEnd_pic.Y.ToString("0.000") & ")"
        End If
        If AreaBool Then
            Select Case WMode
                Case EMODE.MAREA
                    shp.P1 = New PointF(dragStart_pic.X, dragStart_pic.Y)
                    shp.P2 = New PointF(snap_pic.X, snap_pic.Y)
                Case EMODE.MLINE, EMODE.MRECTANGLE, EMODE.MELLIPSE, EMODE.MFUNC
                    shp.P1 = New PointF(dragStart_pic.X, dragStart_pic.Y)
                    shp.P2 = New PointF(snap_pic.X, snap_pic.Y)
            End Select
        End If
        If DragBool Then
            Select Case WMode
                Case EMODE.MAREA
                    Dim tPoint As PointF
                    tPoint = New PointF(snap_pic.X, snap_pic.Y)
                    ' Without Shift, the drag point is clamped so that moveStart_pic and
                    ' moveEnd_pic, shifted by the drag offset, stay between margin_pic and
                    ' margin_pic plus Siz scaled by m. For example, with margin 10, moveStart.X 30
                    ' and dragStart.X 50, tPoint.X cannot go below 30.
                    If (shift And KEYSHIFT) = 0 Then
                        tPoint.X = Math.Max(tPoint.X, dragStart_pic.X - moveStart_pic.X + margin_pic.X)
                        tPoint.X = Math.Min(tPoint.X, Siz.Width * m + margin_pic.X - (moveEnd_pic.X - dragStart_pic.X))
                        tPoint.Y = Math.Max(tPoint.Y, dragStart_pic.Y - moveStart_pic.Y + margin_pic.Y)
                        tPoint.Y = Math.Min(tPoint.Y, Siz.Height * m + margin_pic.Y - (moveEnd_pic.Y - dragStart_pic.Y))
                    End If
                    ' The preview moves by the same offset that ScreenMouseUp will apply.
                    shp.MoveP1(New PointF(moveStart_pic.X + tPoint.X - dragStart_pic.X, moveStart_pic.Y + tPoint.Y - dragStart_pic.Y))
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Finishes a selection drag. The clamp repeats the one in ScreenMouseMove so that the
    ''' committed move matches the preview, and the pixel offset is converted to figure units before
    ''' it reaches MoveSelFig.
    ''' </summary>
    Private Sub ScreenMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim tPoint, selEnd_pic, selStart_pic As PointF
        Dim A_pic, margin_pic, snap_pic As Point
        Dim m As Single
        m = zmpower
        margin_pic = New Point(picOffset.X - pctMain.Left, picOffset.Y - pctMain.Top)
        A_pic = pctMain.PointToClient(sender.PointToScreen(New Point(e.X, e.Y)))
        snap_pic = SnapToGridP(A_pic, shift, DragBool Or WMode <> EMODE.MAREA, m, margin_pic)
        ' Only a drag is finished on release. AreaBool is not touched here, so drawn shapes still
        ' wait for the next press.
        If DragBool Then
            Select Case WMode
                Case EMODE.MAREA
                    DragBool = False
                    tPoint.X = snap_pic.X
                    tPoint.Y = snap_pic.Y
                    If (shift And KEYSHIFT) = 0 Then
                        tPoint.X = Math.Max(tPoint.X, dragStart_pic.X - moveStart_pic.X + margin_pic.X)
                        tPoint.X = Math.Min(tPoint.X, Siz.Width * m + margin_pic.X - (moveEnd_pic.X - dragStart_pic.X))
                        tPoint.Y = Math.Max(tPoint.Y, dragStart_pic.Y - moveStart_pic.Y + margin_pic.Y)
                        tPoint.Y = Math.Min(tPoint.Y, Siz.Height * m + margin_pic.Y - (moveEnd_pic.Y - dragStart_pic.Y))
                    End If
                    selEnd_pic = New PointF((tPoint.X - margin_pic.X) / m, (tPoint.Y - margin_pic.Y) / m)
                    selStart_pic = New PointF((dragStart_pic.X - margin_pic.X) / m, (dragStart_pic.Y - margin_pic.Y) / m)
                    MoveSelFig(selEnd_pic.X - selStart_pic.X, selEnd_pic.Y - selStart_pic.Y, False)
                    shp.Visible = False
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Shows the Default cursor only in MAREA mode over a hit figure, and the Cross cursor
    ''' otherwise. While a shape is pending, the cursor is left as it is.
    ''' </summary>
    Private Sub ScreenSetCursor(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim A_pic, margin_pic As Point
        Dim m As Single
        m = zmpower
        margin_pic = New Point(picOffset.X - pctMain.Left, picOffset.Y - pctMain.Top)
        A_pic = pctMain.PointToClient(sender.PointToScreen(New Point(e.X, e.Y)))
        If Not AreaBool Then
            ' This hit test passes False for the hide flag, whereas ScreenMouseDown passes the
            ' KEYHIDE state, so the cursor can disagree with what a click would select while
            ' PageDown is held.
            If GetSelFig(A_pic.X, A_pic.Y, False, m, margin_pic) = -1 Or WMode <> EMODE.MAREA Then
                pctMain.Cursor = Cursors.Cross
            Else
                pctMain.Cursor = Cursors.Default
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each context menu item copies the enabled state of its main menu twin, so any new pair has
    ''' to be added here as well.
    ''' </summary>
    Private Sub ShowShortCut(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        cmnuCut.Enabled = mnuCut.Enabled
        cmnuCopy.Enabled = mnuCopy.Enabled
        cmnuPaste.Enabled = mnuPaste.Enabled
        cmnuDelete.Enabled = mnuDelete.Enabled
        cmnuDeletePnt.Enabled = mnuDeletePnt.Enabled
        cmnuAll.Enabled = mnuAll.Enabled
        cmnuAllPnt.Enabled = mnuAllPnt.Enabled
        cmnuOrder.Enabled = mnuOrder.Enabled
        cmnuOrderFront.Enabled = mnuOrderFront.Enabled
        cmnuOrderBack.Enabled = mnuOrderBack.Enabled
        cmnuGroup.Enabled = mnuGroup.Enabled
        cmnuGroupN.Enabled = mnuGroupN.Enabled
        cmnuGroupR.Enabled = mnuGroupR.Enabled
        cmnuStatic.Enabled = mnuStatic.Enabled
        cmnuStaticN.Enabled = mnuStaticN.Enabled
        cmnuStaticA.Enabled = mnuStaticA.Enabled
        cmnuStaticU.Enabled = mnuStaticU.Enabled
        cmnuStaticE.Enabled = mnuStaticE.Enabled
        cmnuExtFig.Enabled = mnuExtFig.Enabled
        cmnuFig.Enabled = mnuFig.Enabled
        cmnuPnt.Enabled = mnuPnt.Enabled
        cmnuMain.Show(CType(sender, Control), New Point(e.X, e.Y))
    End Sub
#End Region
#Region "マウス操作"
    Private Sub pctMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pctMain.MouseDown
        ScreenMouseDown(sender, e)
    End Sub
    ''' <summary>
    ''' onPic records that the pointer is over the picture; MouseLeave clears it.
    ''' </summary>
    Private Sub pctMain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pctMain.MouseMove
        onPic = True
        ScreenMouseMove(sender, e)
        ScreenSetCursor(sender, e)
    End Sub
    Private Sub pctMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pctMain.MouseUp
        ScreenMouseUp(sender, e)
    End Sub
    Private Sub pctMain_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pctMain.MouseLeave
        onPic = False
    End Sub
    ''' <summary>
    ''' The panel forwards presses only while a shape is pending, so a shape can be finished outside
    ''' the picture.
    ''' </summary>
    Private Sub pnlMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlMain.MouseDown
        If AreaBool Then
            ScreenMouseDown(sender, e)
        End If
    End Sub
    Private Sub pnlMain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlMain.MouseMove
        If AreaBool Then
            ScreenMouseMove(sender, e)
            ScreenSetCursor(sender, e)
        End If
        ' The label is cleared after forwarding, so no coordinates show while the pointer is over
        ' the panel, even during a pending shape.
        lblCrd.Text = ""
    End Sub
    Private Sub pnlMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlMain.MouseUp
        If AreaBool Then
            ScreenMouseUp(sender, e)
        End If
    End Sub
#End Region
#Region "描画"
    ''' <summary>
    ''' Redraws every figure into pctMain.Image at the current zoom and offset, then refreshes the
    ''' control so the new image is shown.
    ''' </summary>
    Private Sub DrawFig()
        Dim margin_pic As Point
        margin_pic = New Point(picOffset.X - pctMain.Left, picOffset.Y - pctMain.Top)
        DrawFig(pctMain.Image, zmpower, margin_pic)
        pctMain.Refresh()
    End Sub
#End Region
End Class
