' Writes the figures of the drawing to an Encapsulated PostScript file. A prolog first defines a
' dictionary of PostScript procedures for line style, colour, paths, ellipses, rounded rectangles
' and text. The figure loop then pushes operands for each figure and calls the matching procedure,
' so the order of the values written here must match the order in which each procedure pops them.
' A first pass over the figures decides whether the text procedures and the optional font names
' are emitted. Y values are flipped against Siz.Height because PostScript measures from the bottom
' edge.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.IO

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region "EPS保存"
	' EPS形式保存
	Private Sub SaveEps(ByVal FStr As String)
		Dim i As Integer
		Dim j, k As Integer
		Dim Ed As PointF()
		Dim DR As Integer
		Dim BR As SizeF
		Dim DW() As TWord
		Dim Fm() As Single
		Dim wordStart As PointF
		Dim us As Single
		Dim vs As Single
		Dim hasWord As Boolean
		Dim useExtFont As Boolean
		Dim useJpFont As Boolean
		Dim drawMode As Integer

		' Pre-scan: the text resources are written only if a word figure exists, and font names
		' 13–38 only if some word figure can reach them.
		For i = 0 To FigNum - 1
			If Fig(i).FKind = clsFigure.EFKIND.FWORD Then
				hasWord = True
				Select Case Fig(i).FontKind
					' The range test relies on the enum values from AvantGarde_B to
					' ZapfChancery_MI being contiguous.
					Case clsPSFont.EFONT.AvantGarde_B To clsPSFont.EFONT.ZapfChancery_MI, clsPSFont.EFONT.ZapfDingbats
						useExtFont = True
					Case clsPSFont.EFONT.Ryumin_H, clsPSFont.EFONT.Ryumin_V, clsPSFont.EFONT.Gothic_H, clsPSFont.EFONT.Gothic_V
						useJpFont = True
				End Select
				' Command text can contain Japanese pieces (see the CheckJapanese branch below),
				' so the Japanese font names must be defined for it as well.
				If Fig(i).UseCommand Then
					useJpFont = True
				End If
			End If
		Next
		' False overwrites any existing file, and text written in parentheses is encoded with
		' FILEENCODING.
		Dim WR As New StreamWriter(FStr, False, System.Text.Encoding.GetEncoding(FILEENCODING))
		Try
			'プロローグ
			WR.WriteLine("%!PS-Adobe-3.0 EPSF-3.0")
			' CInt rounds to the nearest integer, so a width of 400.6 gives a box edge of 401.
			WR.WriteLine("%%BoundingBox: 0 0 " & CInt(Siz.Width).ToString & " " & CInt(Siz.Height).ToString)
			WR.WriteLine("%%Pages: 1")
			WR.WriteLine("%%EndComments")
			WR.WriteLine("%%BeginProlog")
			WR.WriteLine("%%BeginResource:")
			' figdict holds both the procedures and the variables they create with def, such as
			' PFill, Close, X1 and Cm.
			WR.WriteLine("/figdict 120 dict def")
			WR.WriteLine("figdict begin")
			' 線種
			WR.WriteLine("/SetLine") : WR.WriteLine("{ setlinecap setlinewidth 0 setdash } def")
			' 色
			WR.WriteLine("/SetColor")
			' Takes R G B in the range 0–255; each "3 -1 roll" lifts the deepest value to the top
			' and divides it, so after three rounds the stack is r/255 g/255 b/255 in the original
			' order.
			WR.WriteLine("{ 3 -1 roll 255 div 3 -1 roll 255 div 3 -1 roll 255 div setrgbcolor } def")
			' 座標変換
			WR.WriteLine("/TransFig") : WR.WriteLine("{ rotate scale } def")
			' The operands are consumed from the top, so the values written last act first:
			' TransFig with a b c rotates by c and then scales by a b.
			WR.WriteLine("/TransFigS") : WR.WriteLine("{ rotate scale rotate scale } def")
			' 図形
			WR.WriteLine("/DrawFig") : WR.WriteLine("{ PFill 2 ge { PFill 3 eq { SetColor gsave fill grestore SetColor stroke } { SetColor fill } ifelse } { PFill 1 eq { SetColor stroke } { stroke } ifelse } ifelse } def")
			' 折れ線
			WR.WriteLine("/DrawLine") : WR.WriteLine("{ gsave newpath /PFill exch def /Close exch def 3 1 roll moveto { lineto } repeat Close 1 eq { closepath } if DrawFig grestore } def")
			' 曲線
			WR.WriteLine("/DrawCurve") : WR.WriteLine("{ gsave newpath /PFill exch def /Close exch def 3 1 roll moveto Close add { curveto } repeat Close 1 eq { closepath } if DrawFig grestore } def")
			' 楕円
			WR.WriteLine("/InitEllipse") : WR.WriteLine("{ gsave newpath /PFill exch def /Close exch def /Cm matrix currentmatrix def 6 2 roll /V1 exch def /U1 exch def /Y1 exch def /X1 exch def X1 Y1 translate } def")
			' InitEllipse leaves the start and end angles on the stack under "0 0 R1"; "5 -2 roll"
			' moves them on top for arc. Scaling by X1/R1 and Y1/R1 turns a circle into the
			' ellipse: with us 100 and vs 50, R1 is 37.5 and the scale is 1.333 by 0.667. Filled
			' or closed arcs start at the centre, giving a pie. Cm setmatrix undoes the scale
			' before the stroke, so the line width is not distorted.
			WR.WriteLine("/DrawEllipse") : WR.WriteLine("{ /X1 U1 abs 2 div def /Y1 V1 abs 2 div def /R1 X1 Y1 add 2 div def X1 R1 div Y1 R1 div scale PFill 2 ge Close 1 eq or { 0 0 moveto } if 0 0 R1 5 -2 roll arc PFill 2 ge Close 1 eq or { closepath } if Cm setmatrix DrawFig grestore } def")
			' 四角
			WR.WriteLine("/DrawRectangle") : WR.WriteLine("{ gsave newpath /PFill exch def /VY exch def /VX exch def /UY exch def /UX exch def /Y1 exch def /X1 exch def X1 Y1 moveto UX UY rlineto VX VY rlineto UX neg UY neg rlineto closepath DrawFig grestore } def")
			' 丸み付き四角
			WR.WriteLine("/InitRoundedRectangle") : WR.WriteLine("{ gsave newpath /PFill exch def /Cm matrix currentmatrix def /VE exch def /UE exch def /V1 exch def /U1 exch def /Y1 exch def /X1 exch def X1 Y1 translate } def")
			WR.WriteLine("/DrawRoundedRectangle")
			' Corner half-radii are U1·UE/2 and V1·VE/2, evened into one circle of radius R1. XL
			' and YL are the arc centres in scaled space: with 100 by 60 and rates 0.2, X1 is 10,
			' Y1 is 6, R1 is 8, XS is 1.25 and XL is (50−10)/1.25 = 32.
			WR.WriteLine("{ /X1 U1 abs UE mul 2 div def /Y1 V1 abs VE mul 2 div def /R1 X1 Y1 add 2 div def /XS X1 R1 div def /YS Y1 R1 div def XS YS scale /XL U1 2 div X1 sub XS div def /YL V1 2 div Y1 sub YS div def ")
			WR.WriteLine("XL YL R1 0 90 arc XL neg YL R1 90 180 arc XL neg YL neg R1 180 270 arc XL YL neg R1 270 360 arc closepath Cm setmatrix DrawFig grestore } def")
			WR.WriteLine("end") : WR.WriteLine("%%EndResource")
			If hasWord Then
				' Only drawMode = 2 applies a colour to text, taking the fill colour from under the
				' position. The translate makes the offsets of later pieces relative to the first.
				WR.WriteLine("%%BeginResource:") : WR.WriteLine("figdict begin") : WR.WriteLine("/InitString") : WR.WriteLine("{ gsave 2 eq { 5 2 roll SetColor } if moveto currentpoint translate } def")
				' InitStringMul only moves the current point; after InitString's translate, the
				' offsets it receives are relative to the first piece.
				WR.WriteLine("/InitStringMul") : WR.WriteLine("{ moveto } def") : WR.WriteLine("/EndString") : WR.WriteLine("{ grestore } def")
				' 文字列
				WR.WriteLine("/PrintString") : WR.WriteLine("{ 3 -1 roll findfont 3 -1 roll scalefont setfont show } def")
				' フォント
				WR.WriteLine("/Font00 /Courier def") : WR.WriteLine("/Font01 /Courier-Bold def") : WR.WriteLine("/Font02 /Courier-Oblique def") : WR.WriteLine("/Font03 /Courier-BoldOblique def")
				WR.WriteLine("/Font04 /Helvetica def") : WR.WriteLine("/Font05 /Helvetica-Bold def") : WR.WriteLine("/Font06 /Helvetica-Oblique def") : WR.WriteLine("/Font07 /Helvetica-BoldOblique def")
				WR.WriteLine("/Font08 /Times-Roman def") : WR.WriteLine("/Font09 /Times-Bold def") : WR.WriteLine("/Font10 /Times-Italic def") : WR.WriteLine("/Font11 /Times-BoldItalic def")
				' Text lines build the name "Font" & CInt(Kind).ToString("00"), so these numbers
				' must line up with the integer values of clsPSFont.EFONT. Names 00–12 are always
				' defined.
				WR.WriteLine("/Font12 /Symbol def")
				If useExtFont Then
					WR.WriteLine("/Font13 /AvantGarde-Book def") : WR.WriteLine("/Font14 /AvantGarde-Demi def") : WR.WriteLine("/Font15 /AvantGarde-BookOblique def") : WR.WriteLine("/Font16 /AvantGarde-DemiOblique def")
					WR.WriteLine("/Font17 /Bookman-Light def") : WR.WriteLine("/Font18 /Bookman-Demi def") : WR.WriteLine("/Font19 /Bookman-LightItalic def") : WR.WriteLine("/Font20 /Bookman-DemiItalic def")
					WR.WriteLine("/Font21 /Helvetica-Narrow def") : WR.WriteLine("/Font22 /Helvetica-NarrowBold def") : WR.WriteLine("/Font23 /Helvetica-NarrowOblique def") : WR.WriteLine("/Font24 /Helvetica-NarrowBoldOblique def")
					WR.WriteLine("/Font25 /NewCenturySchlbk-Roman def") : WR.WriteLine("/Font26 /NewCenturySchlbk-Bold def") : WR.WriteLine("/Font27 /NewCenturySchlbk-Italic def") : WR.WriteLine("/Font28 /NewCenturySchlbk-BoldItalic def")
					WR.WriteLine("/Font29 /Palatino-Roman def") : WR.WriteLine("/Font30 /Palatino-Bold def") : WR.WriteLine("/Font31 /Palatino-Italic def") : WR.WriteLine("/Font32 /Palatino-BoldItalic def")
					WR.WriteLine("/Font33 /ZapfChancery-MediumItalic def") : WR.WriteLine("/Font34 /ZapfDingbats def")
				End If
				If useJpFont Then
					WR.WriteLine("/Font35 /Ryumin-Light-90ms-RKSJ-H def") : WR.WriteLine("/Font36 /Ryumin-Light-90ms-RKSJ-V def") : WR.WriteLine("/Font37 /GothicBBB-Medium-90ms-RKSJ-H def") : WR.WriteLine("/Font38 /GothicBBB-Medium-90ms-RKSJ-V def")
				End If
				WR.WriteLine("end") : WR.WriteLine("%%EndResource")
			End If

			WR.WriteLine("%%EndProlog")
			' The gsave and figdict begin opened here are closed in the same order by the trailer
			' lines at the end.
			WR.WriteLine("%%Page: 1 1") : WR.WriteLine("gsave") : WR.WriteLine("figdict begin")

			'Figure
			WR.WriteLine("")
			WR.WriteLine("% Begin Figure Data")
			WR.WriteLine("")
			' Each figure is preceded by a PostScript comment with its index padded to four
			' digits, e.g. figure 7 gives "% 0007 : Line".
			For i = 0 To FigNum - 1
				Select Case Fig(i).FKind
					Case clsFigure.EFKIND.FLINE
						WR.WriteLine("% " & i.ToString("0000") & " : Line")
					Case clsFigure.EFKIND.FRECTANGLE
						WR.WriteLine("% " & i.ToString("0000") & " : Rectangle")
					Case clsFigure.EFKIND.FELLIPSE
						WR.WriteLine("% " & i.ToString("0000") & " : Ellipse")
					Case clsFigure.EFKIND.FWORD
						WR.WriteLine("% " & i.ToString("0000") & " : String")
				End Select
				Select Case Fig(i).FKind
					Case clsFigure.EFKIND.FLINE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE
						' SetLine pops the cap, then the width, then applies the dash array. DOT
						' uses zero-length dashes with round caps (cap 1), so each dot is a round
						' cap spaced twice the width apart.
						Select Case Fig(i).Dot
							Case clsFigure.LINEKIND.SOLID
								WR.WriteLine("[] " & Fig(i).LWidth.ToString("0.###") & " 0")
							Case clsFigure.LINEKIND.DASH
								' Dash lengths scale with the line width, so a dashed line of
								' width 2 gives [8 2] 2 0.
								WR.WriteLine("[" & (4 * Fig(i).LWidth).ToString("0.###") & " " & (1 * Fig(i).LWidth).ToString("0.###") & "] " & Fig(i).LWidth.ToString("0.###") & " 0")
							Case clsFigure.LINEKIND.DOT
								WR.WriteLine("[0 " & (2 * Fig(i).LWidth).ToString("0.###") & "] " & Fig(i).LWidth.ToString("0.###") & " 1")
							Case clsFigure.LINEKIND.DASHDOT
								WR.WriteLine("[" & (10 * Fig(i).LWidth).ToString("0.###") & " " & (1 * Fig(i).LWidth).ToString("0.###") & " " & (1 * Fig(i).LWidth).ToString("0.###") & " " & (1 * Fig(i).LWidth).ToString("0.###") & "] " & Fig(i).LWidth.ToString("0.###") & " 0")
						End Select
						WR.WriteLine("SetLine")
				End Select
				Select Case Fig(i).FKind
					Case clsFigure.EFKIND.FLINE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE, clsFigure.EFKIND.FWORD
						If Fig(i).Filled Then
							If Fig(i).Stroked Then
								' Colours are packed with red in the low byte: &H0080FF gives 255
								' 128 0. The stroke colour is pushed first so that it lies under
								' the fill colour; DrawFig mode 3 fills with the top colour and
								' then strokes with the one beneath.
								WR.WriteLine((Fig(i).SColor Mod &H100).ToString & " " & ((Fig(i).SColor Mod &H10000) \ &H100).ToString & " " & (Fig(i).SColor \ &H10000).ToString)
								WR.WriteLine((Fig(i).FColor Mod &H100).ToString & " " & ((Fig(i).FColor Mod &H10000) \ &H100).ToString & " " & (Fig(i).FColor \ &H10000).ToString)
								' drawMode selects the DrawFig mode: 0 strokes in the current colour, 1
								' strokes, 2 fills, 3 fills and then strokes.
								drawMode = 3
							Else
								WR.WriteLine((Fig(i).FColor Mod &H100).ToString & " " & ((Fig(i).FColor Mod &H10000) \ &H100).ToString & " " & (Fig(i).FColor \ &H10000).ToString)
								drawMode = 2
							End If
						Else
							If Fig(i).Stroked Then
								WR.WriteLine((Fig(i).SColor Mod &H100).ToString & " " & ((Fig(i).SColor Mod &H10000) \ &H100).ToString & " " & (Fig(i).SColor \ &H10000).ToString)
								drawMode = 1
							Else
								drawMode = 0
							End If
						End If
				End Select
				Select Case Fig(i).FKind
					Case clsFigure.EFKIND.FLINE
						If Fig(i).Curved Then
							' DrawCurve moves to the last point pushed and pops each curveto from
							' the top. Triplets are therefore written as (j+2, j+1, j) with the
							' final point last, and the curve is traced from its end back to its
							' start. The count written after them is PNum−1, which DrawCurve
							' raises by one for a closed figure. That count has to agree with the
							' number of triplets written.
							Ed = CurveToBezier(Fig(i).P, Fig(i).Closed)
							If Not Ed Is Nothing Then
								For j = 0 To Ed.Length - 4 Step 3
									WR.WriteLine(Ed(j + 2).X.ToString("0.###") & " " & (Siz.Height - Ed(j + 2).Y).ToString("0.###") & " " & Ed(j + 1).X.ToString("0.###") & " " & (Siz.Height - Ed(j + 1).Y).ToString("0.###") & " " & Ed(j).X.ToString("0.###") & " " & (Siz.Height - Ed(j).Y).ToString("0.###"))
								Next

								WR.WriteLine(Ed(Ed.Length - 1).X.ToString("0.###") & " " & (Siz.Height - Ed(Ed.Length - 1).Y).ToString("0.###"))
							End If
							WR.WriteLine((Fig(i).PNum - 1).ToString & " " & IIf(Fig(i).Closed, "1", "0") & " " & drawMode.ToString)
							WR.WriteLine("DrawCurve")
						Else
							' Points are written in order, but DrawLine moves to the last one and
							' then lineto pops the earlier points, so the path runs backwards. The
							' rendered shape is the same.
							For j = 0 To Fig(i).PNum - 1
								WR.WriteLine(Fig(i).P(j).X.ToString("0.###") & " " & (Siz.Height - Fig(i).P(j).Y).ToString("0.###"))
							Next

							WR.WriteLine((Fig(i).PNum - 1).ToString & " " & IIf(Fig(i).Closed, "1", "0") & " " & drawMode.ToString)
							WR.WriteLine("DrawLine")
						End If
						' Bit value 1 of Arrow gives an arrowhead with k = 0, and bit value 2
						' gives one with k = 1; GetArrow receives k > 0 to tell the two apart. An
						' arrowhead is used only when GetArrow returns exactly three points.
						For k = 0 To 1
							If Fig(i).Arrow And 2 ^ k Then
								Ed = GetArrow(Fig(i).P, Fig(i).PNum, Fig(i).LWidth, k > 0)
								If Ed.Length = 3 Then
									If Fig(i).Stroked Then
										WR.WriteLine((Fig(i).SColor Mod &H100).ToString & " " & ((Fig(i).SColor Mod &H10000) \ &H100).ToString & " " & (Fig(i).SColor \ &H10000).ToString)
										drawMode = 1
									Else
										drawMode = 0
									End If
									WR.WriteLine(Ed(0).X.ToString("0.###") & " " & (Siz.Height - Ed(0).Y).ToString("0.###") & " " & Ed(1).X.ToString("0.###") & " " & (Siz.Height - Ed(1).Y).ToString("0.###") & " " & Ed(2).X.ToString("0.###") & " " & (Siz.Height - Ed(2).Y).ToString("0.###"))
									' Arrowheads are an open two-segment polyline whose drawMode
									' is only 0 or 1, so they are stroked and never filled.
									' drawMode is recomputed for the next figure in any case.
									WR.WriteLine("2 0 " & drawMode.ToString)
									WR.WriteLine("DrawLine")
								End If
							End If
						Next

					Case clsFigure.EFKIND.FRECTANGLE
						' A plain rectangle is used when either rounding rate is below EPSILON.
						' Its O is flipped as a point, but U and V are only negated because
						' DrawRectangle uses them as relative rlineto steps.
						If Fig(i).RoundRate.X < EPSILON Or Fig(i).RoundRate.Y < EPSILON Then
							WR.WriteLine(Fig(i).O.X.ToString("0.###") & " " & (Siz.Height - Fig(i).O.Y).ToString("0.###") & " " & Fig(i).U.X.ToString("0.###") & " " & (-Fig(i).U.Y).ToString("0.###") & " " & Fig(i).V.X.ToString("0.###") & " " & (-Fig(i).V.Y).ToString("0.###") & " " & drawMode.ToString)
							WR.WriteLine("DrawRectangle")
						Else
							' The rounded rectangle and the ellipse are both placed at their
							' centre, O + (U+V)/2, with the edge lengths as size. The orientation
							' is applied separately by TransFig or TransFigS using the unit
							' vectors of U and V.
							us = AbsVector(Fig(i).U)
							vs = AbsVector(Fig(i).V)
							WR.WriteLine((Fig(i).O.X + (Fig(i).U.X + Fig(i).V.X) / 2).ToString("0.###") & " " & (Siz.Height - Fig(i).O.Y - (Fig(i).U.Y + Fig(i).V.Y) / 2).ToString("0.###") & " " & us.ToString("0.###") & " " & vs.ToString("0.###"))
							WR.WriteLine(Fig(i).RoundRate.X.ToString("0.###") & " " & Fig(i).RoundRate.Y.ToString("0.###") & " " & drawMode.ToString)
							WR.WriteLine("InitRoundedRectangle")
							If Fig(i).IsTransFormed Then
								' Fm starts empty and is filled by SetTransRotate or
								' SetTransRotateExpand; the values written must come after Init…
								' and before Draw… so that they act on the translated origin.
								ReDim Fm(-1)
								If Fig(i).IsSloped Then
									SetTransRotateExpand(New PointF(Fig(i).U.X / us, Fig(i).U.Y / us), New PointF(Fig(i).V.X / vs, Fig(i).V.Y / vs), Fm)
									' For the operands Fm0 Fm1 −45 Fm2 1 Fm3, TransFigS rotates by
									' Fm3, scales x by Fm2, rotates by −45 and finally scales by
									' Fm0 and Fm1.
									WR.WriteLine(Fm(0).ToString("0.###") & " " & Fm(1).ToString("0.###") & " -45 " & Fm(2).ToString("0.###") & " 1 " & Fm(3).ToString("0.###"))
									WR.WriteLine("TransFigS")
								Else
									SetTransRotate(New PointF(Fig(i).U.X / us, Fig(i).U.Y / us), New PointF(Fig(i).V.X / vs, Fig(i).V.Y / vs), Fm)
									WR.WriteLine(Fm(0).ToString("0.###") & " " & Fm(1).ToString("0.###") & " " & Fm(2).ToString("0.###"))
									WR.WriteLine("TransFig")
								End If
							End If
							WR.WriteLine("DrawRoundedRectangle")
						End If
					Case clsFigure.EFKIND.FELLIPSE
						us = AbsVector(Fig(i).U)
						vs = AbsVector(Fig(i).V)
						WR.WriteLine((Fig(i).O.X + (Fig(i).U.X + Fig(i).V.X) / 2).ToString("0.###") & " " & (Siz.Height - Fig(i).O.Y - (Fig(i).U.Y + Fig(i).V.Y) / 2).ToString("0.###") & " " & us.ToString("0.###") & " " & vs.ToString("0.###"))
						WR.WriteLine(Fig(i).AngleS.ToString("0.###") & " " & Fig(i).AngleE.ToString("0.###") & " " & IIf(Fig(i).Closed, "1", "0") & " " & drawMode.ToString)
						WR.WriteLine("InitEllipse")
						If Fig(i).IsTransFormed Then
							ReDim Fm(-1)
							If Fig(i).IsSloped Then
								SetTransRotateExpand(New PointF(Fig(i).U.X / us, Fig(i).U.Y / us), New PointF(Fig(i).V.X / vs, Fig(i).V.Y / vs), Fm)
								WR.WriteLine(Fm(0).ToString("0.###") & " " & Fm(1).ToString("0.###") & " -45 " & Fm(2).ToString("0.###") & " 1 " & Fm(3).ToString("0.###"))
								WR.WriteLine("TransFigS")
							Else
								SetTransRotate(New PointF(Fig(i).U.X / us, Fig(i).U.Y / us), New PointF(Fig(i).V.X / vs, Fig(i).V.Y / vs), Fm)
								WR.WriteLine(Fm(0).ToString("0.###") & " " & Fm(1).ToString("0.###") & " " & Fm(2).ToString("0.###"))
								WR.WriteLine("TransFig")
							End If
						End If
						WR.WriteLine("DrawEllipse")
					Case clsFigure.EFKIND.FWORD
						' GetWordData splits TStr into DR pieces with offsets, baselines, sizes
						' and font kinds, and returns the overall box BR. The Graphics of
						' pctMain.Image is used only for this measurement and is released by
						' Using.
						ReDim DW(-1)
						us = AbsVector(Fig(i).U)
						vs = AbsVector(Fig(i).V)
						Using g = Graphics.FromImage(pctMain.Image)
							GetWordData(g, DW, DR, BR, Fig(i).TStr, Fig(i).O, Fig(i).FontKind, Fig(i).FontSize, Fig(i).UseCommand)
						End Using
						Select Case Fig(i).FontKind
							Case clsPSFont.EFONT.Ryumin_V, clsPSFont.EFONT.Gothic_V
								' Vertical Japanese text starts half the box width along U, other
								' text at the first piece's baseline along V, both scaled by Zoom.
								wordStart = New PointF(Fig(i).O.X + Fig(i).Zoom.X * BR.Width * Fig(i).U.X / us / 2.0!, Fig(i).O.Y + Fig(i).Zoom.X * BR.Width * Fig(i).U.Y / us / 2.0!)
							Case Else
								wordStart = New PointF(Fig(i).O.X + Fig(i).Zoom.Y * (DW(0).Ofs.Y + DW(0).BL) * Fig(i).V.X / vs, Fig(i).O.Y + Fig(i).Zoom.Y * (DW(0).Ofs.Y + DW(0).BL) * Fig(i).V.Y / vs)
						End Select
						' Only the first piece opens the gsave, sets the origin and the optional
						' transform; the later pieces are placed relative to it. Their y offset is
						' the baseline difference reversed, so a piece whose Ofs.Y+BL is 20 under
						' a first piece at 12 gets −8, which puts it 8 units lower.
						For j = 0 To DR - 1
							If j = 0 Then
								WR.WriteLine((wordStart.X).ToString("0.###") & " " & (Siz.Height - wordStart.Y).ToString("0.###") & " " & drawMode.ToString)
								WR.WriteLine("InitString")
								' A zoom that differs from 1 also needs a transform; it is folded
								' into the length of the unit vectors passed on.
								If Fig(i).IsTransFormed Or Abs(Fig(i).Zoom.X - 1.0!) >= EPSILON Or Abs(Fig(i).Zoom.Y - 1.0!) >= EPSILON Then
									ReDim Fm(-1)
									If Fig(i).IsSloped Then
										SetTransRotateExpand(New PointF(Fig(i).Zoom.X * Fig(i).U.X / us, Fig(i).Zoom.X * Fig(i).U.Y / us), New PointF(Fig(i).Zoom.Y * Fig(i).V.X / vs, Fig(i).Zoom.Y * Fig(i).V.Y / vs), Fm)
										WR.WriteLine(Fm(0).ToString("0.###") & " " & Fm(1).ToString("0.###") & " -45 " & Fm(2).ToString("0.###") & " 1 " & Fm(3).ToString("0.###"))
										WR.WriteLine("TransFigS")
									Else
										SetTransRotate(New PointF(Fig(i).Zoom.X * Fig(i).U.X / us, Fig(i).Zoom.X * Fig(i).U.Y / us), New PointF(Fig(i).Zoom.Y * Fig(i).V.X / vs, Fig(i).Zoom.Y * Fig(i).V.Y / vs), Fm)
										WR.WriteLine(Fm(0).ToString("0.###") & " " & Fm(1).ToString("0.###") & " " & Fm(2).ToString("0.###"))
										WR.WriteLine("TransFig")
									End If
								End If
							Else
								WR.WriteLine((DW(j).Ofs.X + DW(j).Rect.X - DW(0).Ofs.X - DW(0).Rect.X).ToString("0.###") & " " & (DW(0).Ofs.Y + DW(0).BL - DW(j).Ofs.Y - DW(j).BL).ToString("0.###"))
								WR.WriteLine("InitStringMul")
							End If
							' With commands, each piece chooses its own encoding: Japanese pieces
							' go out as hex strings, and the others are escaped with the Symbol
							' flag set for that font. Without commands, the figure's font kind
							' alone decides.
							If Fig(i).UseCommand Then
								If clsSym.CheckJapanese(DW(j).Str) Then
									WR.WriteLine("Font" & CInt(DW(j).Kind).ToString("00") & " " & DW(j).Siz.ToString("0.###") & " <" & GetStrCode(DW(j).Str) & ">")
								Else
									WR.WriteLine("Font" & CInt(DW(j).Kind).ToString("00") & " " & DW(j).Siz.ToString("0.###") & " (" & ChangeEpsStringCommand(DW(j).Str, DW(j).Kind = clsPSFont.EFONT.Symbol) & ")")
								End If
							Else
								Select Case Fig(i).FontKind
									Case clsPSFont.EFONT.Ryumin_H, clsPSFont.EFONT.Ryumin_V, clsPSFont.EFONT.Gothic_H, clsPSFont.EFONT.Gothic_V
										WR.WriteLine("Font" & CInt(DW(j).Kind).ToString("00") & " " & DW(j).Siz.ToString("0.###") & " <" & GetStrCode(DW(j).Str) & ">")
									Case Else
										WR.WriteLine("Font" & CInt(DW(j).Kind).ToString("00") & " " & DW(j).Siz.ToString("0.###") & " (" & ChangeEpsStringCommand(DW(j).Str) & ")")
								End Select
							End If
							' PrintString pulls the font name up from under the size and the
							' string, then finds it, scales it and shows the string.
							WR.WriteLine("PrintString")
						Next

						' This closes the gsave of InitString and so discards the translate, the
						' transform and the text colour before the next figure.
						WR.WriteLine("EndString")

				End Select
				Select Case Fig(i).FKind
					Case clsFigure.EFKIND.FLINE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE, clsFigure.EFKIND.FWORD
						WR.WriteLine("")
				End Select
			Next

			WR.WriteLine("% End Figure Data")
			' The end, grestore and showpage pair up with the page setup written before the figure
			' loop.
			WR.WriteLine("") : WR.WriteLine("end") : WR.WriteLine("grestore") : WR.WriteLine("showpage") : WR.WriteLine("%%Trailer") : WR.WriteLine("%%EOF")
		Catch excpt As System.Exception
			MessageBox.Show("ファイルを保存できません。" & ControlChars.CrLf & excpt.Message, TOOL_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
		Finally
			' Dispose flushes and closes the file after an error as well, so whatever had been
			' written by then stays on disk.
			If Not WR Is Nothing Then
				WR.Dispose()
			End If
		End Try
	End Sub
#End Region
End Class
