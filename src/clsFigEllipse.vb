' Models an elliptical arc or pie in the frame given by O, U and V, with its start and end angles
' in degrees held as the X and Y of one stored point. GetEllipseRect finds the part of the full
' ellipse's box that the arc and its center cover, and CheckFigArea maps that part into the frame.
' GetFigRegionPath builds a GDI+ pie in a w by h box and transforms it into the frame.
' MakeLineFigure samples the curve every 5.625 degrees into one or two line figures.
Option Strict On
Option Explicit On

Public Class clsFigEllipse
    Inherits clsFigure

    '---- 内部関数

    Private Function GetEllipseRect(ByVal pp As System.Drawing.PointF, ByVal sa As Single, ByVal ea As Single) As RectangleF
        Dim lpp As System.Drawing.PointF
        Dim mp As System.Drawing.PointF
        Dim sx As Single
        Dim ex As Single
        Dim R As System.Drawing.SizeF

        ' Offsets are taken from the box center mp. Y uses the negated sine because the box grows
        ' downward while 90 degrees is its top edge.
        mp.X = pp.X / 2
        mp.Y = pp.Y / 2

        sx = CSng(Math.Cos(mdlMain.DegToRad(sa)) * mp.X)
        ex = CSng(Math.Cos(mdlMain.DegToRad(ea)) * mp.X)

        ' An extreme inside the arc reaches the box edge. Otherwise the edge is the outer end
        ' point, and the min or max with 0 always keeps the center inside the box.
        If mdlMain.CheckAngleIn(sa, ea, 180) Then
            lpp.X = 0
        Else
            lpp.X = mp.X + Math.Min(Math.Min(sx, ex), 0)
        End If
        If mdlMain.CheckAngleIn(sa, ea, 0) Then
            R.Width = pp.X - lpp.X
        Else
            R.Width = mp.X + Math.Max(Math.Max(sx, ex), 0) - lpp.X
        End If

        sx = CSng(-Math.Sin(mdlMain.DegToRad(sa)) * mp.Y)
        ex = CSng(-Math.Sin(mdlMain.DegToRad(ea)) * mp.Y)

        If mdlMain.CheckAngleIn(sa, ea, 90) Then
            lpp.Y = 0
        Else
            lpp.Y = mp.Y + Math.Min(Math.Min(sx, ex), 0)
        End If
        If mdlMain.CheckAngleIn(sa, ea, 270) Then
            R.Height = pp.Y - lpp.Y
        Else
            R.Height = mp.Y + Math.Max(Math.Max(sx, ex), 0) - lpp.Y
        End If

        ' With w 100, h 50, sa 0 and ea 90, if CheckAngleIn counts 0 and 90 inside and 180 and 270
        ' outside, this gives X 50, Y 0, width 50 and height 25.
        GetEllipseRect = New RectangleF(lpp, R)
    End Function

    '---- Override
    Public Sub New()
        ReDim P(PNUM_ELLIPSE - 1)
    End Sub


    Public Overrides Function MakeLineFigure() As drawork.clsFigure()
        Dim fig As clsFigLine
        Dim pp As System.Drawing.PointF
        Dim w As Single
        Dim h As Single
        Dim sa As Single
        Dim ea As Single
        Dim ds As Single
        Dim de As Single
        Dim d As Single

        fig = Me.CloneToLine

        sa = Me.AngleS
        ea = Me.AngleE
        w = drawork.mdlMain.AbsVector(Me.U)
        h = drawork.mdlMain.AbsVector(Me.V)

        fig.PNum = 0
        fig.P = Nothing
        fig.Curved = True

        Dim sweep As Single

        ' Differing angles with zero sweep, such as 0 and 360, mean a full turn. Otherwise both go
        ' into 0 to 360 and ea is lifted past sa, so 300 and 30 become 300 and 390.
        sweep = ((ea - sa + 720) Mod 360)
        If Math.Abs(sa - ea) >= EPSILON _
        And Math.Abs(sweep) < EPSILON Then
            sa = 0
            ea = 360
        Else
            sa = (sa + 360) Mod 360
            ea = (ea + 360) Mod 360
            If ea < sa Then ea = ea + 360
        End If

        ' ds is the first 5.625 multiple above sa and de the last below ea. With sa 10 and
        ' ea 100 these are 11.25 and 95.625, and the exact end points are added around them.
        ds = sa + 5.625F - (sa Mod 5.625F)
        de = ea - (ea Mod 5.625F)
        ' When ea is a multiple, such as 90, de drops to 84.375 so that the end step below adds
        ' that point only once. ds likewise skips an sa that is a multiple.
        If de = ea Then de = ea - 5.625F

        pp = mdlMain.MultiplyVector(Me.U, Me.V, New PointF(CSng(Math.Cos(drawork.mdlMain.DegToRad(sa)) * w / 2), CSng(-Math.Sin(drawork.mdlMain.DegToRad(sa)) * h / 2)))
        fig.AddFigPoint(Me.Center.X + pp.X, Me.Center.Y + pp.Y)
        For d = ds To de Step 5.625F
            pp = mdlMain.MultiplyVector(Me.U, Me.V, New PointF(CSng(Math.Cos(drawork.mdlMain.DegToRad(d)) * w / 2), CSng(-Math.Sin(drawork.mdlMain.DegToRad(d)) * h / 2)))
            fig.AddFigPoint(Me.Center.X + pp.X, Me.Center.Y + pp.Y)
        Next d
        ' A full turn is closed rather than given a separate end point, unless it is a pie's arc.
        If Math.Abs(ea - sa - 360) < EPSILON And Not Me.Closed Then
            fig.Closed = True
        Else
            pp = mdlMain.MultiplyVector(Me.U, Me.V, New PointF(CSng(Math.Cos(drawork.mdlMain.DegToRad(ea)) * w / 2), CSng(-Math.Sin(drawork.mdlMain.DegToRad(ea)) * h / 2)))
            fig.AddFigPoint(Me.Center.X + pp.X, Me.Center.Y + pp.Y)
        End If

        ' A pie becomes two open figures: the arc, and a start-center-end polyline for the radii.
        If Me.Closed Then
            Dim fig2 As clsFigLine
            fig2 = Me.CloneToLine
            fig2.PNum = 0
            fig2.P = Nothing
            fig.Closed = False
            fig2.Closed = False
            fig2.AddFigPoint(fig.P(0))
            fig2.AddFigPoint(Me.Center)
            fig2.AddFigPoint(fig.P(fig.PNum - 1))
            Dim result(1) As clsFigLine
            result(0) = fig
            result(1) = fig2
            Return result
        Else
            Dim result(0) As clsFigLine
            result(0) = fig
            Return result
        End If
    End Function
    ''' <summary>
    ''' The local box's X and Y advance from O along unit U and unit V, and its width and height
    ''' become lengths along those directions, so the area keeps the ellipse's rotation.
    ''' </summary>
    Public Overrides Sub CheckFigArea()
        Dim w As Single
        Dim h As Single
        Dim rp As System.Drawing.RectangleF

        w = drawork.mdlMain.AbsVector(Me.U)
        h = drawork.mdlMain.AbsVector(Me.V)

        rp = Me.GetEllipseRect(New PointF(w, h), Me.AngleS, Me.AngleE)
        SetOUVArea( _
          New PointF(Me.O.X + rp.X * Me.U.X / w + rp.Y * Me.V.X / h, _
          Me.O.Y + rp.X * Me.U.Y / w + rp.Y * Me.V.Y / h), _
          New PointF(rp.Width * Me.U.X / w, rp.Width * Me.U.Y / w), _
          New PointF(rp.Height * Me.V.X / h, rp.Height * Me.V.Y / h))
    End Sub
    Public Overrides Function GetFigRegionPath() As System.Drawing.Drawing2D.GraphicsPath
        Dim w As Single
        Dim h As Single
        Dim sa As Single
        Dim ea As Single
        Dim sx As Single
        Dim ex As Single
        Dim sweep As Single
        Dim figPath As New System.Drawing.Drawing2D.GraphicsPath

        figPath.FillMode = Drawing2D.FillMode.Winding

        sa = Me.AngleS
        ea = Me.AngleE
        w = drawork.mdlMain.AbsVector(Me.U)
        h = drawork.mdlMain.AbsVector(Me.V)

        ' Equal angles give an empty path.
        If Math.Abs(sa - ea) < EPSILON Then
            Return figPath
        End If
        ' AddPie takes angles as true directions on the ellipse, so each stored angle is converted
        ' with atan2. With w 200, h 100 and sa 45 this gives about 26.6 degrees.
        sx = drawork.mdlMain.RadToDeg(CSng(Math.Atan2(Math.Sin(drawork.mdlMain.DegToRad(sa)) * h, Math.Cos(drawork.mdlMain.DegToRad(sa)) * w)))
        ex = drawork.mdlMain.RadToDeg(CSng(Math.Atan2(Math.Sin(drawork.mdlMain.DegToRad(ea)) * h, Math.Cos(drawork.mdlMain.DegToRad(ea)) * w)))

        ' GDI+ angles turn clockwise, so the pie starts at 360 - ex and sweeps to sx. An sx of 0
        ' and an ex of 90 give start 270 and sweep 90, the upper-right quarter.
        sweep = ((ex - sx + 720) Mod 360)
        If Math.Abs(sweep) < EPSILON Then sweep = 360
        If Math.Abs(sweep - 360) < EPSILON Then
            figPath.AddEllipse(0, 0, w, h)
        Else
            figPath.AddPie(0, 0, w, h, 360 - ex, sweep)
        End If

        Dim mt As System.Drawing.Drawing2D.Matrix
        ' The matrix sends the box corner (w, 0) to O + U and (0, h) to O + V, and it is disposed
        ' even if Transform throws.
        mt = New Drawing2D.Matrix(Me.U.X / w, Me.U.Y / w, Me.V.X / h, Me.V.Y / h, Me.O.X, Me.O.Y)
        Try
            figPath.Transform(mt)
        Finally
            If Not mt Is Nothing Then mt.Dispose()
        End Try

        Return figPath
    End Function
    Public Overrides Property AngleS() As Single
        Get
            AngleS = Me.P(P_E_CANGLE).X
        End Get
        Set(ByVal value As Single)
            Me.P(P_E_CANGLE).X = value
        End Set
    End Property
    Public Overrides Property AngleE() As Single
        Get
            AngleE = Me.P(P_E_CANGLE).Y
        End Get
        Set(ByVal value As Single)
            Me.P(P_E_CANGLE).Y = value
        End Set
    End Property

    Public Const PNUM_ELLIPSE As Integer = 1
    Private Const P_E_CANGLE As Integer = 0


End Class
