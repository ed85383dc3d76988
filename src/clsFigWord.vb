' Text figure that keeps its font size and font kind in P(0).X and P(0).Y and its zoom in P(1),
' overriding the base accessors. CheckFigArea computes the bounds and GetFigRegionPath builds the
' hit region, and both scale U by Zoom.X and V by Zoom.Y, so the text's area grows with the zoom
' that the base TransformFigPoint adjusts on the extend modes.
Imports System.Drawing.Drawing2D

Public Class clsFigWord
    Inherits clsFigure  '文字列図形を表す図形クラス

    Public Const PNUM_WORD As Integer = 2
    Private Const P_W_SIZEKIND As Integer = 0
    Private Const P_W_ZOOM As Integer = 1
    '書体やサイズ、オーナーとの最低行間は TextManage に依存している

    '何故かデフォルトコンストラクタがINHERITされないので…。 2023/6/13
    Public Sub New()
        MyBase.New
        ' P needs these two slots before any font or zoom property is used; PNum is left
        ' unchanged.
        ReDim Me.P(PNUM_WORD - 1)
    End Sub

    Public Overrides Sub CheckFigArea()
        Dim roO, ruO, rvO As PointF   '※文字の場合はズーム指定を行わないとサイズの正しい設定ができない
        roO = Me.O
        ' Example: U=(1000,0), V=(0,300), Zoom=(2,1) gives bounds 2000 by 300 from O.
        ruO = New PointF(Me.U.X * Me.Zoom.X, Me.U.Y * Me.Zoom.X)
        rvO = New PointF(Me.V.X * Me.Zoom.Y, Me.V.Y * Me.Zoom.Y)
        SetOUVArea(roO, ruO, rvO)
    End Sub
    Public Overrides Function GetFigRegionPath() As GraphicsPath
        Dim ret As New GraphicsPath
        With ret
            .AddPolygon(New PointF() {Me.O, New PointF(Me.O.X + Me.U.X * Me.Zoom.X, Me.O.Y + Me.U.Y * Me.Zoom.X), New PointF(Me.O.X + Me.U.X * Me.Zoom.X + Me.V.X * Me.Zoom.Y, Me.O.Y + Me.U.Y * Me.Zoom.X + Me.V.Y * Me.Zoom.Y), New PointF(Me.O.X + Me.V.X * Me.Zoom.Y, Me.O.Y + Me.V.Y * Me.Zoom.Y)})
        End With
        Return ret
    End Function
    'オーバーライド関数
    '文字サイズ(サイズ指定を使用すること)
    Public Overrides Property FontSize() As Single
        Get
            Return Me.P(P_W_SIZEKIND).X
        End Get
        Set(ByVal value As Single)
            Me.P(P_W_SIZEKIND).X = value
        End Set
    End Property
    '文字書体設定
    Public Overrides Property FontKind() As clsPSFont.EFONT
        Get
            Return CInt(Me.P(P_W_SIZEKIND).Y)
        End Get
        Set(ByVal value As clsPSFont.EFONT)
            Me.P(P_W_SIZEKIND).Y = value
        End Set
    End Property
    '文字図形のズーム
    Public Overrides Property Zoom() As PointF
        Get
            Return Me.P(P_W_ZOOM)
        End Get
        Set(ByVal value As PointF)
            Me.P(P_W_ZOOM) = value
        End Set

    End Property
End Class
