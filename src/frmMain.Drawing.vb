' Renders every figure into a transparent image with GDI+, builds the tiled background grid, keeps
' a ring buffer of undo snapshots, tracks unsaved changes in the caption, and snaps pixel
' coordinates to the grid. DrawFig picks colours, dashes and width for each figure, then hands it
' to a per-kind helper; each helper here rebuilds the transform so that screen = figure point ×
' zoom + offset. SetDirty pushes a snapshot through SetUndo, and GetUndo walks nowUD around the
' ring, restores Fig, Par, Sel and Siz from clones, then repaints. Grid controls flow through
' SetGridControl to SetGrid and PaintGrid, and the snap functions convert pixels to figure units,
' round to the interval, clamp unless Shift is held, and convert back.
Option Strict On
Option Explicit On

Imports System.Math
Imports System.Drawing.Drawing2D
Imports VB = Microsoft.VisualBasic

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    '--- 前回値 ---

    '--- 現在値 ---

    '--- オブジェクト ---

    '--- 状態 ---

    Private Sub DrawFig(ByRef img As Image, ByRef zm As Single, ByRef ofs As Point)
        ' Figures are drawn in index order, so a later figure paints over an earlier one where
        ' they overlap.
        Dim i As Integer
        Dim sel_b() As Boolean

        ' With no image nothing happens, not even the clear.
        If img Is Nothing Then Exit Sub

        Using g As Graphics = Graphics.FromImage(img)
            ' The clear comes before the figure count test, so an empty figure list still leaves a
            ' fully transparent image.
            g.Clear(Color.Transparent)
            If FigNum <= 0 Then Exit Sub
            ' sel_b turns the Sel index list into a per-figure lookup, so every entry of Sel must
            ' lie in 0..FigNum-1.
            ReDim sel_b(FigNum - 1)
            For i = 0 To SelNum - 1
                sel_b(Sel(i)) = True
            Next
            For i = 0 To FigNum - 1
                Dim modeC As Boolean = Fig(i).Closed    'true=閉じている
                Dim modeW As Boolean = Fig(i).Stroked   'true=線あり
                Dim modeF As Boolean = Fig(i).Filled    'true=塗る
                ' The outline is drawn when the figure is stroked or when it is not filled, so a
                ' figure with neither stroke nor fill still gets an outline, in colour 0.
                Dim modeA As Boolean = modeW Or (Not modeF)
                Dim modeT As Byte = Fig(i).Arrow        '1ビット目=S側 2ビット目=E側
                Dim pcol As Integer = 0
                Dim bcol As Integer = 0
                ' A selected figure takes SELECTED_COLOR for both pen and brush, whatever its own
                ' colours. Otherwise a disabled stroke or fill keeps 0, which FromWin32 turns into
                ' opaque black.
                If sel_b(i) Then
                    pcol = SELECTED_COLOR
                    bcol = SELECTED_COLOR
                Else
                    If modeW Then pcol = Fig(i).SColor
                    If modeF Then bcol = Fig(i).FColor
                End If

                Using pn As New Pen(ColorTranslator.FromWin32(pcol))
                    Using br As New SolidBrush(ColorTranslator.FromWin32(bcol))
                        '--- 線の設定 ---
                        Select Case Fig(i).FKind
                            Case clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE, clsFigure.EFKIND.FLINE
                                Select Case Fig(i).Dot
                                    Case clsFigure.LINEKIND.SOLID
                                    Case clsFigure.LINEKIND.DASH
                                        ' GDI+ scales DashPattern entries by the pen width, so the
                                        ' gaps grow with thicker lines.
                                        pn.DashPattern = New Single() {LINTERVALDASH, LINTERVAL}
                                        pn.DashStyle = Drawing2D.DashStyle.Custom
                                    Case clsFigure.LINEKIND.DOT
                                        pn.DashPattern = New Single() {LINTERVALDOT, LINTERVAL}
                                        pn.DashStyle = Drawing2D.DashStyle.Custom
                                        pn.DashCap = Drawing2D.DashCap.Round
                                    Case clsFigure.LINEKIND.DASHDOT
                                        pn.DashPattern = New Single() {LINTERVALDASHDOT1, LINTERVAL, LINTERVALDASHDOT2, LINTERVAL}
                                        pn.DashStyle = Drawing2D.DashStyle.Custom
                                End Select
                                ' A width of zero or less keeps the Pen's default width of 1.
                                If Fig(i).LWidth > 0! Then pn.Width = Fig(i).LWidth
                        End Select

                        '--- 描画 ---
                        Select Case Fig(i).FKind
                            Case clsFigure.EFKIND.FLINE   'ライン
                                If Fig(i).Curved Then
                                    ' Curved lines are cardinal splines through the stored points
                                    ' rather than straight segments.
                                    DrawFigCurve(g, pn, br, zm, ofs, Fig(i).P, Fig(i).PNum, modeC, modeF, modeA)
                                Else
                                    DrawFigLine(g, pn, br, zm, ofs, Fig(i).P, Fig(i).PNum, modeC, modeF, modeA)
                                End If
                                ' Arrowheads are drawn for curved and straight lines alike, and
                                ' they use the pen after its width and dashes are set.
                                DrawFigArrow(g, pn, zm, ofs, Fig(i).P, Fig(i).PNum, modeT)
                            Case clsFigure.EFKIND.FRECTANGLE    '四角形
                                ' If either rounding rate is below EPSILON, a plain rectangle is
                                ' drawn, which avoids a corner arc of zero size.
                                If Fig(i).RoundRate.X < EPSILON Or Fig(i).RoundRate.Y < EPSILON Then
                                    DrawFigRectangle(g, pn, br, zm, ofs, Fig(i).O, Fig(i).U, Fig(i).V, modeF, modeA)
                                Else
                                    DrawFigRoundedRectangle(g, pn, br, zm, ofs, Fig(i).O, Fig(i).U, Fig(i).V, Fig(i).RoundRate.X, Fig(i).RoundRate.Y, modeF, modeA)
                                End If
                            Case clsFigure.EFKIND.FELLIPSE    '楕円
                                DrawFigEllipse(g, pn, br, zm, ofs, Fig(i).O, Fig(i).U, Fig(i).V, Fig(i).AngleS, Fig(i).AngleE, modeC, modeF, modeA)
                            Case clsFigure.EFKIND.FWORD   '文字
                                DrawFigWord(g, br, zm, ofs, Fig(i).O, Fig(i).U, Fig(i).V, Fig(i).TStr, Fig(i).Zoom, Fig(i).FontSize, Fig(i).FontKind, Fig(i).UseCommand)
                                Fig(i).CheckFigArea()
                        End Select
                    End Using
                End Using
            Next
        End Using
    End Sub

    Private Sub PaintGrid()
        ' The no-argument form uses the current zoom zmpower.
        PaintGrid(zmpower)
    End Sub
    Private Sub PaintGrid(ByVal zm As Single)
        Dim img_pic As Bitmap

        ' An interval of zero or less leaves the existing background untouched.
        If gridInterval <= 0 Then Exit Sub

        ' The tile is one grid interval in pixels. Example: interval 10 at zoom 1.5 gives 15.
        Dim dot_pic As Integer = CInt(gridInterval * zm)
        ' The old background bitmap is disposed before it is replaced, so its GDI resources are
        ' released.
        If Not pctMain.BackgroundImage Is Nothing Then pctMain.BackgroundImage.Dispose()
        img_pic = New Bitmap(dot_pic, dot_pic)
        Using g As Graphics = Graphics.FromImage(img_pic)
            g.Clear(Color.White)
        End Using
        If SGridBool Then
            ' The tile holds one dot, and the background repeats it every dot_pic pixels. Its
            ' position makes dots fall on picOffset plus multiples of dot_pic. Example: dot_pic 15
            ' and Left − picOffset.X = 20 give 20 Mod 15 = 5, then 15 − 5 = 10. For −20, VB's Mod
            ' gives −5, then 20 Mod 15 = 5. The outer Mod maps a result of 15 back to 0.
            img_pic.SetPixel(((dot_pic - (pctMain.Left - picOffset.X) Mod dot_pic) Mod dot_pic), ((dot_pic - (pctMain.Top - picOffset.Y) Mod dot_pic) Mod dot_pic), ColorTranslator.FromWin32(GRID_COLOR))
        End If
        pctMain.BackgroundImage = img_pic
    End Sub

    Private Sub DrawFigLine(ByRef g As Graphics, ByRef pn As Pen, ByRef br As Brush, ByRef zm As Single, ByRef ofs As Point, ByVal p() As PointF, ByVal pnum As Integer, ByVal modeC As Boolean, ByVal modeF As Boolean, ByVal modeW As Boolean)
        ' TranslateTransform and ScaleTransform prepend by default, so points are scaled by zm
        ' first and then shifted by ofs. This matches the pixel mapping used in SetSelMove.
        g.ResetTransform()
        g.TranslateTransform(ofs.X, ofs.Y)
        g.ScaleTransform(zm, zm)
        ' The fill comes before the outline so that the outline stays on top. Winding mode fills
        ' self-crossing polygons fully, and FillPolygon closes the shape even when the line is
        ' open.
        If modeF Then g.FillPolygon(br, p, FillMode.Winding)
        If modeW Then
            If modeC Then
                g.DrawPolygon(pn, p)
            Else
                g.DrawLines(pn, p)
            End If
        End If
    End Sub
    Private Sub DrawFigCurve(ByRef g As Graphics, ByRef pn As Pen, ByRef br As Brush, ByRef zm As Single, ByRef ofs As Point, ByVal p() As PointF, ByVal pnum As Integer, ByVal modeC As Boolean, ByVal modeF As Boolean, ByVal modeW As Boolean)
        g.ResetTransform()
        g.TranslateTransform(ofs.X, ofs.Y)
        g.ScaleTransform(zm, zm)
        ' The fill always uses the closed spline, so a filled open curve is filled as if it were
        ' joined back to its first point.
        If modeF Then g.FillClosedCurve(br, p)
        If modeW Then
            If modeC Then
                g.DrawClosedCurve(pn, p)
            Else
                g.DrawCurve(pn, p)
            End If
        End If
    End Sub
    Private Sub DrawFigArrow(ByRef g As Graphics, ByRef pn As Pen, ByRef zm As Single, ByRef ofs As Point, ByVal p() As PointF, ByVal pnum As Integer, ByVal modeA As Byte)
        Dim pArrow() As PointF

        g.ResetTransform()
        g.TranslateTransform(ofs.X, ofs.Y)
        g.ScaleTransform(zm, zm)
        ' Bit 0 of modeA asks for the start-side head and bit 1 for the end side. The \ 2 = 1 test
        ' is true only for values 2 and 3.
        If modeA Mod 2 = 1 Then
            ' GetArrow gets the pen width so the head can follow line thickness. An empty result
            ' draws nothing.
            pArrow = GetArrow(p, pnum, pn.Width, False)
            If pArrow.Length > 0 Then g.DrawLines(pn, pArrow)
        End If
        If modeA \ 2 = 1 Then
            pArrow = GetArrow(p, pnum, pn.Width, True)
            If pArrow.Length > 0 Then g.DrawLines(pn, pArrow)
        End If
    End Sub
    Private Sub DrawFigRectangle(ByRef g As Graphics, ByRef pn As Pen, ByRef br As Brush, ByRef zm As Single, ByRef ofs As Point, ByVal s As PointF, ByVal u As PointF, ByVal v As PointF, ByVal modeF As Boolean, ByVal modeW As Boolean)
        ' s is the corner, and u and v are the edge vectors. Their lengths give the width and
        ' height of an axis-aligned rectangle, which the transform below turns to follow u and v.
        Dim wid_f As Single = AbsVector(u)
        Dim hei_f As Single = AbsVector(v)

        g.ResetTransform()
        g.TranslateTransform(ofs.X, ofs.Y)
        g.ScaleTransform(zm, zm)
        g.TranslateTransform(s.X, s.Y)
        ' The matrix is prepended, so it acts on points first and maps the unit axes to u/|u| and
        ' v/|v|, followed by the move to s, zoom and offset. Example: u = (3,4) gives wid 5 and
        ' column (0.6, 0.8), so the local point (5,0) lands on s + (3,4).
        Using mat As New Matrix(u.X / wid_f, u.Y / wid_f, v.X / hei_f, v.Y / hei_f, 0.0!, 0.0!)
            g.MultiplyTransform(mat)
        End Using
        If modeF Then g.FillRectangle(br, 0.0!, 0.0!, wid_f, hei_f)
        If modeW Then g.DrawRectangle(pn, 0.0!, 0.0!, wid_f, hei_f)
    End Sub
    Private Sub DrawFigRoundedRectangle(ByRef g As Graphics, ByRef pn As Pen, ByRef br As Brush, ByRef zm As Single, ByRef ofs As Point, ByVal s As PointF, ByVal u As PointF, ByVal v As PointF, ByVal rateX As Single, ByVal rateY As Single, ByVal modeF As Boolean, ByVal modeW As Boolean)
        Dim wid_f As Single = AbsVector(u)
        Dim hei_f As Single = AbsVector(v)
        Dim hLineS_f As PointF
        Dim hLineE_f As PointF
        Dim vLineS_f As PointF
        Dim vLineE_f As PointF

        g.ResetTransform()
        g.TranslateTransform(ofs.X, ofs.Y)
        g.ScaleTransform(zm, zm)
        g.TranslateTransform(s.X, s.Y)
        Using mat As New Matrix(u.X / wid_f, u.Y / wid_f, v.X / hei_f, v.Y / hei_f, 0.0!, 0.0!)
            g.MultiplyTransform(mat)
        End Using
        ' The corner radii are half of the side times the rate, so a rate of 1 makes the two
        ' corner arcs on a side meet in the middle. Example: wid 100 and rateX 0.2 give rox 10 and
        ' rodx 20.
        Dim rox_f As Single = wid_f * rateX / 2.0!
        Dim roy_f As Single = hei_f * rateY / 2.0!
        Dim rodx_f As Single = rox_f * 2.0!
        Dim rody_f As Single = roy_f * 2.0!
        Dim xox_f As Single = wid_f - rox_f
        Dim xoy_f As Single = hei_f - roy_f
        ' xodx works out to wid − 2·rox, the left edge of the right-hand corner box. Example: xox
        ' 90 gives xodx 80, so that arc's box runs from 80 to 100 with width 2·rox.
        Dim xodx_f As Single = xox_f * 2.0! - wid_f
        Dim xody_f As Single = xoy_f * 2.0! - hei_f

        Dim g_path As GraphicsPath = New GraphicsPath
        Using g_path
            ' The path runs anticlockwise on screen: top-right arc, top edge, top-left arc, left
            ' edge, bottom-left arc, bottom edge, bottom-right arc, right edge. Each line starts
            ' where the previous arc ends.
            g_path.AddArc(xodx_f, 0.0!, wid_f - xodx_f, rody_f, 0.0!, (-90.0!))
            hLineS_f = New PointF(xox_f, 0.0!)
            hLineE_f = New PointF(rox_f, 0.0!)
            g_path.AddLine(hLineS_f, hLineE_f)
            g_path.AddArc(0.0!, 0.0!, rodx_f, rody_f, 270.0!, (-90.0!))
            vLineS_f = New PointF(0.0!, roy_f)
            vLineE_f = New PointF(0.0!, xoy_f)
            g_path.AddLine(vLineS_f, vLineE_f)
            g_path.AddArc(0.0!, xody_f, rodx_f, hei_f - xody_f, 180.0!, (-90.0!))
            hLineS_f = New PointF(rox_f, hei_f)
            hLineE_f = New PointF(xox_f, hei_f)
            g_path.AddLine(hLineS_f, hLineE_f)
            g_path.AddArc(xodx_f, xody_f, wid_f - xodx_f, hei_f - xody_f, 90.0!, (-90.0!))
            vLineS_f = New PointF(wid_f, xoy_f)
            vLineE_f = New PointF(wid_f, roy_f)
            g_path.AddLine(vLineS_f, vLineE_f)
            ' The last line ends at (wid, roy), which is where the first arc starts, so
            ' CloseFigure adds no visible segment.
            g_path.CloseFigure()
            If modeF Then g.FillPath(br, g_path)
            If modeW Then g.DrawPath(pn, g_path)
        End Using
    End Sub
    Private Sub DrawFigEllipse(ByRef g As Graphics, ByRef pn As Pen, ByRef br As Brush, ByRef zm As Single, ByRef ofs As Point, ByVal s As PointF, ByVal u As PointF, ByVal v As PointF, ByVal sa As Single, ByVal ea As Single, ByVal modeC As Boolean, ByVal modeF As Boolean, ByVal modeW As Boolean)
        Dim startAngle As Single
        Dim spanAngle As Single
        Dim wid_f As Single = AbsVector(u)
        Dim hei_f As Single = AbsVector(v)

        g.ResetTransform()
        g.TranslateTransform(ofs.X, ofs.Y)
        g.ScaleTransform(zm, zm)
        g.TranslateTransform(s.X, s.Y)
        Using mat As New Matrix(u.X / wid_f, u.Y / wid_f, v.X / hei_f, v.Y / hei_f, 0.0!, 0.0!)
            g.MultiplyTransform(mat)
        End Using
        ' Equal start and end angles draw nothing at all, so a full ellipse must be stored with
        ' angles that differ, for example 0 and 360.
        If Abs(sa - ea) < EPSILON Then
            Exit Sub
        End If

        ' sa and ea are angles on the unit circle before stretching. Atan2(sin·hei, cos·wid) gives
        ' the true angle of that point on the wid×hei ellipse, which the GDI+ arc calls measure.
        ' Example: wid 200, hei 100 and sa 45 give about 26.6°.
        startAngle = RadToDeg(CSng(Atan2(Sin(DegToRad(sa)) * hei_f, Cos(DegToRad(sa)) * wid_f)))
        Dim endAngle As Single = RadToDeg(CSng(Atan2(Sin(DegToRad(ea)) * hei_f, Cos(DegToRad(ea)) * wid_f)))
        ' Adding 720 before Mod 360 keeps the span non-negative. Example: start 350 and end 10
        ' give (10 − 350 + 720) Mod 360 = 20. A span of zero means the two ends coincide and
        ' becomes a full turn.
        spanAngle = (endAngle - startAngle + 720.0!) Mod 360.0!
        If Abs(spanAngle) < EPSILON Then
            spanAngle = 360.0!
        End If
        If modeF Then
            If Abs(startAngle) < EPSILON And Abs(endAngle - 360.0!) < EPSILON Then
                g.FillEllipse(br, 0.0!, 0.0!, wid_f, hei_f)
            Else
                ' The figure's angles run anticlockwise with y up, but GDI+ angles run clockwise
                ' with y down. Starting at 360 − endAngle and sweeping spanAngle clockwise
                ' therefore covers the same arc, from the end back to the start.
                g.FillPie(br, 0.0!, 0.0!, wid_f, hei_f, (360.0! - endAngle), spanAngle)
            End If
        End If
        If modeW Then
            g.DrawArc(pn, 0.0!, 0.0!, wid_f, hei_f, (360.0! - endAngle), spanAngle)
        End If
        ' A closed ellipse adds two radii, from the start point through the centre to the end
        ' point. They are computed from the unconverted angles, with coordinates rounded to whole
        ' figure units.
        If modeC Then
            Dim csysP_pic(2) As Point
            csysP_pic(0).X = CInt(wid_f * (0.5! + Cos(DegToRad(sa)) / 2))
            csysP_pic(0).Y = CInt(hei_f * (0.5! - Sin(DegToRad(sa)) / 2))
            csysP_pic(1).X = CInt(wid_f / 2)
            csysP_pic(1).Y = CInt(hei_f / 2)
            csysP_pic(2).X = CInt(wid_f * (0.5! + Cos(DegToRad(ea)) / 2))
            csysP_pic(2).Y = CInt(hei_f * (0.5! - Sin(DegToRad(ea)) / 2))
            g.DrawLines(pn, csysP_pic)
        End If
    End Sub

    Private Sub ResetUndo()
        ' The ring has UDLEN slots. nowUD is the current slot, bndUD + 1 is the oldest slot that
        ' can be undone to, rbndUD is the newest slot that can be redone to, and clnUD is the slot
        ' matching the saved file, or −1. Setting every index to UDLEN − 1 makes the next SetUndo
        ' wrap to slot 0.
        ReDim ud(UDLEN - 1)
        bndUD = UDLEN - 1
        rbndUD = UDLEN - 1
        nowUD = UDLEN - 1
        clnUD = UDLEN - 1
    End Sub
    Private Sub SetUndo(ByVal initBool As Boolean)
        Dim i As Integer
        If Not initBool Then
            ' When nowUD sits on bndUD, the next slot holds the oldest snapshot, so advancing
            ' bndUD drops it. This keeps at most 15 undo steps.
            If nowUD = bndUD Then
                bndUD += 1
                If bndUD = UDLEN Then bndUD = 0
            End If
        End If
        ' Snapshots are written into the slot after the current one, wrapping to 0 past the end.
        nowUD += 1
        If nowUD = UDLEN Then nowUD = 0
        ' The slot written over no longer holds the saved file.
        If Not initBool And nowUD = clnUD Then clnUD = -1
        ' Making the new slot the redo limit discards any snapshots that could have been redone.
        rbndUD = nowUD
        ' An initial snapshot marks the starting state as clean and does not move bndUD.
        If initBool Then clnUD = nowUD
        '---FigureInfo---
        ud(nowUD).FDNum = FigNum
        ud(nowUD).PDNum = ParNum
        ud(nowUD).SDNum = SelNum
        ud(nowUD).PSize = Siz
        If FigNum = 0 Then
            ud(nowUD).FD = Nothing
        Else
            ' Figures are stored as Clone copies, so later edits to Fig do not change the
            ' snapshot.
            ReDim ud(nowUD).FD(FigNum - 1)
            For i = 0 To FigNum - 1
                If Not Fig(i) Is Nothing Then
                    ud(nowUD).FD(i) = CType(Fig(i).Clone, clsFigure)
                Else
                    ud(nowUD).FD(i) = Nothing
                End If
            Next
        End If
        If ParNum = 0 Then
            ud(nowUD).PD = Nothing
        Else
            ' Par and Sel are stored as new arrays made by Array.Clone.
            ud(nowUD).PD = CType(Par.Clone, TImport())
        End If
        If SelNum = 0 Then
            ud(nowUD).SD = Nothing
        Else
            ud(nowUD).SD = CType(Sel.Clone, Integer())
        End If

        ' After a new snapshot, undo is enabled and redo is disabled.
        Call SetDoEnabled(True, False)
    End Sub
    Private Sub GetUndo(ByVal doBool As Boolean)
        Dim i As Integer

        ' Selection points are removed before the state is swapped and rebuilt after the repaint
        ' at the end.
        RemoveSelPoint()
        ' doBool True steps forward (redo) and False steps back (undo), wrapping around the ring.
        ' No bounds are checked here, so callers depend on the Undo/Redo enabled states.
        If doBool Then
            nowUD += 1
            If nowUD = UDLEN Then nowUD = 0
        Else
            nowUD -= 1
            If nowUD = -1 Then nowUD = UDLEN - 1
        End If
        '---FigureInfo---
        Siz = ud(nowUD).PSize
        For i = 0 To FigNum - 1
            Fig(i) = Nothing
        Next
        FigNum = ud(nowUD).FDNum
        ParNum = ud(nowUD).PDNum
        SelNum = ud(nowUD).SDNum
        If FigNum = 0 Then
            Fig = Nothing
        Else
            ReDim Fig(FigNum - 1)
            For i = 0 To FigNum - 1
                If Not ud(nowUD).FD(i) Is Nothing Then
                    ' Restoring from a clone leaves the snapshot itself intact, so the same step
                    ' can be undone and redone repeatedly.
                    Fig(i) = CType(ud(nowUD).FD(i).Clone, clsFigure)
                Else
                    Fig(i) = Nothing
                End If
            Next
        End If
        If ParNum = 0 Then
            Par = Nothing
        Else
            Par = CType(ud(nowUD).PD.Clone, TImport())
        End If
        If SelNum = 0 Then
            Sel = Nothing
        Else
            Sel = CType(ud(nowUD).SD.Clone, Integer())
        End If
        ' Undo stays enabled until nowUD reaches the oldest slot, (bndUD + 1) Mod UDLEN. Redo
        ' stays enabled until nowUD reaches rbndUD. Example: with bndUD = UDLEN − 1, slot 0 is the
        ' oldest.
        Call SetDoEnabled((Not nowUD = (bndUD + 1) Mod UDLEN), (Not nowUD = rbndUD))
        Call SetSelEnabled(SelNum > 0)

        '再描画
        SetPictureSize()
        PaintGrid()
        DrawFig()
        SetSelPoint()
    End Sub
    Private Sub SetDoEnabled(ByVal modeU As Boolean, ByVal modeR As Boolean)
        mnuUndo.Enabled = modeU
        mnuRedo.Enabled = modeR
        btnUndo.Enabled = modeU
        btnRedo.Enabled = modeR
    End Sub
    Private Sub SetDirty()
        ' Every edit both marks the document dirty and pushes a snapshot, so SetDirty must run
        ' after the change is applied.
        dirty = True
        SetCaption()
        SetUndo(False)
    End Sub
    Private Sub EraseDirty()
        dirty = False
        ' Recording the current slot as clean ties the saved file to this undo position.
        clnUD = nowUD
        SetCaption()
    End Sub
    Private Sub SetCaption()
        Dim szTmp As String

        If fileinf.FName = "" Then
            ' An empty file name shows the default untitled label, and a trailing " *" marks
            ' unsaved changes.
            szTmp = "無題"
        Else
            szTmp = fileinf.FName
        End If
        If dirty Then szTmp = szTmp & " *"
        Text = szTmp & " - drawork"
    End Sub
    Private Function CheckDirty() As DialogResult
        ' When nothing is unsaved, the result is No, so callers carry on without saving. Otherwise
        ' it is the user's Yes, No or Cancel.
        Dim ret As DialogResult = DialogResult.No
        If dirty Then
            ret = MessageBox.Show("変更されています。保存しますか。", TOOL_NAME, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information)
        End If
        Return ret
    End Function

    Private Function InFrame(ByVal p As Point, ByRef zm As Single, ByRef ofs As Point) As Boolean
        ' Both edges are inclusive. The frame is the canvas size times zoom, shifted by the
        ' offset.
        Return (p.X >= ofs.X And p.X <= Siz.Width * zm + ofs.X And p.Y >= ofs.Y And p.Y <= Siz.Height * zm + ofs.Y)
    End Function

    Private Sub SetGrid(ByVal SB As Boolean, ByVal FB As Boolean, ByVal DW As Integer)
        SGridBool = SB
        FGridBool = FB
        gridInterval = DW
        PaintGrid()
    End Sub
    Private Function SnapToGrid(ByVal num As Integer, ByVal sft As Byte, ByVal maxnum As Integer, ByVal minnum As Integer, ByVal modeG As Boolean, ByRef zm As Single, ByRef ofsXY As Integer) As Integer
        Dim new_f As Single
        ' sft bit &H4 turns snapping off and bit &H1 turns clamping off. Half an interval is added
        ' away from zero and Fix and \ truncate toward zero, giving the nearest multiple. Example:
        ' interval 10, zm 2, ofs 5, num 33 gives (33-5)/2 = 14, then (19 \ 10) * 10 = 10, then
        ' 10*2+5 = 25 pixels.
        If FGridBool And ((sft And KEYALT) = 0) And modeG Then
            If num - ofsXY < 0 Then
                ' The half-interval is subtracted for negative values so that rounding stays
                ' symmetric about zero.
                new_f = (CLng(Fix((num - ofsXY) / zm - gridInterval / 2.0#)) \ gridInterval) * gridInterval
            Else
                new_f = (CLng(Fix((num - ofsXY) / zm + gridInterval / 2.0#)) \ gridInterval) * gridInterval
            End If
        Else
            new_f = (num - ofsXY) / zm
        End If
        ' Unless Shift is held, the value is clamped to minnum..maxnum in figure units before it
        ' is turned back into pixels.
        If (sft And KEYSHIFT) = 0 Then new_f = Min(Max(new_f, minnum), maxnum)
        ' CInt rounds to the nearest whole pixel, with halves going to the even value.
        Return CInt(new_f * zm + ofsXY)
    End Function
    ''' <summary>
    ''' This works like SnapToGrid on Singles and keeps the fractional pixel position instead of
    ''' rounding the result.
    ''' </summary>
    Private Function SnapToGridF(ByVal num As Single, ByVal sft As Byte, ByVal maxnum As Single, ByVal minnum As Single, ByVal modeG As Boolean, ByRef zm As Single, ByRef ofsXY As Integer) As Single
        Dim new_f As Single
        If FGridBool And ((sft And KEYALT) = 0) And modeG Then
            If num - ofsXY < 0 Then
                new_f = (CLng(Fix((num - ofsXY) / zm - gridInterval / 2.0#)) \ gridInterval) * gridInterval
            Else
                new_f = (CLng(Fix((num - ofsXY) / zm + gridInterval / 2.0#)) \ gridInterval) * gridInterval
            End If
        Else
            new_f = (num - ofsXY) / zm
        End If
        If (sft And KEYSHIFT) = 0 Then new_f = Min(Max(new_f, minnum), maxnum)
        Return new_f * zm + ofsXY
    End Function
    Private Function SnapToGridP(ByVal p_pic As Point, ByVal sft As Byte, ByVal modeG As Boolean, ByRef zm As Single, ByRef ofs As Point) As Point
        Dim new_pic As Point
        ' Both axes are limited to the canvas, 0 to Siz in figure units.
        new_pic.X = SnapToGrid(p_pic.X, sft, CInt(Siz.Width), 0, modeG, zm, ofs.X)
        new_pic.Y = SnapToGrid(p_pic.Y, sft, CInt(Siz.Height), 0, modeG, zm, ofs.Y)
        Return new_pic
    End Function
    Private Function SnapToGridP(ByVal p_pic As PointF, ByVal sft As Byte, ByVal modeG As Boolean, ByRef zm As Single, ByRef ofs As Point) As PointF
        Dim new_pic As PointF
        new_pic.X = SnapToGridF(p_pic.X, sft, Siz.Width, 0.0!, modeG, zm, ofs.X)
        new_pic.Y = SnapToGridF(p_pic.Y, sft, Siz.Height, 0.0!, modeG, zm, ofs.Y)
        Return new_pic
    End Function
    Private Function SnapToGridPO(ByVal p_pic As PointF, ByVal o As PointF, ByVal sft As Byte, ByVal modeG As Boolean, ByRef zm As Single) As PointF
        ' With offset 0 and bounds shifted by −o, the result is a displacement from o that keeps o
        ' + result inside the canvas.
        Return New PointF(SnapToGridF(p_pic.X, sft, Siz.Width - o.X, (-o.X), modeG, zm, 0), SnapToGridF(p_pic.Y, sft, Siz.Height - o.Y, (-o.Y), modeG, zm, 0))
    End Function
    Private Function SnapToGridPO(ByVal p_pic As PointF, ByVal o As PointF, ByVal u As PointF, ByVal v As PointF, ByVal ubool As Boolean, ByVal vbool As Boolean, ByVal sft As Byte, ByVal modeG As Boolean, ByRef zm As Single) As PointF
        Dim new_pic As PointF
        Dim wid_f As Single = AbsVector(u)
        Dim hei_f As Single = AbsVector(v)
        Dim new_csys As PointF

        ' The pixel displacement is divided by zoom, then MultiplyInverseVector expresses it in
        ' the basis of the u and v vectors, so snapping happens along the figure's own axes.
        new_pic = New PointF(p_pic.X / zm, p_pic.Y / zm)
        new_csys = MultiplyInverseVector(u, v, new_pic)
        If FGridBool And ((sft And KEYALT) = 0) And modeG Then
            If ubool Then
                If new_csys.X < 0.0! Then
                    new_csys.X = (CLng(Fix(new_csys.X - gridInterval / 2.0#)) \ gridInterval) * gridInterval
                Else
                    new_csys.X = (CLng(Fix(new_csys.X + gridInterval / 2.0#)) \ gridInterval) * gridInterval
                End If
            Else
                ' When snapping is on, an axis that is not allowed to move is forced to 0. When
                ' snapping is off, it keeps its value.
                new_csys.X = 0.0!
            End If
            If vbool Then
                If new_csys.Y < 0.0! Then
                    new_csys.Y = (CLng(Fix(new_csys.Y - gridInterval / 2.0#)) \ gridInterval) * gridInterval
                Else
                    new_csys.Y = (CLng(Fix(new_csys.Y + gridInterval / 2.0#)) \ gridInterval) * gridInterval
                End If
            Else
                new_csys.Y = 0.0!
            End If
        End If
        If ubool And vbool Then
            SetBound(new_csys, o, u, v)
        Else
            If ubool Then
                SetBound(new_csys.X, o, u)
            ElseIf vbool Then
                SetBound(new_csys.Y, o, v)
            End If
        End If
        ' The result stays in u/v coordinates times zoom and is not mapped back through u and v.
        new_pic = New PointF(new_csys.X * zm, new_csys.Y * zm)
        Return new_pic
    End Function

    Private Sub GetGrid()
        ' ComAct is set while the controls are filled, so the CheckedChanged handlers they fire
        ' return early in SetGridControl instead of writing the settings back.
        ComAct = True
        cheGridShow.Checked = SGridBool
        cheGridFit.Checked = FGridBool
        txtGridWidth.Text = gridInterval.ToString
        ComAct = False
    End Sub
    Private Sub SetGridControl()
        If ComAct Then Exit Sub
        ' The width is parsed with GetNumInt limited to MINDOTWIDTH..MAXDOTWIDTH. The settings are
        ' then saved with IniSetCustom and the figures redrawn.
        SetGrid(cheGridShow.Checked, cheGridFit.Checked, GetNumInt(txtGridWidth.Text, MINDOTWIDTH, MAXDOTWIDTH))
        IniSetCustom()
        DrawFig()
    End Sub
    Private Sub cheGrid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cheGridShow.CheckedChanged, cheGridFit.CheckedChanged
        Call SetGridControl()
    End Sub
    Private Sub txtGridWidth_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGridWidth.KeyDown
        ' A new width takes effect on Enter or when the box loses focus.
        If e.KeyCode = Keys.Enter Then Call SetGridControl()
    End Sub
    Private Sub txtGridWidth_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGridWidth.Leave
        Call SetGridControl()
    End Sub

    Private Sub SetSelMove(ByVal vis As Boolean, ByRef zm As Single, ByRef ofs As Point)
        Dim i As Integer
        Dim minX As Single
        Dim minY As Single
        Dim maxX As Single
        Dim maxY As Single
        If SelNum = 0 Then
            Exit Sub
        Else
            ' The bounding box takes the smallest S and largest E over the selected figures,
            ' starting from the first one.
            minX = Fig(Sel(0)).S.X
            minY = Fig(Sel(0)).S.Y
            maxX = Fig(Sel(0)).E.X
            maxY = Fig(Sel(0)).E.Y
            For i = 1 To SelNum - 1
                minX = Min(minX, Fig(Sel(i)).S.X)
                minY = Min(minY, Fig(Sel(i)).S.Y)
                maxX = Max(maxX, Fig(Sel(i)).E.X)
                maxY = Max(maxY, Fig(Sel(i)).E.Y)
            Next
            ' Figure units become pixels with the same × zoom + offset mapping that the drawing
            ' helpers use.
            moveStart_pic.X = minX * zm + ofs.X
            moveStart_pic.Y = minY * zm + ofs.Y
            moveEnd_pic.X = maxX * zm + ofs.X
            moveEnd_pic.Y = maxY * zm + ofs.Y
            shp.P1 = moveStart_pic
            shp.P2 = moveEnd_pic
            ' A box with no width or no height is shown as a dashed line rather than a dashed
            ' rectangle.
            If Abs(minX - maxX) < EPSILON Or Abs(minY - maxY) < EPSILON Then
                shp.ShapeStyle = clsShape.ESHAPEMODE.SHAPEMODEDASHEDLINE
            Else
                shp.ShapeStyle = clsShape.ESHAPEMODE.SHAPEMODEDASHEDRECTANGLE
            End If
            shp.Visible = vis
        End If
    End Sub

    Private Sub SetBound(ByRef p As PointF)
        ' While Shift is held, the point may leave the canvas. Otherwise it is clamped to 0..Siz
        ' in place through ByRef.
        If (shift And KEYSHIFT) = 0 Then
            p.X = Min(Max(p.X, 0.0!), Siz.Width)
            p.Y = Min(Max(p.Y, 0.0!), Siz.Height)
        End If
    End Sub

End Class
