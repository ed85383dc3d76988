' Builds a rectangle in the O, U, V frame, optionally with rounded corners, with the corner
' rounding held as its one stored point and read through RoundRate. MakeLineFigure turns it into a
' single closed line figure.
Option Strict On
Option Explicit On

Public Class clsFigRectangle
    Inherits clsFigure

    Public Overrides Function MakeLineFigure() As drawork.clsFigure()
        Dim d As Single
        Dim de As Single
        Dim w As Single
        Dim h As Single
        Dim pp As System.Drawing.PointF
        Dim rp As System.Drawing.PointF
        Dim fig As clsFigLine

        fig = Me.CloneToLine

        w = drawork.mdlMain.AbsVector(Me.U)
        h = drawork.mdlMain.AbsVector(Me.V)

        fig.PNum = 0
        fig.P = Nothing

        ' If either rate is below EPSILON the corners stay square, and the four points run O, O +
        ' U, O + U + V, O + V.
        If Me.RoundRate.X < EPSILON Or Me.RoundRate.Y < EPSILON Then
            fig.AddFigPoint(fig.O)
            fig.AddFigPoint(New PointF(fig.O.X + fig.U.X, fig.O.Y + fig.U.Y))
            fig.AddFigPoint(New PointF(fig.O.X + fig.U.X + fig.V.X, fig.O.Y + fig.U.Y + fig.V.Y))
            fig.AddFigPoint(New PointF(fig.O.X + fig.V.X, fig.O.Y + fig.V.Y))
        Else
            ' Otherwise each quarter i traces 90 degrees around a corner center pp, built from (1
            ' - rate) times the half size. With w 100 and RoundRate.X 0.2, that center sits 40
            ' across from Center and the arc's radius is 10.
            For i As Integer = 0 To 3
                d = i * 90
                de = (i + 1) * 90
                Select Case i
                    Case 0
                        pp = mdlMain.MultiplyVector(Me.U, Me.V, New PointF((1 - Me.RoundRate.X) * w / 2, -(1 - Me.RoundRate.Y) * h / 2))
                    Case 1
                        pp = mdlMain.MultiplyVector(Me.U, Me.V, New PointF(-(1 - Me.RoundRate.X) * w / 2, -(1 - Me.RoundRate.Y) * h / 2))
                    Case 2
                        pp = mdlMain.MultiplyVector(Me.U, Me.V, New PointF(-(1 - Me.RoundRate.X) * w / 2, (1 - Me.RoundRate.Y) * h / 2))
                    Case 3
                        pp = mdlMain.MultiplyVector(Me.U, Me.V, New PointF((1 - Me.RoundRate.X) * w / 2, (1 - Me.RoundRate.Y) * h / 2))
                End Select
                ' Both ends of each quarter are sampled, giving 17 points per quarter and 68 in
                ' all. The straight sides are the joins between one quarter's last point and the
                ' next quarter's first.
                For dr As Single = d To de Step 5.625F
                    rp = mdlMain.MultiplyVector(Me.U, Me.V, New PointF(CSng(Math.Cos(drawork.mdlMain.DegToRad(dr)) * Me.RoundRate.X * w / 2), CSng(-Math.Sin(drawork.mdlMain.DegToRad(dr)) * Me.RoundRate.Y * h / 2)))
                    fig.AddFigPoint(Me.Center.X + pp.X + rp.X, Me.Center.Y + pp.Y + rp.Y)
                Next dr
            Next i
        End If
        fig.Closed = True

        Dim result(0) As clsFigLine
        result(0) = fig
        Return result
    End Function
    Public Overrides Property RoundRate() As System.Drawing.PointF
        Get
            RoundRate = Me.P(P_R_ROUNDRATE)
        End Get
        Set(ByVal value As System.Drawing.PointF)
            Me.P(P_R_ROUNDRATE) = value
        End Set
    End Property

    Public Sub New()
        ReDim P(PNUM_RECTANGLE - 1)
    End Sub

    Public Const PNUM_RECTANGLE As Integer = 1
    Private Const P_R_ROUNDRATE As Integer = 0

End Class
