' Holds a function-plot figure's settings in three stored points: the center in the first, the
' domain's start and end as the X and Y of the second, and the scale in the third.
Option Strict On
Option Explicit On

Public Class clsFigFunc
    Inherits clsFigure

    Public Sub New()
        ReDim P(PNUM_FUNC - 1)
    End Sub

    ''' <summary>
    ''' Returns Nothing instead of an array, so this figure yields no line figures.
    ''' </summary>
    Public Overrides Function MakeLineFigure() As drawork.clsFigure()
        Return Nothing
    End Function

    Public Const PNUM_FUNC As Integer = 3
    Private Const P_F_CENTER As Integer = 0
    Private Const P_F_DOMAIN As Integer = 1
    Private Const P_F_ZOOM As Integer = 2


    Public Overrides Property FuncCenter() As System.Drawing.PointF
        Get
            FuncCenter = Me.P(P_F_CENTER)
        End Get
        Set(ByVal value As System.Drawing.PointF)
            Me.P(P_F_CENTER) = value
        End Set
    End Property
    ''' <summary>
    ''' DomainS and DomainE share one point, so setting either one leaves the other unchanged.
    ''' </summary>
    Public Overrides Property DomainS() As Single
        Get
            DomainS = Me.P(P_F_DOMAIN).X
        End Get
        Set(ByVal value As Single)
            Me.P(P_F_DOMAIN).X = value
        End Set
    End Property
    Public Overrides Property DomainE() As Single
        Get
            DomainE = Me.P(P_F_DOMAIN).Y
        End Get
        Set(ByVal value As Single)
            Me.P(P_F_DOMAIN).Y = value
        End Set
    End Property
    Public Overrides Property Scale() As System.Drawing.PointF
        Get
            Scale = Me.P(P_F_ZOOM)
        End Get
        Set(ByVal value As System.Drawing.PointF)
            Me.P(P_F_ZOOM) = value
        End Set
    End Property
End Class
