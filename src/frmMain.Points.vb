' Manages the small handle labels (lblPlace) that mark the editable points of the first selected
' figure. The list of selected handles lives in selPoint/selPointNum, and the point menus are
' enabled or disabled to match it. Handles are placed from drawing coordinates using zoom and
' offset, and each gets a resize cursor for its direction. Dragging a handle follows a fixed
' order. MouseDown snapshots the geometry into selPointAreaO/U/V and records dragStart_pic.
' MouseMove only moves labels as a preview. MouseUp writes the result into Fig. Slicing, point
' removal and grouping figures into Par records also live here.
Imports System.Math
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Splits the first selected polyline at its selected point indices. Each piece keeps the cut
    ''' point at both of its ends, so neighbouring pieces share that vertex. Piece 0 reuses the
    ''' original slot, the other pieces go into the following slots, and every piece ends up open.
    ''' </summary>
    Private Sub SliceFigPoint()
        Dim arrSliceIndex() As Integer, brr() As Integer
        Dim uBound1 As Integer, kf As Integer
        Dim poBackup() As PointF
        Dim ifig As Integer, i As Integer, j As Integer
        Dim pnB As Integer, tmp As Integer
        Dim idxCount As Integer
        ' Only Sel(0) is examined, and nothing happens unless it is a polyline with at least one
        ' selected point.
        If selPointNum <= 0 Or SelNum <= 0 Then Exit Sub
        ReDim arrSliceIndex(selPointNum - 1), brr(selPointNum - 1)
        If Fig(Sel(0)).FKind = clsFigure.EFKIND.FLINE Then
            ifig = Sel(0)
            pnB = Fig(ifig).PNum
            ' The original points are backed up because Fig(ifig).P is redimensioned while piece 0
            ' is built, yet every later piece still copies from the original vertex list.
            ReDim poBackup(pnB - 1)
            For i = 0 To pnB - 1
                poBackup(i) = Fig(ifig).P(i)
            Next
            For i = 0 To selPointNum - 1
                arrSliceIndex(i) = selPoint(i)
            Next
            idxCount = selPointNum
            ' Exchange sort into ascending order, so that pieces are produced in vertex order
            ' along the line.
            For i = 0 To selPointNum - 1
                For j = i + 1 To selPointNum - 1
                    If arrSliceIndex(j) < arrSliceIndex(i) Then tmp = arrSliceIndex(j) : arrSliceIndex(j) = arrSliceIndex(i) : arrSliceIndex(i) = tmp
                Next
            Next
            RemoveSel()
            ' For a closed ring, the first cut is repeated at the end so that the last piece wraps
            ' around. For example, with cuts [1,4] brr becomes [1,4,1], which gives two pieces.
            If Fig(ifig).Closed Then
                brr = arrSliceIndex
                uBound1 = idxCount + 1
                ReDim Preserve brr(uBound1 - 1)
                brr(uBound1 - 1) = brr(0)
            Else
                ' For an open line, the endpoints 0 and PNum-1 are added as boundaries unless they
                ' are already cuts. For example, with 6 points and a cut at 2, brr is [0,2,5].
                uBound1 = idxCount : kf = 0
                If arrSliceIndex(0) > 0 Then
                    uBound1 += 1
                    kf = 1
                End If
                If arrSliceIndex(idxCount - 1) < Fig(ifig).PNum - 1 Then
                    uBound1 += 1
                End If
                ReDim brr(uBound1 - 1)
                brr(0) = 0
                brr(uBound1 - 1) = Fig(ifig).PNum - 1
                For i = 0 To idxCount - 1
                    brr(i + kf) = arrSliceIndex(i)
                Next
            End If
            ' brr holds uBound1-1 pieces. Fig(ifig) takes the first piece, so one new figure is
            ' requested for each of the remaining uBound1-2 pieces.
            For i = 0 To uBound1 - 3
                AddFig(ifig + 1 + i)
            Next
            For i = 0 To uBound1 - 2
                If i > 0 Then
                    ' The clone is taken after piece 0 has been rewritten, so it inherits
                    ' Closed=False and the other properties. Only PNum and P are replaced
                    ' afterwards.
                    Fig(ifig + i) = Fig(ifig).Clone
                End If
                ' The point count is the span from brr(i) to brr(i+1) plus one, wrapping modulo
                ' pnB. Open, 6 points, brr [0,2,5]: the pieces get 3 and 4 points. Closed with a
                ' single cut at 2: (5+0) Mod 6 + 2 = 7, giving points 2,3,4,5,0,1,2.
                Fig(ifig + i).PNum = (pnB - 1 + brr(i + 1) - brr(i)) Mod pnB + 2
                ReDim Fig(ifig + i).P(Fig(ifig + i).PNum - 1)
                For j = 0 To Fig(ifig + i).PNum - 1
                    Fig(ifig + i).P(j) = poBackup((brr(i) + j) Mod pnB)
                Next
                Fig(ifig + i).Closed = False
                Fig(ifig + i).CheckFigArea()
            Next
            ' Point selection is cleared and only the first piece is reselected.
            RemoveSelPoint()
            AddSel(ifig)
        End If
    End Sub
    ''' <summary>
    ''' Replaces each selected figure with the polyline(s) from MakeLineFigure and removes figures
    ''' for which it returns Nothing. The first result takes the original slot, and the others are
    ''' appended at the end and added to the selection. The loop runs backwards from a bound
    ''' computed once, so appended selection entries are never revisited.
    ''' </summary>
    Private Sub ChangeToLineFigure()
        Dim i As Integer, j As Integer
        Dim fg() As clsFigure = Nothing
        For i = SelNum - 1 To 0 Step -1
            fg = Fig(Sel(i)).MakeLineFigure
            If fg Is Nothing Then
                RemoveFig(Sel(i))
            Else
                Fig(Sel(i)) = Nothing : Fig(Sel(i)) = fg(0)
                For j = 1 To fg.Length - 1
                    AddFig(clsFigure.EFKIND.FLINE, 0, 0, 0, 0) : Fig(FigNum - 1) = fg(j)
                    AddSel(FigNum - 1) : ExchangeSel(SelNum - 1)
                Next
                fg = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends one handle index to the selection and enables the point menus. Callers check
    ''' membership first, for example MouseDown through pn.
    ''' </summary>
    Private Sub AddSelPoint(ByVal num As Integer)
        ReDim Preserve selPoint(selPointNum)
        selPoint(selPointNum) = num : selPointNum += 1
        SetSelPointEnabled(True)
    End Sub
    ''' <summary>
    ''' Selects every handle of Sel(0). A polyline has one handle per vertex, and the other kinds
    ''' use the fixed counts LBLNUMW, LBLNUMF or LBLNUMA.
    ''' </summary>
    Private Sub AddSelPoint()
        Select Case Fig(Sel(0)).FKind
            Case clsFigure.EFKIND.FLINE     'ポリ線
                selPointNum = Fig(Sel(0)).PNum
            Case clsFigure.EFKIND.FWORD     '計算
                selPointNum = LBLNUMW
            Case clsFigure.EFKIND.FFUNC     '関数グラフ
                selPointNum = LBLNUMF
            Case Else
                selPointNum = LBLNUMA
        End Select
        Dim i As Integer
        ' With a count of zero the array is left untouched and the menus keep their state.
        If selPointNum > 0 Then
            ReDim Preserve selPoint(selPointNum - 1)
            For i = 0 To selPointNum - 1
                selPoint(i) = i
            Next
            SetSelPointEnabled(True)
        End If
    End Sub
    ''' <summary>
    ''' Keeps only the selected indices that fall in 0..lblPlaceNum-1, in their original order, and
    ''' disables the point menus if none remain.
    ''' </summary>
    Private Sub InitSelPoint()
        Dim i As Integer, keptSelPoint() As Integer, cnt As Integer
        ' Starts from an empty array so that Clone still yields a valid zero-length selection when
        ' nothing survives.
        ReDim keptSelPoint(-1)
        cnt = 0
        For i = 0 To selPointNum - 1
            If selPoint(i) >= 0 And selPoint(i) < lblPlaceNum Then ReDim Preserve keptSelPoint(cnt) : keptSelPoint(cnt) = selPoint(i) : cnt += 1
        Next
        selPoint = keptSelPoint.Clone : selPointNum = cnt
        If selPointNum = 0 Then SetSelPointEnabled(False)
    End Sub
    Private Sub SetSelPointEnabled(ByVal mode As Boolean)
        mnuPnt.Enabled = mode : mnuDeletePnt.Enabled = mode
        mnuConnectPnt.Enabled = mode : mnuSlicePnt.Enabled = mode
    End Sub
    ''' <summary>
    ''' Removes the entry at position index, not the entry with that value, and shifts later ones
    ''' down. For example, [3,5,8] with index 1 becomes [3,8]. The menus are not disabled here.
    ''' </summary>
    Private Sub RemoveSelPoint(ByVal index As Integer)
        ' arr keeps the old contents because the ReDim below allocates a new array for selPoint.
        Dim i As Integer, arr() As Integer = selPoint
        selPointNum -= 1
        ReDim selPoint(selPointNum - 1)
        For i = 0 To selPointNum - 1
            If i < index Then selPoint(i) = arr(i) Else selPoint(i) = arr(i + 1)
        Next
    End Sub
    Private Sub RemoveSelPoint()
        ReDim selPoint(-1) : selPointNum = 0
        SetSelPointEnabled(False)
    End Sub
    ''' <summary>
    ''' Places the handles for a figure. The pctMain offsets cancel, so a handle lands at P*zoom +
    ''' picOffset - 2. For example, P=(10,20), zoom 2 and picOffset=(5,7) give (23,45).
    ''' </summary>
    Private Sub SetSelPointLocation(ByRef ifig As clsFigure)
        Dim i As Integer, fzm As Single, ofs As Point
        fzm = zmpower : ofs = New Point(picOffset.X - pctMain.Left, picOffset.Y - pctMain.Top)
        Select Case ifig.FKind
            Case clsFigure.EFKIND.FLINE     'ポリ線
                For i = 0 To ifig.PNum - 1
                    lblPlace(i).Location = New Point(ifig.P(i).X * fzm + ofs.X - 2 + pctMain.Left, ifig.P(i).Y * fzm + ofs.Y - 2 + pctMain.Top)
                Next
            Case clsFigure.EFKIND.FWORD     '計算
                lblPlace(0).Location = New Point(ifig.O.X * fzm + ofs.X - 2 + pctMain.Left, ifig.O.Y * fzm + ofs.Y - 2 + pctMain.Top)
            Case clsFigure.EFKIND.FFUNC     '関数グラフ
                SetSelPointAreaLocation(ifig.O, ifig.U, ifig.V, fzm, ofs)
                lblPlace(LBLMC).Location = New Point(ifig.FuncCenter.X * fzm + ofs.X - 2 + pctMain.Left, ifig.FuncCenter.Y * fzm + ofs.Y - 2 + pctMain.Top)
            Case Else
                SetSelPointAreaLocation(ifig.O, ifig.U, ifig.V, fzm, ofs)
        End Select
    End Sub
    ''' <summary>
    ''' Positions the LBLNUMA box handles of the parallelogram o, u, v, using the same pixel formula
    ''' as SetSelPointLocation.
    ''' </summary>
    Private Sub SetSelPointAreaLocation(ByVal o As PointF, ByVal u As PointF, ByVal v As PointF, ByRef zm As Single, ByRef ofs As Drawing.Point)
        Dim i As Integer, p As PointF
        For i = 0 To LBLNUMA - 1
            p = GetSelPointAreaLocation(i, o, u, v)
            lblPlace(i).Location = New Point(p.X * zm + ofs.X - 2 + pctMain.Left, p.Y * zm + ofs.Y - 2 + pctMain.Top)
        Next
    End Sub
    ''' <summary>
    ''' The box is the parallelogram with corner o and edge vectors u and v. Its handles are the
    ''' four corners (o, o+u, o+u+v, o+v) and the four edge midpoints.
    ''' </summary>
    Private Function GetSelPointAreaLocation(ByVal index As Integer, ByVal o As PointF, ByVal u As PointF, ByVal v As PointF) As PointF
        Dim pa As PointF
        Select Case index
            Case LBLTL
                pa = New PointF(0, 0)
            Case LBLTC
                pa = New PointF(u.X / 2, u.Y / 2)
            Case LBLTR
                pa = u
            Case LBLMR
                pa = New PointF(u.X + v.X / 2, u.Y + v.Y / 2)
            Case LBLBR
                pa = New PointF(u.X + v.X, u.Y + v.Y)
            Case LBLBC
                pa = New PointF(u.X / 2 + v.X, u.Y / 2 + v.Y)
            Case LBLBL
                pa = v
            Case LBLML
                pa = New PointF(v.X / 2, v.Y / 2)
        End Select
        ' Example: o=(0,0), u=(10,0), v=(0,6) gives LBLMR=(10,3) and LBLBC=(5,6). An unlisted
        ' index leaves pa at (0,0) and returns o.
        GetSelPointAreaLocation = New PointF(o.X + pa.X, o.Y + pa.Y)
    End Function
    ''' <summary>
    ''' Dragging box handle idx from dragStart_pic to p (pixels at zoom zm) gives the new space
    ''' po2, pu2, pv2. A corner moves its two edges, an edge handle one; the opposite side stays.
    ''' </summary>
    Private Sub SetSelPointAreaExtend(ByVal idx As Integer, ByVal o As PointF, ByVal u As PointF, ByVal v As PointF, ByVal dragStart_pic As Point, ByVal p As Point, ByRef po2 As PointF, ByRef pu2 As PointF, ByRef pv2 As PointF, ByVal zm As Single)
        ' A handle whose index Mod 4 is 1 moves only along V, one whose index Mod 4 is 3 moves
        ' only along U, and the other handles move along both. For example, idx 5 has its X
        ' component zeroed.
        Dim ubool As Boolean = (idx Mod 4 <> 1), vbool As Boolean = (idx Mod 4 <> 3)
        Dim d As PointF
        d = SnapToGridPO(New PointF(p.X - dragStart_pic.X, p.Y - dragStart_pic.Y), GetSelPointAreaLocation(idx, o, u, v), u, v, ubool, vbool, shift, True, zm)
        If Not ubool Then d.X = 0
        If Not vbool Then d.Y = 0
        ' The snapped offset is in pixels, so dividing by the zoom turns it into the drawing-unit
        ' amounts along U and V.
        SetAreaExtend(idx, o, u, v, d.X / zm, d.Y / zm, po2, pu2, pv2)
    End Sub
    ''' <summary>
    ''' Moves handle idx by du along U and dv along V (drawing units). U and V keep their
    ''' directions, and neither gets shorter than FIGSIZE_MIN.
    ''' </summary>
    Private Sub SetAreaExtend(ByVal idx As Integer, ByVal o As PointF, ByVal u As PointF, ByVal v As PointF, ByVal du As Single, ByVal dv As Single, ByRef po2 As PointF, ByRef pu2 As PointF, ByRef pv2 As PointF)
        ' The current edge lengths are recomputed from the new offsets. ou and ov give how far the
        ' origin shifts along U and V when a near-side handle moves.
        Dim lu As Single = AbsVector(u), lv As Single = AbsVector(v)
        Dim ou As Single = 0, ov As Single = 0
        Select Case idx
            Case LBLTR, LBLMR, LBLBR : lu = Max(lu + du, FIGSIZE_MIN)
            ' A near-side handle moves the origin and shortens U by the same amount. For example,
            ' lu=50 and du=-10 gives ou=-10 and lu=60. The Min keeps lu at or above FIGSIZE_MIN.
            Case LBLTL, LBLBL, LBLML : ou = Min(du, lu - FIGSIZE_MIN) : lu -= ou
        End Select
        Select Case idx
            Case LBLBR, LBLBC, LBLBL : lv = Max(lv + dv, FIGSIZE_MIN)
            Case LBLTL, LBLTC, LBLTR : ov = Min(dv, lv - FIGSIZE_MIN) : lv -= ov
        End Select
        po2 = MultiplyVector(u, v, New PointF(ou, ov))
        po2 = New PointF(o.X + po2.X, o.Y + po2.Y)
        ' Each edge is rescaled to its new length while keeping its original direction.
        pu2 = New PointF(u.X * lu / AbsVector(u), u.Y * lu / AbsVector(u))
        pv2 = New PointF(v.X * lv / AbsVector(v), v.Y * lv / AbsVector(v))
    End Sub
    ''' <summary>
    ''' Polyline vertices, a word origin and a function center move freely and get SizeAll. Box
    ''' handles get directional cursors.
    ''' </summary>
    Private Sub SetSelPointCursor(ByRef ifig As clsFigure)
        Select Case ifig.FKind
            Case clsFigure.EFKIND.FLINE
                For i As Integer = 0 To ifig.PNum - 1
                    lblPlace(i).Cursor = Cursors.SizeAll
                Next
            Case clsFigure.EFKIND.FWORD
                lblPlace(0).Cursor = Cursors.SizeAll
            Case clsFigure.EFKIND.FFUNC
                SetSelPointAreaCursor(ifig)
                lblPlace(LBLMC).Cursor = Cursors.SizeAll
            Case Else
                SetSelPointAreaCursor(ifig)
        End Select
    End Sub
    Private Sub SetSelPointAreaCursor(ByRef iFig As clsFigure)
        Dim vu As Single, vv As Single
        vu = AbsVector(iFig.U) : vv = AbsVector(iFig.V)
        ' Handles 0 and 2 use the sum and difference of the unit edge vectors, that is, the
        ' diagonals. Handles 1 and 3 use U and V directly.
        lblPlace(0).Cursor = GetVectorCursor(New PointF(iFig.V.X / vv - iFig.U.X / vu, iFig.V.Y / vv - iFig.U.Y / vu))
        lblPlace(1).Cursor = GetVectorCursor(iFig.U)
        lblPlace(2).Cursor = GetVectorCursor(New PointF(iFig.V.X / vv + iFig.U.X / vu, iFig.V.Y / vv + iFig.U.Y / vu))
        lblPlace(3).Cursor = GetVectorCursor(iFig.V)
        ' Handles 4 to 7 copy the cursors of 0 to 3, since each pair lies on the same axis.
        lblPlace(4).Cursor = lblPlace(0).Cursor : lblPlace(5).Cursor = lblPlace(1).Cursor
        lblPlace(6).Cursor = lblPlace(2).Cursor : lblPlace(7).Cursor = lblPlace(3).Cursor
    End Sub
    ''' <summary>
    ''' The returned cursor is perpendicular to p. For example, p=(1,0) gives 0° and SizeNS, while
    ''' p=(0,-1) gives -90+180 = 90° and SizeWE.
    ''' </summary>
    Private Function GetVectorCursor(ByVal p As PointF) As Cursor
        Dim rd As Single
        ' The angle is folded into [0,180) because a direction and its reverse share a cursor.
        rd = (RadToDeg(Atan2(p.Y, p.X)) + 180) Mod 180
        If rd < 22.5 Or rd >= 157.5 Then
            GetVectorCursor = Cursors.SizeNS
        ElseIf rd < 67.5 Then
            GetVectorCursor = Cursors.SizeNESW
        ElseIf rd < 112.5 Then
            GetVectorCursor = Cursors.SizeWE
        Else
            GetVectorCursor = Cursors.SizeNWSE
        End If
    End Function
    ''' <summary>
    ''' Deletes the selected vertices of a polyline in Sel(0), provided at least two points would
    ''' remain.
    ''' </summary>
    Private Sub RemoveSelFigPoint()
        Dim i As Integer, j As Integer, k As Integer
        If SelNum = 0 Then Exit Sub
        If Fig(Sel(0)).FKind <> clsFigure.EFKIND.FLINE Then Exit Sub
        If Fig(Sel(0)).PNum - selPointNum <= 1 Then Exit Sub
        ' Each removal renumbers the higher selected indices. For example, with selPoint [3,1],
        ' removing vertex 1 turns 3 into 2, and the next pass then removes vertex 2. Inner passes
        ' run backwards so that RemoveSelPoint(j) does not shift entries still to be checked.
        For i = selPointNum - 1 To 0 Step -1
            k = selPoint(i)
            Fig(Sel(0)).RemoveFigPoint(k)
            For j = selPointNum - 1 To 0 Step -1
                If selPoint(j) > k Then
                    selPoint(j) -= 1
                ElseIf selPoint(j) = k Then
                    RemoveSelPoint(j)
                End If
            Next
        Next
        ' The selection is cleared, then redrawn and marked dirty.
        RemoveSelPoint()
        SetSelPoint()
        DrawFig()
        SetDirty()
    End Sub
    ''' <summary>
    ''' Begins a handle drag or changes the handle selection. A right click still updates the
    ''' selection and then opens the shortcut menu.
    ''' </summary>
    Private Sub lblPlace_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim p As Point, idx As Integer, i As Integer, pn As Integer = -1
        For i = 0 To lblPlaceNum - 1
            If sender Is lblPlace(i) Then
                idx = i
                Exit For
            End If
        Next
        ' Label-relative mouse coordinates are converted to pixels relative to pctMain, matching
        ' dragStart_pic and the later move and up handlers.
        p.X = e.X + lblPlace(idx).Left - pctMain.Left
        p.Y = e.Y + lblPlace(idx).Top - pctMain.Top
        If SelNum > 0 Then
            If e.Button <> Windows.Forms.MouseButtons.Right Then
                StretchBool = True : dragStart_pic = p
                ' ctrlCount restarts from the parity saved at the last copy, so a copied point
                ' goes on the same side as before.
                ctrlCount = ctrlCountD Mod 2
                Select Case Fig(Sel(0)).FKind
                    Case clsFigure.EFKIND.FLINE
                        ' The geometry is snapshotted here, because MouseMove and MouseUp compute
                        ' everything as an offset from these values.
                        selPointAreaO = Fig(Sel(0)).P(idx)
                    Case clsFigure.EFKIND.FWORD
                        selPointAreaO = Fig(Sel(0)).O
                    Case Else
                        If idx < LBLNUMA Then
                            selPointAreaO = Fig(Sel(0)).O : selPointAreaU = Fig(Sel(0)).U : selPointAreaV = Fig(Sel(0)).V
                        Else
                            selPointAreaO = Fig(Sel(0)).FuncCenter
                        End If
                End Select
            End If
            ' pn is the position of the clicked handle in the selection, or -1 if it is not
            ' selected.
            For i = 0 To selPointNum - 1
                If selPoint(i) = idx Then pn = i
            Next
            ' copyPointBool stays True unless Ctrl was used at press time to change the selection,
            ' so a Ctrl-drag copy needs Ctrl to be pressed after the mouse goes down.
            copyPointBool = True
            If pn >= 0 Then
                If (shift And KEYCTRL) > 0 Then
                    If selPointNum > 1 Then RemoveSelPoint(pn) : copyPointBool = False
                End If
            Else
                If (shift And KEYCTRL) > 0 Then
                    copyPointBool = False
                Else
                    ReDim selPoint(-1) : selPointNum = 0
                End If
                AddSelPoint(idx)
            End If
        End If
        If e.Button = Windows.Forms.MouseButtons.Right Then ShowShortCut(sender, e)
    End Sub
    ''' <summary>
    ''' Drag preview only. It moves the labels and tints the neighbours, and never changes Fig.
    ''' </summary>
    Private Sub lblPlace_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim p As Point, idx As Integer, i As Integer
        Dim zm As Single, ofs As Point
        Dim pi As PointF, pfi As PointF
        Dim po2 As PointF, pu2 As PointF, pv2 As PointF
        zm = zmpower : ofs = New Point(picOffset.X - pctMain.Left, picOffset.Y - pctMain.Top)
        onPic = True
        If e.Button = Windows.Forms.MouseButtons.Right Then Exit Sub
        For i = 0 To lblPlaceNum - 1
            If sender Is lblPlace(i) Then
                idx = i
                Exit For
            End If
        Next
        p.X = e.X + lblPlace(idx).Left - pctMain.Left
        p.Y = e.Y + lblPlace(idx).Top - pctMain.Top
        ' The pixel offset is snapped relative to the stored origin. Dividing by zm later turns it
        ' into drawing units.
        pfi = SnapToGridPO(New PointF(p.X - dragStart_pic.X, p.Y - dragStart_pic.Y), selPointAreaO, shift, True, zm)
        ScreenMouseMove(sender, e)
        If StretchBool Then
            Select Case Fig(Sel(0)).FKind
                Case clsFigure.EFKIND.FLINE     'ポリ線
                    pi = New PointF(selPointAreaO.X + pfi.X / zm, selPointAreaO.Y + pfi.Y / zm)
                    SetBound(pi)
                    ' Under a Ctrl copy, the neighbour that will receive the new point is tinted:
                    ' the previous handle when ctrlCount is even, the next one when it is odd.
                    If (shift And KEYCTRL) > 0 And copyPointBool Then
                        If ctrlCount Mod 2 = 0 Then
                            If idx > 0 Then lblPlace(idx - 1).BackColor = ColorTranslator.FromWin32(COPY_COLOR_P)
                            If idx < Fig(Sel(0)).PNum - 1 Then lblPlace(idx + 1).BackColor = ColorTranslator.FromWin32(NOT_SELECTED_COLOR_P)
                        Else
                            If idx > 0 Then lblPlace(idx - 1).BackColor = ColorTranslator.FromWin32(NOT_SELECTED_COLOR_P)
                            If idx < Fig(Sel(0)).PNum - 1 Then lblPlace(idx + 1).BackColor = ColorTranslator.FromWin32(COPY_COLOR_P)
                        End If
                    Else
                        If idx > 0 Then lblPlace(idx - 1).BackColor = ColorTranslator.FromWin32(NOT_SELECTED_COLOR_P)
                        If idx < Fig(Sel(0)).PNum - 1 Then lblPlace(idx + 1).BackColor = ColorTranslator.FromWin32(NOT_SELECTED_COLOR_P)
                    End If
                    lblPlace(idx).Location = New Point(pi.X * zm + ofs.X - 2 + pctMain.Left, pi.Y * zm + ofs.Y - 2 + pctMain.Top)
                Case clsFigure.EFKIND.FWORD     '計算
                    pi = New PointF(selPointAreaO.X + pfi.X / zm, selPointAreaO.Y + pfi.Y / zm)
                    SetBound(pi)
                    lblPlace(0).Location = New Point(pi.X * zm + ofs.X - 2 + pctMain.Left, pi.Y * zm + ofs.Y - 2 + pctMain.Top)
                Case Else
                    ' Box handles recompute the whole resized parallelogram and reposition all of
                    ' its handles. Any handle beyond LBLNUMA is the function center.
                    If idx < LBLNUMA Then
                        SetSelPointAreaExtend(idx, selPointAreaO, selPointAreaU, selPointAreaV, dragStart_pic, p, po2, pu2, pv2, zm)
                        SetSelPointAreaLocation(po2, pu2, pv2, zm, ofs)
                    Else
                        pi = New PointF(selPointAreaO.X + pfi.X / zm, selPointAreaO.Y + pfi.Y / zm)
                        SetBound(pi)
                        lblPlace(idx).Location = New Point(pi.X * zm + ofs.X - 2 + pctMain.Left, pi.Y * zm + ofs.Y - 2 + pctMain.Top)
                    End If
            End Select
        End If
    End Sub
    Private Sub lblPlace_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        onPic = False
    End Sub
    ''' <summary>
    ''' Ends a drag and commits it into Fig. DrawFig and SetSelPoint then run whether or not
    ''' anything changed.
    ''' </summary>
    Private Sub lblPlace_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim p As Point, pi As PointF, pfi As PointF
        Dim po2 As PointF, pu2 As PointF, pv2 As PointF
        Dim idx As Integer, i As Integer
        Dim zm As Single, ofs As Point
        Dim changed As Boolean
        zm = zmpower : ofs = New Point(picOffset.X - pctMain.Left, picOffset.Y - pctMain.Top)
        changed = False
        If e.Button = Windows.Forms.MouseButtons.Right Then Exit Sub
        For i = 0 To lblPlaceNum - 1
            If sender Is lblPlace(i) Then
                idx = i
                Exit For
            End If
        Next
        p.X = e.X + lblPlace(idx).Left - pctMain.Left
        p.Y = e.Y + lblPlace(idx).Top - pctMain.Top
        pfi = SnapToGridPO(New PointF(p.X - dragStart_pic.X, p.Y - dragStart_pic.Y), selPointAreaO, shift, True, zm)
        If StretchBool Then
            StretchBool = False
            Select Case Fig(Sel(0)).FKind
                Case clsFigure.EFKIND.FLINE     'ポリ線
                    pi = New PointF(selPointAreaO.X + pfi.X / zm, selPointAreaO.Y + pfi.Y / zm)
                    SetBound(pi)
                    ' In copy mode a point is inserted at idx (even ctrlCount) or idx+1 (odd), and
                    ' the dragged position is written there. In the odd case that new point
                    ' becomes the only selected handle.
                    If (shift And KEYCTRL) > 0 And copyPointBool Then
                        If ctrlCount Mod 2 = 0 Then
                            Fig(Sel(0)).AddFigPoint(pi.X, pi.Y, idx)
                            Fig(Sel(0)).P(idx) = pi
                        Else
                            Fig(Sel(0)).AddFigPoint(pi.X, pi.Y, idx + 1)
                            Fig(Sel(0)).P(idx + 1) = pi
                            RemoveSelPoint() : AddSelPoint(idx + 1)
                        End If
                        ' The parity is saved so that the next MouseDown starts from it.
                        ctrlCountD = ctrlCount
                        changed = True
                        SetDirty()
                    Else
                        ' A move counts only if some axis changed by at least EPSILON, so a click
                        ' without movement does not mark the document dirty.
                        If Abs(pi.X - selPointAreaO.X) >= EPSILON Or Abs(pi.Y - selPointAreaO.Y) >= EPSILON Then
                            Fig(Sel(0)).P(idx) = pi : changed = True
                        End If
                    End If
                Case clsFigure.EFKIND.FWORD     '計算
                    pi = New PointF(selPointAreaO.X + pfi.X / zm, selPointAreaO.Y + pfi.Y / zm)
                    SetBound(pi)
                    If Abs(pi.X - selPointAreaO.X) >= EPSILON Or Abs(pi.Y - selPointAreaO.Y) >= EPSILON Then
                        Fig(Sel(0)).O = pi : changed = True
                    End If
                Case Else
                    If idx < LBLNUMA Then
                        SetSelPointAreaExtend(idx, selPointAreaO, selPointAreaU, selPointAreaV, dragStart_pic, p, po2, pu2, pv2, zm)
                        ' The box is committed only if O, U or V differs from the stored figure by
                        ' EPSILON or more.
                        If Abs(po2.X - Fig(Sel(0)).O.X) >= EPSILON Or Abs(po2.Y - Fig(Sel(0)).O.Y) >= EPSILON Or Abs(pu2.X - Fig(Sel(0)).U.X) >= EPSILON Or Abs(pu2.Y - Fig(Sel(0)).U.Y) >= EPSILON Or Abs(pv2.X - Fig(Sel(0)).V.X) >= EPSILON Or Abs(pv2.Y - Fig(Sel(0)).V.Y) >= EPSILON Then
                            Fig(Sel(0)).O = po2 : Fig(Sel(0)).U = pu2 : Fig(Sel(0)).V = pv2
                            changed = True
                        End If
                    Else
                        pi = New PointF(selPointAreaO.X + pfi.X / zm, selPointAreaO.Y + pfi.Y / zm)
                        SetBound(pi)
                        If Abs(pi.X - selPointAreaO.X) >= EPSILON Or Abs(pi.Y - selPointAreaO.Y) >= EPSILON Then
                            Fig(Sel(0)).FuncCenter = pi : changed = True
                        End If
                    End If
            End Select
            ' A function graph rebuilds its line from the new geometry before the area is
            ' rechecked.
            If changed Then
                If Fig(Sel(0)).FKind = clsFigure.EFKIND.FFUNC Then SetFuncLine(Sel(0))
                Fig(Sel(0)).CheckFigArea() : SetDirty()
            End If
            DrawFig() : SetSelPoint()
        End If
    End Sub

    '----- パーツ -----
    Private Sub AddPar(ByVal si As Integer, ByVal pf As Integer)
        ' Appends a part record: pf figures starting at index si.
        ReDim Preserve Par(ParNum)
        Par(ParNum).SI = si : Par(ParNum).PFNum = pf : ParNum += 1
    End Sub
    ''' <summary>
    ''' Groups the selection into a new part. After SetOrder(True), the new part is assumed to be
    ''' the last SelNum figures.
    ''' </summary>
    Private Sub SetPar()
        Dim i As Integer, arr() As Integer, rst As Boolean
        ReDim arr(FigNum - 1) : rst = True
        SetOrder(True)
        For i = 0 To ParNum - 1
            ' arr maps a figure index to 1 plus the number of the part starting there, and 0 means
            ' no part starts there. When several parts share a start, the later one wins.
            arr(Par(i).SI) = i + 1
        Next
        For i = 0 To SelNum - 1
            If arr(Sel(i)) > 0 Then
                ' No part is added if any selected figure starts a part with at least SelNum
                ' members.
                If Par(arr(Sel(i)) - 1).PFNum >= SelNum Then rst = False
            End If
        Next
        If rst Then
            AddPar(FigNum - SelNum, SelNum)
        End If
        SetSelPoint() : DrawFig()
    End Sub
    ''' <summary>
    ''' Returns the largest part containing index, or -1 if there is none. On ties the earlier part
    ''' is kept. For example, with parts (2,3) and (0,6), index 3 returns 1.
    ''' </summary>
    Private Function CheckFigParts(ByVal index As Integer) As Integer
        Dim i As Integer, j As Integer = 0, rt As Integer = -1
        For i = 0 To ParNum - 1
            If index >= Par(i).SI And index < Par(i).SI + Par(i).PFNum Then
                If Par(i).PFNum > j Then j = Par(i).PFNum : rt = i
            End If
        Next
        CheckFigParts = rt
    End Function
    ''' <summary>
    ''' Returns the first part containing index that has exactly pf figures, or -1 if there is none.
    ''' </summary>
    Private Function CheckFigParts(ByVal index As Integer, ByVal pf As Integer) As Integer
        Dim i As Integer, rt As Integer = -1
        For i = 0 To ParNum - 1
            If index >= Par(i).SI And index < Par(i).SI + Par(i).PFNum And Par(i).PFNum = pf Then
                rt = i : Exit For
            End If
        Next
        CheckFigParts = rt
    End Function
End Class
