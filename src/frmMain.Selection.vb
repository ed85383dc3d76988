' Keeps the drawing form's selection state and the operations built on it. Sel holds indices into
' Fig with SelNum as its count, Par records groups as a start index SI plus a member count PFNum,
' and lblPlace holds the small vertex handle labels counted by lblPlaceNum. Each array is rebuilt
' whenever its count changes, so the routines rely on the count rather than the array length.
' Selecting a figure that belongs to a group pulls in the whole group and moves the clicked figure
' to Sel(0), which SetSelPoint then uses for its handles. Copy and paste store the selected
' figures and their groups as one delimited text string on the clipboard.
Option Strict On
Option Explicit On

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '色定数

    '定数

    'コントロール上でのマウス位置

    'コントロール上で移動開始した位置

    '画面上にマウスポインタがあるかどうか

    'データ配列全体

    '線分（データではない）配列全体

    '選択されている図形のインデックス配列

    '選択されている頂点

    '自動保存フラグ

#Region "Form Designer Variables"

#End Region

#Region "All Figures"

    '指定された作図の登録を削除する
    Private Sub RemovePar(ByVal index As Integer)
        ' Removes Par(index) by copying every other entry into a new array one shorter, so entries
        ' after index shift down by one. index must lie in 0 to ParNum - 1, and removing the last
        ' remaining entry sets Par to Nothing.
        Dim p As Integer
        Dim tPar() As TImport
        If ParNum = 1 Then
            Par = Nothing
            ParNum = 0
        Else
            ParNum = ParNum - 1
            ReDim tPar(ParNum - 1)
            For p = 0 To ParNum - 1
                If p < index Then
                    tPar(p) = Par(p)
                Else
                    tPar(p) = Par(p + 1)
                End If
            Next p
            Par = tPar
        End If
    End Sub

    '作図をグループ解除する
    Private Sub ReleasePar()
        Dim p As Integer
        ' selFlag marks each selected figure index, so the group scan below can test membership by
        ' figure index without searching Sel.
        Dim selFlag(FigNum - 1) As Boolean
        Dim releaseFlag() As Boolean
        Dim parStart() As Integer
        ReDim parStart(FigNum - 1)
        ReDim releaseFlag(ParNum - 1)
        For p = 0 To SelNum - 1
            selFlag(Sel(p)) = True
        Next p
        For p = 0 To ParNum - 1
            If parStart(Par(p).SI) > 0 Then
                ' When several groups start at the same figure, the one with the larger PFNum is
                ' kept. parStart holds a Par index plus 1, with 0 meaning no group starts there.
                If Par(p).PFNum > Par(parStart(Par(p).SI) - 1).PFNum Then parStart(Par(p).SI) = p + 1 '先頭の作図を保持する
            Else
                parStart(Par(p).SI) = p + 1
            End If
        Next p
        ' Walks figures in index order. A selected figure where a group starts marks that group
        ' for release, then p jumps past the group's other members. Example: Par(0) with SI 2 and
        ' PFNum 3 and Sel {2,3,4}: at p 2 the group is marked, p becomes 4 and Next moves to 5, so
        ' figures 3 and 4 are not examined. Only groups whose first figure is selected are
        ' released.
        For p = 0 To FigNum - 1
            If selFlag(p) = True Then
                If parStart(p) > 0 Then
                    releaseFlag(parStart(p) - 1) = True
                    p += Par(parStart(p) - 1).PFNum - 1
                End If
            End If
        Next p
        ' Removal runs from the highest index down because RemovePar shifts later entries down.
        ' Going upward would leave the remaining flags pointing at the wrong groups.
        For p = ParNum - 1 To 0 Step -1
            If releaseFlag(p) = True Then RemovePar(p)
        Next p

        DrawFig()
    End Sub

#End Region

#Region "Selection Function"

    '指定された番号の作図を選択する
    Private Sub AddSel(ByVal num As Integer)
        Dim i As Integer
        Dim fp As Integer
        Dim np As Integer

        '重複をチェック
        For i = 0 To SelNum - 1
            ' If num is already in Sel the call returns at once, leaving the selection order as it
            ' was.
            If Sel(i) = num Then Exit Sub
        Next i

        '所属する作図があったら追加
        fp = CheckFigParts(num)
        ' CheckFigParts gives a Par index here, used below as Par(fp). Any negative value takes
        ' the single-figure branch.
        If fp >= 0 Then
            '作図の選択
            '配列の再作成
            np = SelNum + Par(fp).PFNum
            ' All PFNum members of the group are appended after the existing entries, in figure
            ' order.
            ReDim Preserve Sel(np - 1)
            For i = 0 To Par(fp).PFNum - 1
                Sel(SelNum + i) = Par(fp).SI + i
            Next i
            ' SelNum must be updated first because the swap after this line counts back from the
            ' new end to find num and move it to Sel(0). Example: SelNum 2, SI 4, PFNum 3, num 5
            ' gives Sel [a,b,4,5,6]. 5 - (4 + 3 - 5) = 3 is where 5 sits, and swapping with 0
            ' yields [5,b,4,a,6].
            SelNum = np

            '選択状態の変換
            ExchangeSel(SelNum - (Par(fp).SI + Par(fp).PFNum - num))
        Else
            '単一の図形の選択
            '配列の再作成
            SelNum += 1
            ReDim Preserve Sel(SelNum - 1)

            '追加した図形を最後に移動
            Sel(SelNum - 1) = num
            ' Swapping the new entry with Sel(0) makes num the first selected figure, the one
            ' SetSelPoint draws handles for. The former first entry moves to the end.
            ExchangeSel(SelNum - 1)
        End If

        'メニューを有効化
        SetSelEnabled(True)
    End Sub

    '全ての図形を選択する
    Private Sub AddSel()
        ' Replaces the selection with every figure index from 0 to FigNum - 1 in order. With no
        ' figures Sel stays Nothing, SelNum is 0 and the menus are left as they were.
        Sel = Nothing
        SelNum = FigNum
        If SelNum > 0 Then
            ReDim Sel(SelNum - 1)
            For i As Integer = 0 To SelNum - 1
                Sel(i) = i
            Next
            SetSelEnabled(True)
        End If
    End Sub

    '図形の選択状態を交換する
    Private Sub ExchangeSel(ByVal s1 As Integer, Optional ByVal s2 As Integer = 0)
        ' Swaps two Sel entries. When s2 is omitted, the entry at s1 trades places with Sel(0),
        ' which is how AddSel puts the newest pick first.
        Dim i As Integer
        i = Sel(s1)
        Sel(s1) = Sel(s2)
        Sel(s2) = i
    End Sub

    '指定された座標位置にある図形のインデックスを取得する
    Private Function GetSelFig(ByVal x_pic As Integer, ByVal y_pic As Integer, ByVal mode As Boolean, ByRef zm As Single, ByRef ofs As Point) As Integer
        ' grd collects, in ascending index order, every normal-layer figure whose rectangle and
        ' region both contain the point. t is its count.
        Dim grd(-1) As Integer
        ' Without mode the result is the highest-index hit, or -1 when nothing is hit.
        Dim takeplace As Integer = -1
        Dim t As Integer
        Dim i As Integer
        Dim isSel() As Boolean

        If FigNum > 0 Then
            For i = 0 To FigNum - 1
                If Fig(i).Layer = LAYERNORMAL Then
                    ' The rectangle test comes first, so InFigRegion only runs for figures whose
                    ' rectangle contains the point.
                    If Fig(i).InFigRectangle(x_pic, y_pic, zm, ofs) = True Then
                        If Fig(i).InFigRegion(x_pic, y_pic, zm, ofs) Then
                            takeplace = i
                            ReDim Preserve grd(t)
                            grd(t) = i
                            t += 1
                        End If
                    End If
                End If
            Next i
            ' With mode set, the result is the hit just before the first already selected hit.
            ' Example: hits 2, 5 and 7 with 5 selected return 2. With 2 selected the loop stops at
            ' once and 7 is kept, and with none selected 7 is kept as well.
            If mode Then
                ReDim isSel(FigNum - 1)
                For i = 0 To SelNum - 1
                    isSel(Sel(i)) = True
                Next i
                For i = 0 To t - 1
                    If isSel(grd(i)) = True Then
                        GoTo Last
                    End If
                    takeplace = grd(i)
                Next i
            End If
Last:
        End If

        Return takeplace
    End Function

    '選択された図形の頂点位置に矩形を作成する
    Private Sub SetSelPoint()
        Dim i As Integer
        Dim j As Integer
        Dim Cnt As Integer
        Dim ff As clsFigure
        Dim kind As clsFigure.EFKIND

        ' Existing handles are removed first, so every early exit below leaves no handles on
        ' screen.
        DeleteLabelPlace()

        '何も選択されていなかった場合は中止
        If SelNum = 0 Then Exit Sub

        '最初に選択された図形のデータ
        ff = Fig(Sel(0))
        ' Handles are built only for Sel(0), the figure AddSel last moved to the front.
        With ff
            kind = .FKind
            ' A figure with Unlocked set always passes. Otherwise an FFUNC figure needs both
            ' CheckFigParts results to agree, and any other kind must not belong to a group.
            If kind = clsFigure.EFKIND.FFUNC Then
                '連続曲線図形であり、全体が選択されていなければ中止
                If CheckFigParts(Sel(0)) <> CheckFigParts(Sel(0), .PNum) And Not .Unlocked Then
                    Exit Sub
                End If
            Else
                '連続曲線図形ではなく、かつ、作図の一部が選択されているものであれば中止
                If CheckFigParts(Sel(0)) >= 0 And Not .Unlocked Then
                    Exit Sub
                End If
            End If

            '頂点数
            Select Case .FKind
                Case clsFigure.EFKIND.FLINE
                    Cnt = .PNum
                Case clsFigure.EFKIND.FWORD
                    Cnt = LBLNUMW
                Case clsFigure.EFKIND.FFUNC
                    Cnt = LBLNUMF
                Case Else
                    Cnt = LBLNUMA
            End Select
        End With

        ' Cnt is one per point for line figures and the fixed LBLNUMW, LBLNUMF or LBLNUMA for
        ' other kinds. A count of zero, such as a line with PNum 0, leaves no handles.
        If Cnt > 0 Then
            'LabelPlace配列を確保して、Labelを配置
            For i = 0 To Cnt - 1
                ' Each call appends one label, so after the loop lblPlace(0) to lblPlace(Cnt - 1)
                ' exist, matching the indices used below.
                AddLabelPlace()
            Next i

            '選択された頂点を初期化
            InitSelPoint()

            '位置をセット
            SetSelPointLocation(ff)
            'カーソルをセット
            SetSelPointCursor(ff)

            '選択されているか判断し、色を変更
            '選択されていない各頂点に対して
            For i = 0 To Cnt - 1
                '選択されている頂点に対して
                For j = 0 To selPointNum - 1
                    ' Handle i gets the selected color when it appears anywhere in selPoint. It
                    ' gets the unselected color when the inner loop reaches its last entry without
                    ' a match. With selPointNum 0 the inner loop never runs and the color is left
                    ' unchanged.
                    If i = selPoint(j) Then
                        lblPlace(i).BackColor = ColorTranslator.FromWin32(SELECTED_COLOR_P)
                        Exit For
                    Else
                        '選択対象のどの頂点でもない時
                        If j = selPointNum - 1 Then
                            lblPlace(i).BackColor = ColorTranslator.FromWin32(NOT_SELECTED_COLOR_P)
                        End If
                    End If
                Next
                ' BringToFront places the handle above the other controls in pnlMain, so it is
                ' drawn on top and can take the mouse events wired in AddLabelPlace.
                lblPlace(i).Visible = True
                lblPlace(i).BringToFront()
            Next i
        End If

    End Sub

    'メニューの使用可/不可を変更する
    Private Sub SetSelEnabled(ByVal mode As Boolean)
        ' Toggles every selection-dependent menu item and toolbar button together. AddSel calls it
        ' with True and RemoveSel() calls it with False.
        mnuFig.Enabled = mode
        mnuCut.Enabled = mode
        mnuCopy.Enabled = mode
        mnuDelete.Enabled = mode
        mnuAllPnt.Enabled = mode
        mnuExtFig.Enabled = mode
        mnuOrder.Enabled = mode
        mnuGroup.Enabled = mode
        mnuStaticN.Enabled = mode
        mnuToLine.Enabled = mode
        btnCut.Enabled = mode
        btnCopy.Enabled = mode
    End Sub

#End Region

#Region "Label Positions"

    '表示された転点を表す label を追加する
    Private Sub AddLabelPlace()
        '配列を拡張
        ReDim Preserve lblPlace(lblPlaceNum)
        'ラベルの初期化
        lblPlace(lblPlaceNum) = New Label
        ' Each handle starts as a 5 by 5 pixel dark blue label, and SetSelPoint recolors it
        ' afterwards.
        lblPlace(lblPlaceNum).BackColor = Color.FromArgb(0, 0, 128)
        lblPlace(lblPlaceNum).Width = 5
        lblPlace(lblPlaceNum).Height = 5
        '追加
        pnlMain.SuspendLayout()
        ' Layout is suspended while the control is added and its handlers wired. The count is
        ' raised only at the end, so lblPlaceNum always equals the number of labels created.
        lblPlace(lblPlaceNum).SuspendLayout()
        pnlMain.Controls.Add(lblPlace(lblPlaceNum))
        ' DeleteLabelPlace detaches these same five handlers before disposal, so any handler added
        ' here needs a matching RemoveHandler there.
        AddHandler lblPlace(lblPlaceNum).MouseDown, AddressOf lblPlace_MouseDown
        AddHandler lblPlace(lblPlaceNum).MouseMove, AddressOf lblPlace_MouseMove
        AddHandler lblPlace(lblPlaceNum).MouseLeave, AddressOf lblPlace_MouseLeave
        AddHandler lblPlace(lblPlaceNum).MouseUp, AddressOf lblPlace_MouseUp
        AddHandler lblPlace(lblPlaceNum).DoubleClick, AddressOf lblPlace_DoubleClick
        lblPlace(lblPlaceNum).ResumeLayout()
        pnlMain.ResumeLayout()
        lblPlaceNum += 1
    End Sub

    '範囲選択された範囲
    '座標はピクセルサイズで，s は左上，e は右下をとる 
    Private Sub CheckContain(ByRef s As PointF, ByRef e As PointF)
        ' For figures other than open polylines, the test treats S as the low corner and E as the
        ' high corner with strict inequalities, so a box that only touches an edge selects
        ' nothing. Example: with box s (10,10) and e (50,50), and a figure with S (40,5) and E
        ' (80,20), the checks are 40 < 50, 80 > 10, 5 < 50 and 20 > 10, so the figure is selected.
        Dim te As Point
        Dim ts As Point
        Dim i As Integer
        ' Only normal-layer figures are considered. Each match goes through AddSel, so a hit on a
        ' group member selects the whole group, and a figure already selected is not added again.
        For i = 0 To FigNum - 1
            'レイヤーをチェック
            If Fig(i).Layer = LAYERNORMAL Then
                '図形の種類で処理を切り分け
                Select Case Fig(i).FKind
                    Case clsFigure.EFKIND.FLINE
                        If Fig(i).Closed Then '多角形
                            If Fig(i).S.X < e.X And Fig(i).E.X > s.X And (Fig(i).S.Y < e.Y And Fig(i).E.Y > s.Y) Then
                                AddSel(i)
                            End If
                        Else '線分
                            Dim j As Integer
                            For j = 0 To Fig(i).PNum - 2
                                '2点間の最小・最大を判定
                                If (Fig(i).P(j).X < Fig(i).P(j + 1).X) Then
                                    ts.X = CType(Fig(i).P(j).X, Integer)
                                    te.X = CType(Fig(i).P(j + 1).X, Integer)
                                Else '大小関係が逆より
                                    ts.X = CType(Fig(i).P(j + 1).X, Integer)
                                    te.X = CType(Fig(i).P(j).X, Integer)
                                End If
                                If (Fig(i).P(j).Y < Fig(i).P(j + 1).Y) Then
                                    ts.Y = CType(Fig(i).P(j).Y, Integer)
                                    te.Y = CType(Fig(i).P(j + 1).Y, Integer)
                                Else '大小関係が逆より
                                    ts.Y = CType(Fig(i).P(j + 1).Y, Integer)
                                    te.Y = CType(Fig(i).P(j).Y, Integer)
                                End If
                                ' Tests overlap, not containment. ts holds the smaller and te the
                                ' larger end of each segment, rounded to whole pixels. One
                                ' overlapping segment selects the whole polyline.
                                If (ts.X < e.X And te.X > s.X And (ts.Y < e.Y And te.Y > s.Y)) Then
                                    AddSel(i)
                                    Exit For
                                End If
                            Next
                        End If
                    Case Else
                        If Fig(i).S.X < e.X And Fig(i).E.X > s.X And (Fig(i).S.Y < e.Y And Fig(i).E.Y > s.Y) Then
                            AddSel(i)
                        End If
                End Select
            End If
        Next
    End Sub

    '指定された図形を選択状態から削除する
    Private Sub RemoveSelPrimary(ByVal index As Integer)
        ' Drops Sel(index) alone and shifts later entries down. Unlike RemoveSel(index), it
        ' ignores groups. index must be within 0 to SelNum - 1.
        Dim i As Integer
        Dim tSel() As Integer
        If SelNum = 1 Then
            Sel = Nothing
            SelNum = 0
        Else
            SelNum -= 1
            ReDim tSel(SelNum - 1)
            For i = 0 To SelNum - 1
                If i < index Then
                    tSel(i) = Sel(i)
                Else
                    tSel(i) = Sel(i + 1)
                End If
            Next i
            Sel = tSel
        End If
    End Sub

    '指定された位置のセル図形を選択状態から削除する
    Private Sub RemoveSel(ByVal index As Integer)
        Dim m As Integer
        Dim p As Integer
        ' j is the group of the figure at Sel(index). When j is non-negative, every selected
        ' member of that group is dropped, not just the one entry.
        Dim j As Integer = CheckFigParts(Sel(index)) '所属する作図のインデックス
        Dim tSel() As Integer

        If j >= 0 Then
            '対象が作図の場合
            m = SelNum
            ' m starts at SelNum and loses one for each entry in SI to SI + PFNum - 1. Example:
            ' Sel [1,4,5,9] with SI 4 and PFNum 2 leaves m 2 and Sel [1,9], with order kept.
            For i As Integer = 0 To SelNum - 1
                If Sel(i) >= Par(j).SI And Sel(i) < Par(j).SI + Par(j).PFNum Then
                    m -= 1
                End If
            Next
            If m = 0 Then
                Sel = Nothing
                SelNum = 0
            Else
                ReDim tSel(m - 1)
                For i As Integer = 0 To SelNum - 1
                    If Not (Sel(i) >= Par(j).SI And Sel(i) < Par(j).SI + Par(j).PFNum) Then
                        tSel(p) = Sel(i)
                        p += 1
                    End If
                Next
                Sel = tSel
                SelNum = m
            End If
        Else
            '対象が単一図形の場合
            RemoveSelPrimary(index)
        End If
    End Sub

    '選択を解除する
    Private Sub RemoveSel()
        ' Clears the whole selection: Sel becomes an empty array, vertex selection and handles are
        ' removed, and the selection menus are disabled.
        ReDim Sel(-1)
        SelNum = 0
        RemoveSelPoint()
        SetSelEnabled(False)
        DeleteLabelPlace()
    End Sub

    '表示された転点を表すlabelを削除する
    Private Sub DeleteLabelPlace()
        ' Each label has its handlers detached, is removed from pnlMain and is disposed. The array
        ' is then dropped, so the next AddLabelPlace starts again from index 0.
        Dim i As Integer
        pnlMain.SuspendLayout()
        For i = 0 To lblPlaceNum - 1
            If Not lblPlace(i) Is Nothing Then
                RemoveHandler lblPlace(i).MouseDown, AddressOf lblPlace_MouseDown
                RemoveHandler lblPlace(i).MouseMove, AddressOf lblPlace_MouseMove
                RemoveHandler lblPlace(i).MouseLeave, AddressOf lblPlace_MouseLeave
                RemoveHandler lblPlace(i).MouseUp, AddressOf lblPlace_MouseUp
                RemoveHandler lblPlace(i).DoubleClick, AddressOf lblPlace_DoubleClick
                pnlMain.Controls.Remove(lblPlace(i))
                lblPlace(i).Dispose()
            End If
        Next i
        lblPlace = Nothing
        lblPlaceNum = 0
        pnlMain.ResumeLayout()
    End Sub

#End Region

#Region "Layers"

    '選択されたすべての図形をレイヤーに移動
    Private Sub SetLayer(ByVal lnum As Integer)
        ' Moves each selected figure to layer lnum. A value outside 0 to 255 makes CType throw
        ' OverflowException at the first figure, before any figure changes.
        Dim i As Integer
        For i = 0 To SelNum - 1
            Fig(Sel(i)).Layer = CType(lnum, Byte)
        Next i
    End Sub

    '全ての図形をレイヤーに移動
    Private Sub SetLayerAll(ByVal lnum As Integer)
        Dim i As Integer
        For i = 0 To FigNum - 1
            Fig(i).Layer = CType(lnum, Byte)
        Next i
    End Sub

    '全ての図形の表示を反転
    Private Sub ReverseLayerAll()
        ' Figures on LAYERSTATIC go to LAYERNORMAL, and every other figure, whatever its layer,
        ' goes to LAYERSTATIC.
        Dim i As Integer
        For i = 0 To FigNum - 1
            If Fig(i).Layer = LAYERSTATIC Then
                Fig(i).Layer = LAYERNORMAL
            Else
                Fig(i).Layer = LAYERSTATIC
            End If
        Next i
    End Sub

#End Region

    '作図を文字列に変換する
    Private Function FigToString(ByRef f As clsFigure) As String
        ' Writes fields in a fixed order, each followed by COPYSPLCHAR, and StringToFig reads them
        ' back in the same order, so both must change together. PNum and the length of P are
        ' stored separately, and a missing P is written as a count of 0.
        Dim i As Integer
        Dim dstr As String
        dstr = ""
        dstr &= CType(f.FKind, Integer).ToString & COPYSPLCHAR
        dstr &= f.O.X.ToString & COPYSPLCHAR
        dstr &= f.O.Y.ToString & COPYSPLCHAR
        dstr &= f.U.X.ToString & COPYSPLCHAR
        dstr &= f.U.Y.ToString & COPYSPLCHAR
        dstr &= f.V.X.ToString & COPYSPLCHAR
        dstr &= f.V.Y.ToString & COPYSPLCHAR
        dstr &= f.PNum.ToString & COPYSPLCHAR
        If f.P Is Nothing Then
            dstr &= "0" & COPYSPLCHAR
        Else
            dstr &= f.P.Length.ToString & COPYSPLCHAR
            For i = 0 To f.P.Length - 1
                dstr &= f.P(i).X.ToString & COPYSPLCHAR
                dstr &= f.P(i).Y.ToString & COPYSPLCHAR
            Next i
        End If
        dstr &= f.TStr & COPYSPLCHAR
        dstr &= f.FStyle.ToString & COPYSPLCHAR
        dstr &= f.FStyleL.ToString & COPYSPLCHAR
        dstr &= f.FStyleW.ToString & COPYSPLCHAR
        dstr &= f.LWidth.ToString & COPYSPLCHAR
        dstr &= f.SColor.ToString & COPYSPLCHAR
        dstr &= f.FColor.ToString & COPYSPLCHAR
        Return dstr
    End Function

    '文字列を作図に変換する
    Private Function StringToFig(ByRef dstrs() As String, ByRef dc As Integer) As clsFigure
        ' dc is a shared cursor into dstrs: each GetData call reads one field and advances it, so
        ' on return dc points at the next record. AllocNewFigure picks the figure from the stored
        ' kind. A point count of 0 leaves P as AllocNewFigure created it.
        Dim f As clsFigure
        Dim i As Integer
        Dim cou As Integer
        f = clsFigure.AllocNewFigure(CType(GetDataInt(dstrs, dc), clsFigure.EFKIND))
        f.O.X = GetDataSng(dstrs, dc)
        f.O.Y = GetDataSng(dstrs, dc)
        f.U.X = GetDataSng(dstrs, dc)
        f.U.Y = GetDataSng(dstrs, dc)
        f.V.X = GetDataSng(dstrs, dc)
        f.V.Y = GetDataSng(dstrs, dc)
        f.PNum = GetDataInt(dstrs, dc)
        cou = GetDataInt(dstrs, dc)
        If cou > 0 Then
            ReDim f.P(cou - 1)
            For i = 0 To cou - 1
                f.P(i).X = GetDataSng(dstrs, dc)
                f.P(i).Y = GetDataSng(dstrs, dc)
            Next i
        End If
        f.TStr = GetDataStr(dstrs, dc)
        f.FStyle = CType(GetDataInt(dstrs, dc), Byte)
        f.FStyleL = CType(GetDataInt(dstrs, dc), Byte)
        f.FStyleW = CType(GetDataInt(dstrs, dc), Byte)
        f.LWidth = GetDataSng(dstrs, dc)
        f.SColor = GetDataInt(dstrs, dc)
        f.FColor = GetDataInt(dstrs, dc)
        Return f
    End Function

#Region "Clipboard"

    '選択された図形をクリップボードにコピーする
    Private Sub CopyFig()
        Dim dstr As String
        Dim margin_pic As Point
        Dim zm As Single
        Dim i As Integer
        Dim cc As Integer
        Dim ncc As Integer
        Dim tpd() As String
        Dim f() As Boolean
        zm = zmpower
        ' margin_pic is picOffset minus pctMain's position, and PasteFig builds the same value.
        ' Together with zm it converts between pixel positions and the figure units stored on the
        ' clipboard.
        margin_pic = New Point(picOffset.X - pctMain.Left, picOffset.Y - pctMain.Top)
        ReDim f(FigNum - 1)
        ReDim tpd(-1)

        '予給作業
        '移動・複写の開始位置を設定
        SetSelMove(False, zm, margin_pic)
        '選択されている図形のフラグを立てる
        For i = 0 To SelNum - 1
            f(Sel(i)) = True
        Next i

        '文字列に変換して配列に追加
        dstr = COPYHEADER & COPYSPLCHAR '先頭に識別名を書き込む
        ' The origin is stored in figure units. With moveStart_pic.X 300, margin_pic.X 100 and zm 2
        ' this writes 100, and PasteFig reverses it as value * zm + margin_pic. SetSelMove runs first,
        ' before moveStart_pic is read here.
        dstr &= ((moveStart_pic.X - margin_pic.X) / zm).ToString & COPYSPLCHAR
        dstr &= ((moveStart_pic.Y - margin_pic.Y) / zm).ToString & COPYSPLCHAR
        ' The count written is SelNum, while the loop below writes one record per flagged figure.
        ' The two match when Sel holds no repeated index.
        dstr &= SelNum.ToString & COPYSPLCHAR
        ' Flags are indexed by figure, so records are written in ascending figure order, not in
        ' Sel order.
        For i = 0 To FigNum - 1
            If f(i) Then
                dstr &= FigToString(Fig(i))
                '作図に含まれているならば
                ' One record for every group starting here: nested groups and a function's own
                ' part often start at the same figure.
                For j As Integer = 0 To ParNum - 1
                    If Par(j).SI <> i Then Continue For
                    ncc += 1
                    ReDim Preserve tpd(ncc - 1)
                    ' cc is the figure's position among the copied records, not its index in Fig,
                    ' so PasteFig can add its own base index. Example: copying figures 3 and 7
                    ' with a group starting at 7 writes cc 1.
                    tpd(ncc - 1) = cc.ToString & COPYSPLCHAR & Par(j).PFNum.ToString
                Next j
                cc += 1
            End If
        Next
        ' The full layout is: header, origin X and Y, figure count, figure records, group count,
        ' then SI and PFNum pairs.
        dstr &= ncc.ToString & COPYSPLCHAR
        For i = 0 To ncc - 1
            dstr &= tpd(i) & COPYSPLCHAR
        Next i
        ' Passing True keeps the text on the clipboard after the application exits.
        Clipboard.SetDataObject(dstr, True)
    End Sub

    'クリップボードから図形を貼り付ける
    Private Sub PasteFig()
        Dim dObj As DataObject
        Dim dstr As String
        Dim dstrs() As String
        Dim ss, ts As PointF
        Dim zs As PointF
        Dim zm As Single
        Dim dc As Integer
        Dim ncc As Integer
        Dim i As Integer
        Dim j As Integer
        Dim ccc As Integer
        Dim margin_pic As Point
        zm = zmpower
        margin_pic = New Point(picOffset.X - pctMain.Left, picOffset.Y - pctMain.Top)

        '既存の選択を解除
        RemoveSel()

        'クリップボードに図形が存在すれば貼り付け
        dObj = CType(Clipboard.GetDataObject(), DataObject)
        ' Any clipboard text passes this check. Only the COPYHEADER test below decides whether it
        ' is parsed, and other text changes nothing beyond the selection already cleared.
        If dObj.GetDataPresent(DataFormats.Text) Then
            dstr = CType(dObj.GetData(DataFormats.Text), String)
            dstrs = Split(dstr, COPYSPLCHAR)
            dc = 0
            '正しい種類のデータならば
            If GetDataStr(dstrs, dc) = COPYHEADER Then
                ' The stored origin is turned back into pixels, the reverse of the conversion in
                ' CopyFig.
                ss.X = GetDataSng(dstrs, dc) * zm + margin_pic.X
                ss.Y = GetDataSng(dstrs, dc) * zm + margin_pic.Y
                '追加
                ncc = GetDataInt(dstrs, dc)
                ' Pasted figures are appended after the existing ones starting at index i, and
                ' they become the new selection in the order read.
                i = FigNum
                FigNum += ncc
                ReDim Preserve Fig(FigNum - 1)
                '選択状態を設定
                SelNum = ncc
                ReDim Sel(SelNum - 1)
                For j = i To FigNum - 1
                    Fig(j) = StringToFig(dstrs, dc)
                    Sel(j - i) = j
                Next j
                '作図を設定
                ncc = GetDataInt(dstrs, dc)
                ccc = ParNum
                ParNum += ncc
                ReDim Preserve Par(ParNum - 1)
                For j = ccc To ParNum - 1
                    ' Group starts are shifted by i so they point at the pasted copies rather than
                    ' the originals.
                    Par(j).SI = GetDataInt(dstrs, dc) + i
                    Par(j).PFNum = GetDataInt(dstrs, dc)
                Next j
                'マウスポインタとグリッドのオフセット
                ts = SnapToGridP(ss, KEYSHIFT, True, zm, margin_pic)
                ' The shift goes from the snapped origin to the mouse position when the pointer is
                ' over the picture, otherwise to the snapped picture origin. Dividing by zm turns
                ' it into figure units. Example: mouse X 250, snapped origin X 100 and zm 2 move
                ' the figures 75 units right.
                If onPic Then
                    ts = New PointF(mousePoint_pic.X - ts.X, mousePoint_pic.Y - ts.Y)
                Else
                    '図形が画面上でない場合は絶対位置を使用
                    zs = SnapToGridP(New PointF(0, 0), KEYSHIFT, True, zm, margin_pic)
                    ts = New PointF(zs.X - ts.X, zs.Y - ts.Y)
                End If
                '全体を移動
                MoveSelFig(ts.X / zm, ts.Y / zm, True)
                '選択
                SetSelEnabled(True)
                '再描画
                DrawFig()
            End If
        End If
    End Sub

    '文字列から先頭の数を取得する
    Private Function GetDataInt(ByRef dstrs() As String, ByRef dc As Integer) As Integer
        ' Each reader takes dstrs(dc) and leaves dc at the next field. Text that does not convert
        ' throws InvalidCastException, and reading past the end throws IndexOutOfRangeException.
        dc += 1
        Return CType(dstrs(dc - 1), Integer)
    End Function

    '文字列から先頭の数を取得する
    Private Function GetDataSng(ByRef dstrs() As String, ByRef dc As Integer) As Single
        dc += 1
        Return CType(dstrs(dc - 1), Single)
    End Function

    '文字列から先頭の文字列を取得する
    Private Function GetDataStr(ByRef dstrs() As String, ByRef dc As Integer) As String
        dc += 1
        Return dstrs(dc - 1)
    End Function

#End Region

    ''' <summary>
    ''' When the timer raises this handler, sstr keeps its default, so SaveFig receives an empty
    ''' string. Saving happens only while autosavebool is set.
    ''' </summary>
    Private Sub fileinf_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs, Optional ByRef sstr As String = "") Handles fileinf.Tick
        If autosavebool Then SaveFig(sstr)
    End Sub

End Class
