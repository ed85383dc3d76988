Option Strict On
Option Explicit On

Public Class clsFigLine
    Inherits clsFigure


    ''' <summary>
    ''' Winding fill makes self-crossing outlines fill fully. Curved points go through a cardinal
    ''' spline, and closed ones get a joining segment.
    ''' </summary>
    Public Overrides Function GetFigRegionPath() As System.Drawing.Drawing2D.GraphicsPath
        Dim figPath As New System.Drawing.Drawing2D.GraphicsPath

        figPath.FillMode = Drawing2D.FillMode.Winding
        If Me.Curved Then
            If Me.Closed Then
                figPath.AddClosedCurve(Me.P)
            Else
                figPath.AddCurve(Me.P)
            End If
        Else
            If Me.Closed Then
                figPath.AddPolygon(Me.P)
            Else
                figPath.AddLines(Me.P)
            End If
        End If

        Return figPath
    End Function
    ''' <summary>
    ''' Hit test in picture pixels: figure coordinates are scaled by zm and shifted by ofs. A closed
    ''' line tests only the S-to-E box of its points.
    ''' </summary>
    Public Overrides Function InFigRectangle(ByVal x_pic As Integer, ByVal y_pic As Integer, ByRef zm As Single, ByRef ofs As System.Drawing.Point) As Boolean
        Dim result As Boolean = False

        If Me.Closed Then
            If x_pic >= Me.S.X * zm + ofs.X _
              And x_pic <= Me.E.X * zm + ofs.X _
              And y_pic >= Me.S.Y * zm + ofs.Y _
              And y_pic <= Me.E.Y * zm + ofs.Y Then
                result = True
            End If
        Else
            For i As Integer = 0 To Me.PNum - 2
                ' This 15 is in figure units, while the SELSPACE margins below are picture pixels,
                ' so which segments count as near-vertical does not change with zoom.
                If Math.Abs(Me.P(i).X - Me.P(i + 1).X) < 15 Then
                    If x_pic >= Math.Min(Me.P(i).X, Me.P(i + 1).X) * zm + ofs.X - SELSPACE _
                      And x_pic <= Math.Max(Me.P(i).X, Me.P(i + 1).X) * zm + ofs.X + SELSPACE _
                      And Math.Sign(y_pic - (Me.P(i).Y * zm + ofs.Y)) * Math.Sign(y_pic - (Me.P(i + 1).Y * zm + ofs.Y)) <= 0 Then
                        result = True
                    End If
                End If
                If Math.Abs(Me.P(i).Y - Me.P(i + 1).Y) < 15 Then
                    If Math.Sign(x_pic - (Me.P(i).X * zm + ofs.X)) * Math.Sign(x_pic - (Me.P(i + 1).X * zm + ofs.X)) <= 0 _
                      And y_pic >= Math.Min(Me.P(i).Y, Me.P(i + 1).Y) * zm + ofs.Y - SELSPACE _
                      And y_pic <= Math.Max(Me.P(i).Y, Me.P(i + 1).Y) * zm + ofs.Y + SELSPACE Then
                        result = True
                    End If
                End If
                ' Any point inside a segment's bounding box counts, so a diagonal segment matches
                ' its whole box, not only points near the line.
                If Math.Sign(x_pic - (Me.P(i).X * zm + ofs.X)) * Math.Sign(x_pic - (Me.P(i + 1).X * zm + ofs.X)) <= 0 _
                  And Math.Sign(y_pic - (Me.P(i).Y * zm + ofs.Y)) * Math.Sign(y_pic - (Me.P(i + 1).Y * zm + ofs.Y)) <= 0 Then
                    result = True
                End If
            Next i
        End If

        InFigRectangle = result
    End Function

    ''' <summary>
    ''' A line's box is that of its points, so S and E follow the points a polyline gains or
    ''' moves.
    ''' </summary>
    Public Overrides Sub CheckFigArea()
        If Me.PNum = 0 Then Exit Sub
        Me.S = Me.P(0) : Me.E = Me.P(0)
        For i As Integer = 1 To Me.PNum - 1
            Me.S = New PointF(Math.Min(Me.S.X, Me.P(i).X), Math.Min(Me.S.Y, Me.P(i).Y))
            Me.E = New PointF(Math.Max(Me.E.X, Me.P(i).X), Math.Max(Me.E.Y, Me.P(i).Y))
        Next i
    End Sub

    Public Overrides Property Closed() As Boolean
        Get
            ' A figure with two or fewer points never reads as closed, even with bit 32 set in
            ' FStyle.
            Closed = (Me.FStyle And STYLE_CLOSE) > 0 And Me.PNum > 2
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.FStyle = Me.FStyle Or STYLE_CLOSE
            Else
                Me.FStyle = Me.FStyle And Not STYLE_CLOSE
            End If
        End Set
    End Property
End Class
