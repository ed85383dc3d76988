' Keeps the figure array Fig (FigNum entries), the part table Par (each part a run of PFNum
' figures from index SI) and the selection list Sel (SelNum entries) in step while figures are
' inserted, removed, reordered or moved. Any routine that shifts figure positions also rewrites
' Par and Sel, so their indices must be valid on entry. Helpers clamp drags to the canvas size
' Siz, build arrowhead and baseline geometry, sample a function graph into line figures grouped
' with it as one part, and join two line figures that share an end point.
Option Strict On

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
	'移動境界値取得
	Private Sub SetBound(ByRef s As Single, ByVal o As PointF, ByVal uv As PointF)
		' Clamps the distance s along uv so that o + uv*s/|uv| stays within 0..Siz.Width and
		' 0..Siz.Height; an axis whose component is below EPSILON sets no limit, and holding Shift
		' skips clamping.
		Dim b As Single, f() As Single
		
		If (shift And KEYSHIFT) = 0 Then
			'拡大率が中心より大きくなる場合
			b = AbsVector(uv)
			ReDim f(1)
			If Math.Abs(uv.X) >= EPSILON Then
				' Example: o.X = 10, Siz.Width = 100, uv = (2, 0) gives b = 2, f = (90, -10), so s
				' is held to -10..90; a negative uv.X swaps the bounds, hence the Min/Max
				' ordering.
				f(0) = (Siz.Width - o.X) * b / uv.X
				f(1) = -o.X * b / uv.X
				s = Math.Min(Math.Max(s, Math.Min(f(0), f(1))), Math.Max(f(0), f(1)))
			End If
			If Math.Abs(uv.Y) >= EPSILON Then
				f(0) = (Siz.Height - o.Y) * b / uv.Y
				f(1) = -o.Y * b / uv.Y
				s = Math.Min(Math.Max(s, Math.Min(f(0), f(1))), Math.Max(f(0), f(1)))
			End If
		End If
	End Sub
	
	'移動境界値取得
	Private Sub SetBound(ByRef s As PointF, ByVal o As PointF, ByVal u As PointF, ByVal v As PointF)
		' s is passed through MultiplyVector with u and v, the result is clamped so that o plus it
		' lies within Siz, and MultiplyInverseVector converts it back; holding Shift skips this.
		Dim b As PointF
		
		If (shift And KEYSHIFT) = 0 Then
			'拡大率が中心より大きくなる場合
			b = mdlMain.MultiplyVector(u, v, s)
			b.X = Math.Min(Math.Max(b.X, -o.X), Siz.Width - o.X)
			b.Y = Math.Min(Math.Max(b.Y, -o.Y), Siz.Height - o.Y)
			s = mdlMain.MultiplyInverseVector(u, v, b)
		End If
	End Sub
	
	'範囲選択キャンセル
	Private Sub CancelArea()
		If AreaBool Then
			SetFigMsg()
			AreaBool = False
			LinkBool = False
			shp.Visible = False
		End If
	End Sub
	
	'図形追加
	Private Sub AddFig(ByVal knum As clsFigure.EFKIND, ByVal ox As Single, ByVal oy As Single, ByVal ux As Single, ByVal vy As Single)
		' FigNum is the count, so the new upper bound FigNum adds one slot at the end; U is
		' horizontal and V vertical.
		ReDim Preserve Fig(FigNum)
		Fig(FigNum) = clsFigure.AllocNewFigure(knum)
		Fig(FigNum).O.X = ox
		Fig(FigNum).O.Y = oy
		Fig(FigNum).U.X = ux
		Fig(FigNum).U.Y = 0
		Fig(FigNum).V.X = 0
		Fig(FigNum).V.Y = vy
		Fig(FigNum).LWidth = 1
		FigNum = FigNum + 1
	End Sub
	
	'図形挿入
	Private Sub AddFig(ByVal knum As clsFigure.EFKIND, ByVal ox As Single, ByVal oy As Single, ByVal ux As Single, ByVal vy As Single, ByVal insnum As Integer)
		' After the slot is opened, Fig(insnum) and Fig(insnum + 1) refer to the same figure, so
		' the slot must get a new object before its fields are set.
		AddFig(insnum)
		Fig(insnum) = clsFigure.AllocNewFigure(knum)
		Fig(insnum).O.X = ox
		Fig(insnum).O.Y = oy
		Fig(insnum).U.X = ux
		Fig(insnum).U.Y = 0
		Fig(insnum).V.X = 0
		Fig(insnum).V.Y = vy
		Fig(insnum).LWidth = 1
	End Sub
	
	'図形挿入要素追加
	Private Sub AddFig(ByVal insnum As Integer)
		Dim i As Integer
		
		FigNum = FigNum + 1
		ReDim Preserve Fig(FigNum - 1)
		' Copies run downward so that no figure is overwritten before it is moved up.
		For i = FigNum - 2 To insnum Step -1
			Fig(i + 1) = Fig(i)
		Next 
		For i = 0 To ParNum - 1
			' Parts starting at or after insnum move up; a part starting earlier grows when insnum
			' is inside its run or just past it, e.g. SI = 2, PFNum = 3, insnum = 5 gives PFNum =
			' 4.
			If Par(i).SI >= insnum Then
				Par(i).SI = Par(i).SI + 1
			ElseIf Par(i).SI < insnum And Par(i).SI + Par(i).PFNum >= insnum Then
				Par(i).PFNum = Par(i).PFNum + 1
			End If
		Next 
		For i = 0 To SelNum - 1
			If Sel(i) >= insnum Then
				Sel(i) = Sel(i) + 1
			End If
		Next 
	End Sub
	
	'図形入れ替え
	Private Sub ExchangeFig(ByVal f1 As Integer, ByVal f2 As Integer)
		Dim tf As clsFigure
		
		tf = Fig(f1)
		Fig(f1) = Fig(f2)
		Fig(f2) = tf
	End Sub
	
	'図形移動
	Private Sub MoveFig(ByVal x As Single, ByVal y As Single, ByVal index As Integer)
		Dim i As Integer
		
		' Line vertices and FuncCenter are absolute coordinates, so they move with the origin
		' before CheckFigArea runs; other kinds move only O.
		Fig(index).O.X = Fig(index).O.X + x
		Fig(index).O.Y = Fig(index).O.Y + y
		Select Case Fig(index).FKind
			Case clsFigure.EFKIND.FLINE
				For i = 0 To Fig(index).PNum - 1
					Fig(index).P(i).X = Fig(index).P(i).X + x
					Fig(index).P(i).Y = Fig(index).P(i).Y + y
				Next 
			Case clsFigure.EFKIND.FFUNC
				Fig(index).FuncCenter = New PointF(Fig(index).FuncCenter.X + x, Fig(index).FuncCenter.Y + y)
		End Select
		Fig(index).CheckFigArea()
	End Sub
	
	'選択図形移動
	Private Sub MoveSelFig(ByVal x As Single, ByVal y As Single, ByVal modeD As Boolean)
		Dim i As Integer
		
		'各図形を移動
		For i = 0 To SelNum - 1
			MoveFig(x, y, Sel(i))
		Next 
		
		DrawFig()
		SetSelPoint()
		
		'編集結果を設定
		If Math.Abs(x) >= EPSILON Or Math.Abs(y) >= EPSILON Or modeD Then
			SetDirty()
		End If
	End Sub
	
	'選択図形前後関係セット
	Private Sub SetSelFigOrder(ByVal mode As Boolean)
		SetOrder(mode)
		DrawFig()
		SetSelPoint()
		SetDirty()
	End Sub

	'前後関係セット
	Private Sub SetOrder(ByVal mode As Boolean)
		Dim pSelOrdN() As Integer
		Dim rn0 As Integer, rn1 As Integer, i As Integer
		Dim sf() As Boolean
		Dim tFig() As clsFigure
		
		'選択フラグ代入
		ReDim sf(FigNum - 1)
		ReDim pSelOrdN(FigNum - 1)
		For i = 0 To SelNum - 1
			sf(Sel(i)) = True
		Next 
		'移動先インデックス設定
		If mode Then
			' True sends the selected figures to the end and False to the front, keeping relative
			' order within each group; e.g. FigNum = 4, Sel = {1, 3}, True maps 0,1,2,3 to
			' 0,2,1,3.
			rn0 = FigNum - SelNum
			rn1 = 0
		Else
			rn0 = 0
			rn1 = SelNum
		End If
		' pSelOrdN(i) is figure i's new index; Sel must hold distinct valid indices for the two
		' counters to fill 0..FigNum-1 once each.
		For i = 0 To FigNum - 1
			If sf(i) Then
				pSelOrdN(i) = rn0
				rn0 = rn0 + 1
			Else
				pSelOrdN(i) = rn1
				rn1 = rn1 + 1
			End If
		Next 
		'部品情報を再設定
		For i = 0 To ParNum - 1
			Par(i).SI = pSelOrdN(Par(i).SI)
		Next 
		'図形を移動
		ReDim tFig(FigNum - 1)
		' The mapping is a permutation, so a temporary array keeps figures from being overwritten
		' before they are moved.
		For i = 0 To FigNum - 1
			tFig(pSelOrdN(i)) = Fig(i)
		Next 
		For i = 0 To FigNum - 1
			Fig(i) = tFig(i)
		Next 
		'選択インデックスを再設定
		If mode Then
			For i = 0 To SelNum - 1
				Sel(i) = FigNum - SelNum + i
			Next 
		Else
			For i = 0 To SelNum - 1
				Sel(i) = i
			Next 
		End If
	End Sub
	
	'選択図形削除
	Private Sub RemoveSelFig()
		Dim sf() As Boolean
		Dim ni() As Integer, rn As Integer, i As Integer
		ReDim sf(FigNum - 1)
		ReDim ni(FigNum - 1)
		If SelNum = 0 Then Exit Sub
		'選択フラグ代入
		For i = 0 To SelNum - 1
			sf(Sel(i)) = True
		Next 
		rn = 0
		'削除後のインデックス
		For i = 0 To FigNum - 1
			' ni(i) counts selected figures up to i, so an unselected figure moves down by ni(i);
			' e.g. FigNum = 5, Sel = {1, 3} gives ni = 0,1,1,2,2 and figure 4 becomes 2.
			If sf(i) Then rn = rn + 1
			ni(i) = rn
		Next 
		' A part whose start figure is deleted is removed whole; walking backward keeps the Par
		' entries still to visit in place.
		For i = ParNum - 1 To 0 Step -1
			If sf(Par(i).SI) Then
				RemovePar(i)
			Else
				Par(i).SI = Par(i).SI - ni(Par(i).SI)
			End If
		Next 
		'削除
		For i = FigNum - 1 To 0 Step -1
			' Deleting from the top down leaves the lower indices still to delete unchanged.
			If sf(i) Then
				RemoveFigPrimary(i)
			End If
		Next 
		RemoveSel()
		DrawFig()
	End Sub
	
	'図形削除(選択情報は残す)
	Private Sub RemoveFigPrimary(ByVal index As Integer)
		Dim i As Integer
		Dim tfi() As clsFigure
		
		If FigNum = 1 Then
			Fig(0) = Nothing
			Fig = Nothing
			FigNum = 0
		Else
			FigNum = FigNum - 1
			' Copies all figures except index into an array one shorter; Par and Sel are left to
			' the caller.
			ReDim tfi(FigNum - 1)
			For i = 0 To FigNum - 1
				If i < index Then
					tfi(i) = Fig(i)
				Else
					tfi(i) = Fig(i + 1)
				End If
			Next 
			Fig(index) = Nothing
			Fig = tfi
		End If
	End Sub
	
	'図形削除
	Private Sub RemoveFig(ByVal index As Integer)
		Dim i As Integer
		
		'部品を再定義
		For i = ParNum - 1 To 0 Step -1
			' Later parts move down one; a part containing index loses a member, or is removed if
			' that was its only one.
			If Par(i).SI > index Then
				Par(i).SI = Par(i).SI - 1
			ElseIf Par(i).SI + Par(i).PFNum > index Then
				If Par(i).PFNum <= 1 Then
					RemovePar(i)
				Else
					Par(i).PFNum = Par(i).PFNum - 1
				End If
			End If
		Next 
		'選択を再定義
		For i = SelNum - 1 To 0 Step -1
			If Sel(i) > index Then
				Sel(i) = Sel(i) - 1
			ElseIf Sel(i) = index Then
				RemoveSelPrimary(i)
			End If
		Next 
		'図形を削除
		RemoveFigPrimary(index)
	End Sub
	
	'矢印作成
	Private Function GetArrow(ByVal p() As PointF, ByVal pnum As Integer, ByVal lwidth As Single, ByVal mode As Boolean) As PointF()
		' Returns wing, tip, wing for an arrow at the last point (mode True) or the first (False),
		' or an empty array when there are fewer than two points or the end segment is under
		' EPSILON on both axes.
		Dim srad As Single
		Dim bv As PointF, ov As PointF
		Dim c As Single
		Dim sp(-1) As PointF
		
		srad = lwidth * ARROW_PARAM
		If pnum > 1 Then
			'向き、座標設定
			If mode Then
				bv = New PointF(p(pnum - 1).X - p(pnum - 2).X, p(pnum - 1).Y - p(pnum - 2).Y)
				ov = New PointF(p(pnum - 1).X, p(pnum - 1).Y)
			Else
				bv = New PointF(p(0).X - p(1).X, p(0).Y - p(1).Y)
				ov = New PointF(p(0).X, p(0).Y)
			End If
			' The unit vector bv is rotated by +ARROW_ANGLE and -ARROW_ANGLE (radians) and scaled
			' by srad, which grows with line width, to place the wings about tip ov.
			If Math.Abs(bv.X) > EPSILON Or Math.Abs(bv.Y) > EPSILON Then
				'単位ベクトルに変換
				c = CSng(Math.Sqrt((bv.X ^ 2) + (bv.Y ^ 2)))
				bv.X = bv.X / c
				bv.Y = bv.Y / c
				'矢印座標設定
				ReDim sp(2)
				sp(0) = New PointF(CSng(ov.X + (bv.X * Math.Cos(ARROW_ANGLE) - bv.Y * Math.Sin(ARROW_ANGLE)) * srad), CSng(ov.Y + (bv.X * Math.Sin(ARROW_ANGLE) + bv.Y * Math.Cos(ARROW_ANGLE)) * srad))
				sp(1) = ov
				sp(2) = New PointF(CSng(ov.X + (bv.X * Math.Cos(-ARROW_ANGLE) - bv.Y * Math.Sin(-ARROW_ANGLE)) * srad), CSng(ov.Y + (bv.X * Math.Sin(-ARROW_ANGLE) + bv.Y * Math.Cos(-ARROW_ANGLE)) * srad))
			End If
		End If
		GetArrow = sp
	End Function
	
	'ベースラインの高さ取得
	Private Function GetFontBaseLine(ByRef fnt As Font) As Single
		' Point size in pixels at 96 per inch, scaled by ascent over em height; e.g. 12 pt is 16
		' px, and ascent 1600 of em 2048 puts the baseline 12.5 px down.
		Return fnt.SizeInPoints * 96 / 72 * fnt.FontFamily.GetCellAscent(fnt.Style) / fnt.FontFamily.GetEmHeight(fnt.Style)
	End Function
	
	'関数グラフを直線にして登録
	Private Sub SetFuncLine(ByVal indexF As Integer)
		' Replaces the line figures after the function figure at indexF with new sampled
		' polylines, keeping them in one part with the function, whose PNum counts the part's
		' figures.
		Dim i As Integer, spi As Integer
		Dim k As Integer
		Dim maxW As Single, maxH As Single
		Dim dt As Single
		Dim bv As PointF, dv As PointF
		Dim dp As PointF                'グラフ上の座標(実験値)
		Dim p As PointF                 'グラフ座標(有効値)
		Dim fnc As clsFunc              '式クラス
		Dim fa() As String
		Dim S As clsFigure
		Dim funi As Integer
		Dim sitmp() As Integer
		Dim spifsn, spifpn As Integer
		
		spi = -1
		maxW = AbsVector(Fig(indexF).U)
		maxH = AbsVector(Fig(indexF).V)
		bv = Fig(indexF).U
		dv = Fig(indexF).V
		' dv is the FuncCenter offset from O in the same space as p, which is checked against
		' 0..maxW and 0..maxH before MultiplyVector turns it back into an offset from O.
		dv = MultiplyInverseVector(bv, dv, New PointF(Fig(indexF).FuncCenter.X - Fig(indexF).O.X, Fig(indexF).FuncCenter.Y - Fig(indexF).O.Y))      '関数始点
		'関数データ作成
		S = New clsFigLine
		Try
			S.FKind = clsFigure.EFKIND.FLINE
			S.LWidth = 1
			
			spi = CheckFigParts(indexF, Fig(indexF).PNum)
			If spi >= 0 Then
				spifpn = Par(spi).PFNum
				' For an existing part, spifsn = 1 - spifpn shifts later figures once all members
				' but the function are deleted; each new line adds one.
				spifsn = -spifpn + 1
				funi = SelNum + spifsn
				ReDim sitmp(funi - 1)
				'図形情報設定
				k = 0
				For i = 0 To SelNum - 1                                  '選択情報縮小前変換
					If Sel(i) <= indexF Or Sel(i) >= indexF + spifpn Then
						sitmp(k) = Sel(i)
						k = k + 1
					End If
				Next 
				For i = 0 To ParNum - 1                                  '部品情報縮小前変換
					If Par(i).SI >= indexF + spifpn Then
						Par(i).SI = Par(i).SI + spifsn
					ElseIf Par(i).SI <= indexF And Par(i).SI + Par(i).PFNum >= indexF + spifpn Then
						Par(i).PFNum = Par(i).PFNum + spifsn
					End If
				Next 
				For i = indexF + spifpn - 1 To indexF + 1 Step -1        '図形情報縮小
					If i = indexF + 1 Then
						' The first old line is cloned as the template for new segments before it
						' is deleted.
						S = CType(Fig(i).Clone(), clsFigure)
					End If
					RemoveFigPrimary(i)
				Next 
			Else
				AddPar(indexF, 1)
				spi = ParNum - 1
				spifpn = 1
				spifsn = 0
				funi = SelNum
				sitmp = CType(Sel.Clone(), Integer())
			End If
			Fig(indexF).PNum = 1
			fa = GetStrSplit(Fig(indexF).TStr, FUNC_SPL_CHAR, 2)
			fnc = New clsFunc(fa(0), fa(1))
			Try
				'直線化
				With S
					.P = New PointF() {}
					.PNum = 0
					' The function's LWidth is the step in t; X falls back to t and Y to 0 on
					' errflag, and Y is negated.
					For dt = Fig(indexF).DomainS To Fig(indexF).DomainE Step Fig(indexF).LWidth
						dp.X = CSng(fnc.CalculateX("t", dt))
						If fnc.errflag Then
							dp.X = dt
							fnc.errflag = False
						End If
						dp.Y = -CSng(fnc.CalculateY("t", dt))
						If fnc.errflag Then
							dp.Y = 0
							fnc.errflag = False
						End If
						p.X = dp.X * Fig(indexF).Scale.X + dv.X
						p.Y = dp.Y * Fig(indexF).Scale.Y + dv.Y
						If p.X >= 0 And p.X <= maxW And p.Y >= 0 And p.Y <= maxH Then
							p = MultiplyVector(Fig(indexF).U, Fig(indexF).V, p)
							.AddFigPoint(p.X + Fig(indexF).O.X, p.Y + Fig(indexF).O.Y)
							.CheckFigArea()
						Else
							If .PNum >= 2 Then
								' Each run of two or more points is inserted at indexF + 1, which
								' AddFig adds to the part, so later segments come before earlier
								' ones.
								AddFig(clsFigure.EFKIND.FLINE, 0, 0, 0, 0, indexF + 1)
								Fig(indexF + 1) = CType(.Clone(), clsFigure)
								Fig(indexF).PNum = Fig(indexF).PNum + 1
								spifsn = spifsn + 1
							End If
							.P = New PointF() {}
							.PNum = 0
						End If
					Next 
					If .PNum >= 2 Then
						AddFig(clsFigure.EFKIND.FLINE, 0, 0, 0, 0, indexF + 1)
						Fig(indexF + 1) = S
						Fig(indexF).PNum = Fig(indexF).PNum + 1
						spifsn = spifsn + 1
					End If
				End With
				SelNum = funi + spifsn + spifpn - 1
				ReDim Sel(SelNum - 1)
				'選択情報再設定
				k = 0
				For i = 0 To funi - 1
					If sitmp(i) >= indexF + spifpn Then                      '選択縮小後
						Sel(k) = sitmp(i) + spifsn
						k = k + 1
					ElseIf sitmp(i) < indexF Then                            '選択縮小前
						Sel(k) = sitmp(i)
						k = k + 1
					ElseIf sitmp(i) = indexF Then                            '位置一致時
						' A selected function expands to itself and its new lines; e.g. spifpn = 3
						' with three new lines gives spifsn = 1, so indexF..indexF+3 are selected
						' and later entries shift by 1.
						For j As Integer = indexF To indexF + spifsn + spifpn - 1
							Sel(k) = j
							k = k + 1
						Next 
					End If
				Next 
			Finally
				If Not fnc Is Nothing Then fnc = Nothing
			End Try
		Finally
			If Not S Is Nothing Then S = Nothing
		End Try
	End Sub
	
	'連結
	Private Sub ConnectFigPoint()
		Dim i As Integer, j As Integer, tf As Integer, tfp As Integer
		Dim cflag As Boolean, point() As PointF
		Dim fi As Integer, sp As Integer, spp As Integer, re As System.Windows.Forms.DialogResult
		Dim par1 As Integer, par2 As Integer
		Dim spsi() As Integer, spspi() As Integer, spspn As Integer
		Dim plin1 As Integer, plin2 As Integer
		'点が選択中ならば
		If selPointNum > 0 And SelNum > 0 Then
			cflag = False
			tf = Sel(0)
			tfp = Fig(tf).PNum
			ReDim point(tfp - 1)
			For i = 0 To tfp - 1
				point(i) = Fig(tf).P(i)
			Next 
			'双方の線の端点か調べる
			For i = 0 To selPointNum - 1
				If selPoint(i) = 0 Or selPoint(i) = tfp - 1 Then
					fi = selPoint(i)
					Exit For
				ElseIf i = selPointNum - 1 Then
					cflag = True
				End If
			Next 
			If Not cflag Then
				'連結候補を求めるため、ループ
				ReDim spsi(-1)
				ReDim spspi(-1)
				spspn = 0
				For i = 0 To FigNum - 1
					If i <> tf Then
						If Fig(i).FKind = clsFigure.EFKIND.FLINE Then
							' The step visits only the first and last vertex; a match needs both
							' axes within EPSILON.
							For j = 0 To Fig(i).PNum - 1 Step Fig(i).PNum - 1
								If Math.Abs(Fig(i).P(j).X - Fig(tf).P(fi).X) < EPSILON And Math.Abs(Fig(i).P(j).Y - Fig(tf).P(fi).Y) < EPSILON Then
									ReDim Preserve spsi(spspn)
									ReDim Preserve spspi(spspn)
									spsi(spspn) = i
									spspi(spspn) = j
									spspn = spspn + 1
								End If
							Next 
						End If
					End If
				Next 
				If spspn = 0 Then
					cflag = True
				End If
				If Not cflag Then
					'連結シーケンス
					sp = -1
					If spspn = 1 Then
						sp = spsi(0)
						spp = spspi(0)
					Else
						' Each candidate is highlighted and offered: Yes picks it, No tries the
						' next, Cancel stops; if none is picked sp stays -1 and no warning
						' appears.
						For i = 0 To spspn - 1
							RemoveSel()
							AddSel(spsi(i))
							AddSelPoint(spspi(i))
							DrawFig()
							SetSelPoint()
							re = MessageBox.Show("この図形に連結しますか？", TOOL_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
							Select Case re
								Case System.Windows.Forms.DialogResult.Yes
									sp = spsi(i)
									spp = spspi(i)
									Exit For
								Case System.Windows.Forms.DialogResult.Cancel
									Exit For
							End Select
						Next 
					End If
					'連結
					RemoveSel()
					If sp >= 0 Then
						' The shared vertex is counted once.
						Fig(tf).PNum = Fig(tf).PNum + Fig(sp).PNum - 1
						ReDim Fig(tf).P(Fig(tf).PNum - 1)
						If fi = 0 Then
							For j = 0 To tfp - 1
								Fig(tf).P(Fig(sp).PNum - 1 + j) = point(j)
							Next 
							par1 = 0
							If spp = 0 Then
								par2 = Fig(sp).PNum - 1
								plin1 = -1
							Else
								par2 = 0
								plin1 = 1
							End If
						Else
							' Joining at tf's end appends sp's points after the shared one; e.g.
							' tfp = 3, four sp points, spp = 0 copies sp points 1..3 into 3..5.
							For j = 0 To tfp - 1
								Fig(tf).P(j) = point(j)
							Next 
							par1 = tfp
							If spp = 0 Then
								par2 = 1
								plin1 = 1
							Else
								par2 = Fig(sp).PNum - 2
								plin1 = -1
							End If
						End If
						plin2 = par2
						For i = par1 To par1 + Fig(sp).PNum - 2
							Fig(tf).P(i) = Fig(sp).P(plin2)
							plin2 = plin2 + plin1
						Next 
						Fig(tf).CheckFigArea()
						' If only sp belongs to a part, the joined line moves into sp's slot and
						' tf is removed; otherwise sp is removed. The survivor is selected first
						' so RemoveFig shifts its index.
						par1 = CheckFigParts(tf)
						par2 = CheckFigParts(sp)
						If par2 >= 0 Then
							If par1 >= 0 Then
								AddSel(tf)
								RemoveFig(sp)
							Else
								Fig(sp) = CType(Fig(tf).Clone(), clsFigure)
								Fig(sp).Unlocked = True
								ReDim Fig(sp).P(Fig(sp).PNum - 1)
								For i = 0 To Fig(sp).PNum - 1
									Fig(sp).P(i) = Fig(tf).P(i)
								Next 
								AddSel(sp)
								RemoveFig(tf)
							End If
						Else
							AddSel(tf)
							RemoveFig(sp)
						End If
					End If
				End If
			End If
			If cflag Then
				MessageBox.Show("連結する前に、2つの線図形の端点を同一座標に移動させ、片方の線図形の端点を選択して下さい。", TOOL_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
			End If
		End If
	End Sub
End Class
