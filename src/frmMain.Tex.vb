' Writes the drawing's figures as a LaTeX picture environment that uses tpic \special commands for
' lines, rectangles and ellipses and \put boxes for text, with coordinates in thousandths of an
' inch. SaveTex walks a working copy of the figure list, turning shapes tpic cannot draw directly
' into line figures, and calls GetSpecialLineString or GetSpecialCurveString for the stroke style.
' For text, SetTransRotate and SetTransRotateExpand reduce a figure's axis vectors to the rotate
' and scale values the \put line needs. ShowDialogSave and ShowDialogOpen wrap the file dialogs
' and leave the chosen path in fstrDlg when the user confirms.
Imports System.IO
Imports System.IO.Compression
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.Drawing.Printing
Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form



    Private Sub SaveTex(ByVal FStr As String)
        Dim o As Boolean, i As Integer, j As Integer, k As Integer
        ' efignum starts at the real figure count and grows as converted shapes append extra
        ' pieces, so the Do loop below also reaches those appended entries.
        Dim efignum As Integer = FigNum
        Dim Efig() As clsFigure
        ' Efig holds the same figure references as Fig, so entries in it are replaced rather than
        ' edited, which leaves the drawing itself unchanged.
        ReDim Efig(efignum - 1)
        For i = 0 To efignum - 1
            Efig(i) = Fig(i)
        Next i

        ' Exceptions raised while writing are caught inside the Using, so the writer is still
        ' disposed after the message box, and whatever was written before the failure stays in the
        ' file.
        Using FS As New StreamWriter(FStr, False, System.Text.Encoding.GetEncoding(FILEENCODING))
            Try
                FS.WriteLine("% requires ""\usepackage{graphicx}""")
                ' With a unit length of 0.001in, each number below is a point value multiplied by
                ' POINTTOMILINCH to give thousandths of an inch.
                FS.WriteLine("\setlength{\unitlength}{0.001in}")
                ' The size is one point larger than Siz on each axis, and the origin is moved down
                ' by the full height because text y values are written negated below, so the
                ' drawing sits in the negative y range.
                FS.WriteLine("\begin{picture}(" & ((Siz.Width + 1.0F) * POINTTOMILINCH).ToString("0.###") & "," & ((Siz.Height + 1.0F) * POINTTOMILINCH).ToString("0.###") & ")(0," & -CDbl(((Siz.Height + 1.0F) * POINTTOMILINCH).ToString("0.###")) & ")")

                i = 0
                Do While i < efignum
                    ' Entries past the original count are temporary clones, and o marks them to be
                    ' released after they are written.
                    o = i >= FigNum
                    Select Case Efig(i).FKind
                        Case clsFigure.EFKIND.FELLIPSE
                            ' Only a closed, transformed or non-solid ellipse is split; a plain
                            ' open solid arc stays as an ar special.
                            If (Efig(i).Closed Or Efig(i).IsTransFormed Or Efig(i).Dot <> clsFigure.LINEKIND.SOLID) Then
                                Dim Jfig() As clsFigure = Fig(i).MakeLineFigure()
                                ' A transformed or non-solid ellipse is replaced by its first line
                                ' piece; otherwise the ellipse itself is kept and only the pieces
                                ' after the first are appended.
                                If Efig(i).IsTransFormed Or Efig(i).Dot <> clsFigure.LINEKIND.SOLID Then
                                    Efig(i) = Jfig(0).Clone()
                                    o = True
                                End If
                                ' The new upper bound gives room for Jfig.Length - 1 extra
                                ' entries; with efignum 5 and three pieces, the bound becomes 6
                                ' and slots 5 and 6 take Jfig(1) and Jfig(2).
                                ReDim Preserve Efig(efignum + Jfig.Length - 2)
                                For j = 1 To Jfig.Length - 1
                                    Efig(efignum + j - 1) = Jfig(j).Clone()
                                Next j
                                efignum += Jfig.Length - 1
                                For j = 0 To Jfig.Length - 1
                                    Jfig(j) = Nothing
                                Next j
                            End If
                        Case clsFigure.EFKIND.FRECTANGLE
                            ' A rectangle with rounding on both axes is always replaced by line
                            ' pieces, because the rectangle branch below only draws straight
                            ' corners.
                            If (Efig(i).RoundRate.X >= EPSILON And Efig(i).RoundRate.Y >= EPSILON) Then
                                Dim Jfig() As clsFigure = Fig(i).MakeLineFigure()
                                Efig(i) = Jfig(0).Clone()
                                o = True
                                ReDim Preserve Efig(efignum + Jfig.Length - 2)
                                For j = 1 To Jfig.Length - 1
                                    Efig(efignum + j - 1) = Jfig(j).Clone()
                                Next j
                                efignum += Jfig.Length - 1
                                For j = 0 To Jfig.Length - 1
                                    Jfig(j) = Nothing
                                Next j
                            End If
                    End Select
                    Select Case Efig(i).FKind
                        ' Each figure is preceded by a TeX comment line with its four-digit index
                        ' in the working list.
                        Case clsFigure.EFKIND.FLINE : FS.WriteLine("% " & i.ToString("0000") & " : Line")
                        Case clsFigure.EFKIND.FRECTANGLE : FS.WriteLine("% " & i.ToString("0000") & " : Rectangle")
                        Case clsFigure.EFKIND.FELLIPSE : FS.WriteLine("% " & i.ToString("0000") & " : Ellipse")
                        Case clsFigure.EFKIND.FWORD : FS.WriteLine("% " & i.ToString("0000") & " : String")
                    End Select
                    Select Case Efig(i).FKind
                        Case clsFigure.EFKIND.FLINE, clsFigure.EFKIND.FRECTANGLE, clsFigure.EFKIND.FELLIPSE
                            ' The pn special sets the pen width for the path that follows.
                            FS.WriteLine("\special{pn " & (Efig(i).LWidth * POINTTOMILINCH).ToString("0.###") & "}%")
                    End Select
                    Select Case Efig(i).FKind
                        Case clsFigure.EFKIND.FLINE
                            For j = 0 To Efig(i).PNum - 1
                                FS.WriteLine("\special{pa " & (Efig(i).P(j).X * POINTTOMILINCH).ToString("0.###") & " " & (Efig(i).P(j).Y * POINTTOMILINCH).ToString("0.###") & "}%")
                            Next j
                            ' Repeating the first point closes the outline, because the path is
                            ' otherwise left open.
                            If Efig(i).Closed Then
                                FS.WriteLine("\special{pa " & (Efig(i).P(0).X * POINTTOMILINCH).ToString("0.###") & " " & (Efig(i).P(0).Y * POINTTOMILINCH).ToString("0.###") & "}%")
                            End If

                            If (Efig(i).Curved) Then
                                If (Efig(i).Filled) Then
                                    ' The shade is one minus the fill color's brightness, so white
                                    ' gives 0 and black gives 1.
                                    FS.WriteLine("\special{sh " & (1.0F - System.Drawing.ColorTranslator.FromWin32(Efig(i).FColor).GetBrightness()).ToString("0.###") & "}%")
                                    If (Efig(i).Stroked) Then
                                        FS.WriteLine("\special{" & GetSpecialCurveString(Efig(i)) & "}%")
                                    Else
                                        ' For a filled, unstroked shape, ip fills the pending path
                                        ' without drawing its outline.
                                        FS.WriteLine("\special{ip}%")
                                    End If
                                Else
                                    FS.WriteLine("\special{" & GetSpecialCurveString(Efig(i)) & "}%")
                                End If
                            Else
                                If (Efig(i).Filled) Then
                                    FS.WriteLine("\special{sh " & (1.0F - System.Drawing.ColorTranslator.FromWin32(Efig(i).FColor).GetBrightness()).ToString("0.###") & "}%")
                                    If (Efig(i).Stroked) Then
                                        FS.WriteLine("\special{" & GetSpecialLineString(Efig(i)) & "}%")
                                    Else
                                        FS.WriteLine("\special{ip}%")
                                    End If
                                Else
                                    FS.WriteLine("\special{" & GetSpecialLineString(Efig(i)) & "}%")
                                End If
                            End If

                            Dim arrowpoint() As PointF
                            For j = 0 To 1
                                ' Bit 1 of Arrow selects one end and bit 2 the other; j > 0 tells
                                ' GetArrow which end to build.
                                If (Efig(i).Arrow And CLng(2 ^ j)) > 0 Then
                                    arrowpoint = GetArrow(Efig(i).P, Efig(i).PNum, Efig(i).LWidth, (j > 0))
                                    ' An arrowhead is written only when GetArrow returns exactly
                                    ' three points, which are drawn as their own path in the
                                    ' figure's line style.
                                    If (arrowpoint.Length = 3) Then
                                        For k = 0 To 2
                                            FS.WriteLine("\special{pa " & (arrowpoint(k).X * POINTTOMILINCH).ToString("0.###") & " " & (arrowpoint(k).Y * POINTTOMILINCH).ToString("0.###") & "}%")
                                        Next k
                                        FS.WriteLine("\special{" & GetSpecialLineString(Efig(i)) & "}%")
                                    End If
                                End If
                            Next j
                        Case clsFigure.EFKIND.FRECTANGLE
                            ' The corners are O, O+U, O+U+V and O+V, and the path returns to O to
                            ' close it, so a rectangle given by skewed edge vectors still comes
                            ' out as a parallelogram.
                            FS.WriteLine("\special{pa " & (Efig(i).O.X * POINTTOMILINCH).ToString("0.###") & " " & (Efig(i).O.Y * POINTTOMILINCH).ToString("0.###") & "}%")
                            FS.WriteLine("\special{pa " & ((Efig(i).O.X + Efig(i).U.X) * POINTTOMILINCH).ToString("0.###") & " " & ((Efig(i).O.Y + Efig(i).U.Y) * POINTTOMILINCH).ToString("0.###") & "}%")
                            FS.WriteLine("\special{pa " & ((Efig(i).O.X + Efig(i).U.X + Efig(i).V.X) * POINTTOMILINCH).ToString("0.###") & " " & ((Efig(i).O.Y + Efig(i).U.Y + Efig(i).V.Y) * POINTTOMILINCH).ToString("0.###") & "}%")
                            FS.WriteLine("\special{pa " & ((Efig(i).O.X + Efig(i).V.X) * POINTTOMILINCH).ToString("0.###") & " " & ((Efig(i).O.Y + Efig(i).V.Y) * POINTTOMILINCH).ToString("0.###") & "}%")
                            FS.WriteLine("\special{pa " & (Efig(i).O.X * POINTTOMILINCH).ToString("0.###") & " " & (Efig(i).O.Y * POINTTOMILINCH).ToString("0.###") & "}%")
                            If (Efig(i).Filled) Then
                                FS.WriteLine("\special{sh " & (1.0F - System.Drawing.ColorTranslator.FromWin32(Efig(i).FColor).GetBrightness()).ToString("0.###") & "}%")
                                If (Efig(i).Stroked) Then
                                    FS.WriteLine("\special{" & GetSpecialLineString(Efig(i)) & "}%")
                                Else
                                    FS.WriteLine("\special{ip}%")
                                End If
                            Else
                                FS.WriteLine("\special{" & GetSpecialLineString(Efig(i)) & "}%")
                            End If
                        Case clsFigure.EFKIND.FELLIPSE
                            ' The ellipse center is O plus half of U+V, and the radii are half the
                            ' lengths of U and V.
                            Dim us As Single = AbsVector(Efig(i).U)
                            Dim vs As Single = AbsVector(Efig(i).V)
                            If (Efig(i).Filled) Then
                                FS.WriteLine("\special{sh " & (1.0F - System.Drawing.ColorTranslator.FromWin32(Efig(i).FColor).GetBrightness()).ToString("0.###") & "}%")
                                If (Efig(i).Stroked) Then
                                    ' Angles are mirrored as 360 minus the value, with start and
                                    ' end swapped to keep the arc increasing; AngleS 0 and AngleE
                                    ' 90 are written as about 4.712 to 6.283 radians.
                                    FS.WriteLine("\special{ar " & ((Efig(i).O.X + (Efig(i).U.X + Efig(i).V.X) / 2.0F) * POINTTOMILINCH).ToString("0.###") & " " & ((Efig(i).O.Y + (Efig(i).U.Y + Efig(i).V.Y) / 2.0F) * POINTTOMILINCH).ToString("0.###") & " " & (us * POINTTOMILINCH / 2.0F).ToString("0.###") & " " & (vs * POINTTOMILINCH / 2.0F).ToString("0.###") & " " & DegToRad(360.0F - Efig(i).AngleE).ToString("0.###") & " " & DegToRad(360.0F - Efig(i).AngleS).ToString("0.###") & "}%")
                                Else
                                    FS.WriteLine("\special{ia " & ((Efig(i).O.X + (Efig(i).U.X + Efig(i).V.X) / 2.0F) * POINTTOMILINCH).ToString("0.###") & " " & ((Efig(i).O.Y + (Efig(i).U.Y + Efig(i).V.Y) / 2.0F) * POINTTOMILINCH).ToString("0.###") & " " & (us * POINTTOMILINCH / 2.0F).ToString("0.###") & " " & (vs * POINTTOMILINCH / 2.0F).ToString("0.###") & " " & DegToRad(360.0F - Efig(i).AngleE).ToString("0.###") & " " & DegToRad(360.0F - Efig(i).AngleS).ToString("0.###") & "}%")
                                End If
                            Else
                                FS.WriteLine("\special{ar " & ((Efig(i).O.X + (Efig(i).U.X + Efig(i).V.X) / 2.0F) * POINTTOMILINCH).ToString("0.###") & " " & ((Efig(i).O.Y + (Efig(i).U.Y + Efig(i).V.Y) / 2.0F) * POINTTOMILINCH).ToString("0.###") & " " & (us * POINTTOMILINCH / 2.0F).ToString("0.###") & " " & (vs * POINTTOMILINCH / 2.0F).ToString("0.###") & " " & DegToRad(360.0F - Efig(i).AngleE).ToString("0.###") & " " & DegToRad(360.0F - Efig(i).AngleS).ToString("0.###") & "}%")
                            End If
                        Case clsFigure.EFKIND.FWORD
                            Dim tatestr As String = ""
                            ' rsize scales the text relative to DEFFONTSIZETEX, so a font at that
                            ' size gets scale 1.
                            Dim rsize As Single = (Efig(i).FontSize) / DEFFONTSIZETEX
                            Dim us As Single = AbsVector(Efig(i).U)
                            Dim vs As Single = AbsVector(Efig(i).V)
                            Select Case (Efig(i).FontKind)
                                ' The vertical font kinds get a \tate prefix inside the box.
                                Case clsPSFont.EFONT.Ryumin_V, clsPSFont.EFONT.Gothic_V
                                    tatestr = "\tate "
                            End Select
                            ' The rotate and scale form is used only when the text is transformed
                            ' or its zoom differs from 1 by EPSILON or more; otherwise a plain
                            ' scaled box is placed at O.
                            If Efig(i).IsTransFormed Or Math.Abs(Efig(i).Zoom.X - 1.0F) >= EPSILON Or Math.Abs(Efig(i).Zoom.Y - 1.0F) >= EPSILON Then
                                Dim rearr() As Single = {}
                                If (Efig(i).IsSloped) Then
                                    ' U and V are scaled to unit length and then multiplied by the
                                    ' zoom, so only direction and zoom reach the decomposition,
                                    ' and the font size enters separately through rsize.
                                    SetTransRotateExpand(New PointF(Efig(i).Zoom.X * Efig(i).U.X / us, Efig(i).Zoom.X * Efig(i).U.Y / us), New PointF(Efig(i).Zoom.Y * Efig(i).V.X / vs, Efig(i).Zoom.Y * Efig(i).V.Y / vs), rearr)
                                    ' A sloped frame is built from the inside out: scale, rotate
                                    ' -45, stretch x by rearr(2), then rotate by rearr(3).
                                    FS.WriteLine("\put(" & (Efig(i).S.X * POINTTOMILINCH).ToString("0.###") & ",-" & (Efig(i).S.Y * POINTTOMILINCH).ToString("0.###") & "){\makebox(0,0)[lt]{" & tatestr & "\rotatebox{" & (rearr(3)).ToString("0.###") & "}{\scalebox{" & (rearr(2)).ToString("0.###") & "}[1]{\rotatebox{-45}{\scalebox{" & (rearr(0) * rsize).ToString("0.###") & "}[" & (rearr(1) * rsize).ToString("0.###") & "]{" & Efig(i).TStr & "}}}}}}%")
                                Else
                                    SetTransRotate(New PointF(Efig(i).Zoom.X * Efig(i).U.X / us, Efig(i).Zoom.X * Efig(i).U.Y / us), New PointF(Efig(i).Zoom.Y * Efig(i).V.X / vs, Efig(i).Zoom.Y * Efig(i).V.Y / vs), rearr)
                                    FS.WriteLine("\put(" & (Efig(i).S.X * POINTTOMILINCH).ToString("0.###") & ",-" & (Efig(i).S.Y * POINTTOMILINCH).ToString("0.###") & "){\makebox(0,0)[lt]{" & tatestr & "\rotatebox{" & (rearr(2)).ToString("0.###") & "}{\scalebox{" & (rearr(0) * rsize).ToString("0.###") & "}[" & (rearr(1) * rsize).ToString("0.###") & "]{" & Efig(i).TStr & "}}}}%")
                                End If
                            Else
                                FS.WriteLine("\put(" & (Efig(i).O.X * POINTTOMILINCH).ToString("0.###") & ",-" & (Efig(i).O.Y * POINTTOMILINCH).ToString("0.###") & "){\makebox(0,0)[lt]{" & tatestr & "\scalebox{" & rsize.ToString("0.###") & "}{" & Efig(i).TStr & "}}}%")
                            End If
                    End Select
                    ' Releasing a temporary clone here leaves original Fig entries untouched,
                    ' because non-temporary slots still point at them.
                    If o Then Efig(i) = Nothing
                    i += 1
                Loop
                FS.WriteLine("\end{picture}")
            Catch ex As Exception
                ' Write errors are shown to the user rather than passed to the caller.
                MessageBox.Show("ファイルを保存できません。" & vbCrLf & ex.Message, TOOL_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Splits a skewed frame into scale, rotate, stretch and rotate. With cosine c between u and v,
    ''' rearr(0) is s1·√(1+c), rearr(1) is s2·√(1+c), and rearr(2) is tan of half the angle, signed
    ''' by the cross product. For u=(1,0) and v=(0,1) with a positive cross product, the result is
    ''' 1, 1, 1, 45, which composes to the identity.
    ''' </summary>
    Private Sub SetTransRotateExpand(ByVal u As PointF, ByVal v As PointF, ByRef rearr() As Single)
        Dim s1 As Single = AbsVector(u)
        Dim s2 As Single = AbsVector(v)
        Dim a As Single = InnerProduct(u, v)
        Dim z As Single = OuterProductZ(u, v)
        ReDim rearr(3)
        rearr(0) = s1 * Math.Sqrt(1.0F + a / (s1 * s2))
        rearr(1) = s2 * Math.Sqrt(1.0F + a / (s1 * s2))
        rearr(2) = Math.Sqrt((s1 * s2 - a) / (s1 * s2 + a)) * Math.Sign(z)
        ' The u direction is negated because screen y points down while \rotatebox turns
        ' counterclockwise, and the 90 minus atan(rearr(2)) term undoes the skew stretch.
        rearr(3) = -RadToDeg(Math.Atan2(u.Y, u.X)) + 90.0F - RadToDeg(Math.Atan(rearr(2)))
    End Sub

    ''' <summary>
    ''' For a frame without skew, rearr(0) and rearr(1) are the axis lengths, and a negative cross
    ''' product makes the y scale negative to mirror the text.
    ''' </summary>
    Private Sub SetTransRotate(ByVal u As PointF, ByVal v As PointF, ByRef rearr() As Single)
        ReDim rearr(2)
        rearr(0) = AbsVector(u)
        rearr(1) = AbsVector(v) * Math.Sign(OuterProductZ(u, v))
        ' u=(0,1) has an atan2 of 90 degrees, so the text is rotated by -90.
        rearr(2) = -RadToDeg(Math.Atan2(u.Y, u.X))
    End Sub

    ''' <summary>
    ''' Returns the tpic command that strokes the pending path: fp for solid and dotted, da for
    ''' dashed and dt for dash-dot, with the step converted from points to inches.
    ''' </summary>
    Private Function GetSpecialLineString(ByRef ifig As clsFigure) As String
        Dim a As String = ""
        Select Case (ifig.Dot)
            Case clsFigure.LINEKIND.DOT, clsFigure.LINEKIND.SOLID
                a = "fp"
            Case clsFigure.LINEKIND.DASH
                a = "da " & (4.0F * POINTTOMILINCH / 1000.0F).ToString("0.###")
            Case clsFigure.LINEKIND.DASHDOT
                a = "dt " & (2.0F * POINTTOMILINCH / 1000.0F).ToString("0.###")
        End Select
        Return (a)
    End Function

    ''' <summary>
    ''' Like GetSpecialLineString, but for spline paths: sp 0 is solid, a positive value dashed and
    ''' a negative value dotted.
    ''' </summary>
    Private Function GetSpecialCurveString(ByRef ifig As clsFigure) As String
        Dim a As String = ""
        Select Case (ifig.Dot)
            Case clsFigure.LINEKIND.DOT, clsFigure.LINEKIND.SOLID
                a = "sp 0"
            Case clsFigure.LINEKIND.DASH
                a = "sp " & (4.0F * POINTTOMILINCH / 1000.0F).ToString("0.###")
            Case clsFigure.LINEKIND.DASHDOT
                a = "sp -" & (2.0F * POINTTOMILINCH / 1000.0F).ToString("0.###")
        End Select
        Return (a)
    End Function

    ''' <summary>
    ''' fstrDlg is set only on OK, so callers must check the result before reading it.
    ''' </summary>
    Private Function ShowDialogSave(ByVal filter As String, ByVal filterindex As Integer, ByVal idir As String, ByVal fn As String, ByVal title As String) As DialogResult
        Using SvFDlg As New SaveFileDialog()
            SvFDlg.InitialDirectory = idir
            SvFDlg.FileName = fn
            SvFDlg.Filter = filter
            SvFDlg.FilterIndex = filterindex
            SvFDlg.ShowHelp = True
            SvFDlg.Title = title

            Dim r As DialogResult = SvFDlg.ShowDialog(Me)
            If (r = Windows.Forms.DialogResult.OK) Then
                fstrDlg = SvFDlg.FileName
            End If
            Return r
        End Using
    End Function

    ''' <summary>
    ''' import only changes the dialog title; the chosen path goes to fstrDlg exactly as in
    ''' ShowDialogSave.
    ''' </summary>
    Private Function ShowDialogOpen(ByVal filter As String, ByVal idir As String, ByVal fn As String, ByVal import As Boolean) As DialogResult
        Using OpFDlg As New OpenFileDialog()
            OpFDlg.InitialDirectory = idir
            OpFDlg.FileName = fn
            OpFDlg.Filter = filter
            OpFDlg.ShowHelp = True
            If import Then
                OpFDlg.Title = "ファイルを取り込む"
            Else
                OpFDlg.Title = "ファイルを開く"
            End If

            Dim r As DialogResult = OpFDlg.ShowDialog(Me)
            If (r = Windows.Forms.DialogResult.OK) Then
                fstrDlg = OpFDlg.FileName
            End If
            Return r
        End Using
    End Function
End Class
