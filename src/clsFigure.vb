' Base model for every figure: a parallelogram coordinate space given by origin O and edge vectors
' U and V, a point array P, style bytes and colors. AllocNewFigure picks the subclass for a kind,
' and Clone and CloneToLine copy all fields through it. Edits and TransformFigPoint change O, U, V
' and per-kind data, then CheckFigArea recomputes the bounding corners S and E. InFigRectangle
' tests a picture point against S and E, while InFigRegion builds a transformed path for an exact
' hit. Style properties pack flags and two-bit codes into FStyle, FStyleL and FStyleW, and
' overridable properties give subclasses a place for their own parameters.
Imports System.Drawing.Drawing2D

Public Class clsFigure
    Implements ICloneable

    '図形オブジェクトを定義するクラス
    '座標はすべてportrait による100分の1mm単位で論理座標である。四角形の領域を表すベクトルO,U,V を定義して座標空間を表す(座標はすべてこの空間内部での四角形座標である)
    '(U,V は空間の縦横を表す方向ベクトル)
    Public Const STYLE_STROKE As Byte = 1   '描画の有無
    Public Const STYLE_FILL As Byte = 2   '塗りつぶしの有無
    ''' <summary>
    ''' STYLE_DOT1 and STYLE_DOT2 together form a two-bit field (bits 2 and 3) holding a LINEKIND
    ''' value, read and written through Dot.
    ''' </summary>
    Public Const STYLE_DOT1 As Byte = 4   '破線 [00]実線 [01]長破線 [10]点線 [11]一点鎖線
    Public Const STYLE_DOT2 As Byte = 8   '破線 [00]実線 [01]長破線 [10]点線 [11]一点鎖線
    Public Const STYLE_CURVE As Byte = 16  '角丸指定
    Public Const STYLE_CLOSE As Byte = 32  '閉じない図形指定（線）
    Public Const STYLE_UNL As Byte = 64  'ロック機能
    Public Const STYLEL_ARROW1 As Byte = 1  '図形の始点の矢印
    Public Const STYLEL_ARROW2 As Byte = 2  '図形の終端の矢印
    Public Const STYLEW_COMMAND As Byte = 1 'コマンドとして描画するか？
    ''' <summary>
    ''' Width in picture pixels of the invisible pen used to hit-test open lines in
    ''' GetFigRegion_pic.
    ''' </summary>
    Protected Const SELSPACE As Integer = 15
    Public Enum EFKIND As Integer
        FNOTHING = 0    '無図形種類の時の値
        FLINE = 1       '直線ベクトル図形
        FRECTANGLE = 2  '矩形図形
        FELLIPSE = 3    '楕円図形
        FWORD = 4       '文字列図形
        FFUNC = 5       '関数図形
    End Enum

    Public Enum EEXT As Integer
        EXTEND = 0     '　伸長・収縮
        EXTENDH = 1      '　水平伸長・収縮
        EXTENDV = 2      '　垂直伸長・収縮
        MOVE = 3         '　移動
        MIRRORL = 4      '　左右反転
        MIRRORU = 5      '　上下反転
        ROTATEL = 6      '　左回転
        ROTATER = 7      '　右回転
    End Enum

    Public Enum LINEKIND As Integer
        SOLID = 0
        DASH = 1
        DOT = 2
        DASHDOT = 3
    End Enum
    'パラメータ定義
    Public FKind As EFKIND  '図形の種類
    ''' <summary>
    ''' SetOUVArea derives S and E from O, U and V, and they stay stale until CheckFigArea runs
    ''' after those change.
    ''' </summary>
    Public O, U, V, S, E As PointF '(U,V)座標空間の原点(左上),座標空間の縦向き、横向きベクトル (S,E)後処理関数で使用する、図形の外接する最小四角形の左上座標と右下座標
    ''' <summary>
    ''' PNum counts the points added by AddFigPoint; subclasses such as clsFigWord use P as
    ''' parameter storage instead.
    ''' </summary>
    Public P() As PointF '処理用の点座標の配列　直線の場合は線上の座標列を示す
    Public PNum As Integer '点座標の個数
    Public TStr As String 'テキスト情報(文字や数式)を設定する 関数情報を設定する場合もある
    Public FStyle As Byte 'スタイル情報(OR演算で作成)
    Public FStyleL As Byte '図形のライン付属情報を格納する。bit0-1は矢印情報
    Public FStyleW As Byte '図形のワークフィギュア情報を格納する。
    Public LWidth As Single '線幅(ミリ単位100分の1)
    Public Layer As Byte '図形の前後関係の度合い　0-255の間の条件でいうと、高いほど前に表示される
    '図形処理用変数
    Public SColor As Integer   '描画図形の線色情報を設定する
    Public FColor As Integer  '描画図形の塗つぶし色を設定する
    ''' <summary>
    ''' Kinds without a subclass, including FNOTHING, get a plain clsFigure; FKind is set after
    ''' construction so it always equals fk.
    ''' </summary>
    Public Shared Function AllocNewFigure(ByVal fk As EFKIND) As clsFigure
        Dim ff As clsFigure
        Select Case fk
            Case EFKIND.FLINE
                ff = New clsFigLine
            Case EFKIND.FRECTANGLE
                ff = New clsFigRectangle
            Case EFKIND.FELLIPSE
                ff = New clsFigEllipse
            Case EFKIND.FWORD
                ff = New clsFigWord
            Case EFKIND.FFUNC
                ff = New clsFigFunc
            Case Else
                ff = New clsFigure
        End Select
        ff.FKind = fk
        Return ff
    End Function
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim ff As clsFigure
        ' Allocating by FKind gives the copy the same subclass as the original.
        ff = AllocNewFigure(Me.FKind)
        ff.O = Me.O : ff.U = Me.U : ff.V = Me.V : ff.S = Me.S : ff.E = Me.E
        ' Cloning P also carries subclass parameters kept there, such as a text figure's font and
        ' zoom; PointF is a value type, so the new array's elements are independent.
        If Me.P Is Nothing Then ff.P = Nothing Else ff.P = CType(Me.P.Clone(), PointF())
        ff.PNum = Me.PNum
        If Me.TStr Is Nothing Then ff.TStr = Nothing Else ff.TStr = CType(Me.TStr.Clone(), String)
        ff.FStyle = Me.FStyle : ff.FStyleL = Me.FStyleL : ff.FStyleW = Me.FStyleW
        ff.LWidth = Me.LWidth
        ff.Layer = Me.Layer
        ff.SColor = Me.SColor : ff.FColor = Me.FColor
        Return ff
    End Function

    ''' <summary>
    ''' Produces a clsFigLine with FKind FLINE whatever this figure's kind is; the cast holds
    ''' because AllocNewFigure returns clsFigLine for FLINE.
    ''' </summary>
    Public Function CloneToLine() As clsFigLine
        Dim ff As clsFigure
        ff = clsFigure.AllocNewFigure(clsFigure.EFKIND.FLINE)
        ff.O = Me.O : ff.U = Me.U : ff.V = Me.V : ff.S = Me.S : ff.E = Me.E
        If Me.P Is Nothing Then ff.P = Nothing Else ff.P = CType(Me.P.Clone(), PointF())
        ff.PNum = Me.PNum
        If Me.TStr Is Nothing Then ff.TStr = Nothing Else ff.TStr = CType(Me.TStr.Clone(), String)
        ff.FStyle = Me.FStyle : ff.FStyleL = Me.FStyleL : ff.FStyleW = Me.FStyleW
        ff.LWidth = Me.LWidth
        ff.Layer = Me.Layer
        ff.SColor = Me.SColor : ff.FColor = Me.FColor
        Return CType(ff, clsFigLine)
    End Function
    'ベクトル図形に変換する処理関数　通常は自分自身を返す
    Public Overridable Function MakeLineFigure() As clsFigure()
        ' The array holds this instance itself, not a copy, so changes made by the caller affect
        ' this figure.
        MakeLineFigure = New clsFigure() {Me}
    End Function
    '点座標の追加(通常)
    Public Sub AddFigPoint(ByVal px As Single, ByVal py As Single)
        AddFigPoint(New PointF(px, py))
    End Sub
    ''' <summary>
    ''' Appends: P is grown to PNum+1 elements and the new point goes in the last slot; e.g. PNum=3
    ''' writes P(3) and leaves PNum=4.
    ''' </summary>
    Public Sub AddFigPoint(ByRef pp As PointF)
        ReDim Preserve Me.P(Me.PNum)
        Me.P(Me.PNum) = pp
        PNum = PNum + 1
    End Sub
    '点座標の追加(挿入) insnumより前に挿入を行う
    Public Sub AddFigPoint(ByVal px As Single, ByVal py As Single, ByVal insnum As Integer)
        ' Inserts before insnum by growing P by one and shifting elements from insnum onward right
        ' by one; e.g. PNum=3, insnum=1 moves P(2) to P(3) and P(1) to P(2), then writes P(1). An
        ' insnum equal to the old PNum appends because the loop does not run. S and E are not
        ' refreshed here.
        PNum = PNum + 1
        ReDim Preserve Me.P(PNum - 1)
        For ii As Integer = PNum - 2 To insnum Step -1
            Me.P(ii + 1) = Me.P(ii)
        Next
        Me.P(insnum).X = px
        Me.P(insnum).Y = py
    End Sub
    '点座標削除
    Public Sub RemoveFigPoint(ByVal indexP As Integer)
        Dim ii As Integer
        ' The old array is kept because ReDim without Preserve below discards P's contents.
        Dim ttp() As PointF = Me.P  '一時避難
        PNum = PNum - 1
        ReDim Me.P(PNum - 1)
        ' Elements below indexP keep their index and later ones move down one; e.g. removing index
        ' 1 of four points gives P(0)=old 0, P(1)=old 2, P(2)=old 3.
        For ii = PNum - 1 To 0 Step -1
            If ii < indexP Then Me.P(ii) = ttp(ii) Else Me.P(ii) = ttp(ii + 1)
        Next
        Me.CheckFigArea()
    End Sub
    '図形変形
    Public Sub TransformFigPoint(ByVal cp As PointF, ByVal mode As EEXT, ByVal num As PointF)
        ' num depends on mode: for the extend modes it is a percentage per axis (100 leaves the
        ' size unchanged), for MOVE an offset, for the mirror modes it is unused and cp gives the
        ' axis, and for the rotations it is (cos, sin) applied as x' = c*dx + s*dy, y' = -s*dx +
        ' c*dy about cp.
        Dim ii As Integer
        Dim zoomx, zoomy As Single
        Dim tpp, tpu, tpv As PointF
        Select Case mode
            Case EEXT.EXTEND, EEXT.EXTENDH, EEXT.EXTENDV
                ' Scales O's offset from cp and U, V by num/100; e.g. cp=(0,0), O=(100,50),
                ' num=(200,100) gives O=(200,50) with U and V doubled in X only.
                tpp = New PointF(cp.X + (Me.O.X - cp.X) * num.X / 100.0F, cp.Y + (Me.O.Y - cp.Y) * num.Y / 100.0F)
                tpu = New PointF(Me.U.X * num.X / 100.0F, Me.U.Y * num.Y / 100.0F)
                tpv = New PointF(Me.V.X * num.X / 100.0F, Me.V.Y * num.Y / 100.0F)
            Case EEXT.MOVE
                tpp = New PointF(Me.O.X + num.X, Me.O.Y + num.Y)
                tpu = Me.U : tpv = Me.V
            Case EEXT.MIRRORL
                tpp = New PointF(cp.X * 2 - Me.O.X, Me.O.Y)
                tpu = New PointF(-Me.U.X, Me.U.Y) : tpv = New PointF(-Me.V.X, Me.V.Y)
            Case EEXT.MIRRORU
                tpp = New PointF(Me.O.X, cp.Y * 2 - Me.O.Y)
                tpu = New PointF(Me.U.X, -Me.U.Y) : tpv = New PointF(Me.V.X, -Me.V.Y)
            Case EEXT.ROTATEL, EEXT.ROTATER
                ' Example: num=(0,1) turns an offset of (1,0) from cp into (0,-1).
                tpp = New PointF(num.X * (Me.O.X - cp.X) + num.Y * (Me.O.Y - cp.Y) + cp.X, -num.Y * (Me.O.X - cp.X) + num.X * (Me.O.Y - cp.Y) + cp.Y)
                tpu = New PointF(num.X * Me.U.X + num.Y * Me.U.Y, -num.Y * Me.U.X + num.X * Me.U.Y)
                tpv = New PointF(num.X * Me.V.X + num.Y * Me.V.Y, -num.Y * Me.V.X + num.X * Me.V.Y)
        End Select
        ' Length ratios of the new to the old U and V, taken before O, U and V are replaced; only
        ' text and function figures use them, to rescale Zoom and Scale.
        zoomx = AbsVector(tpu) / AbsVector(Me.U) : zoomy = AbsVector(tpv) / AbsVector(Me.V)
        '座標空間の4点が変換されたなら...
        Me.O = tpp : Me.U = tpu : Me.V = tpv
        ' Lines move every point with the same rule as O; text figures only rescale their zoom on
        ' the extend modes, since their P holds parameters; function figures move FuncCenter and
        ' rescale Scale on extend. Other kinds are described by O, U and V alone.
        Select Case Me.FKind
            Case EFKIND.FLINE
                For ii = 0 To Me.PNum - 1
                    Select Case mode
                        Case EEXT.EXTEND, EEXT.EXTENDH, EEXT.EXTENDV
                            tpp.X = cp.X + (Me.P(ii).X - cp.X) * num.X / 100.0F
                            tpp.Y = cp.Y + (Me.P(ii).Y - cp.Y) * num.Y / 100.0F
                        Case EEXT.MOVE
                            tpp.X = Me.P(ii).X + num.X
                            tpp.Y = Me.P(ii).Y + num.Y
                        Case EEXT.MIRRORL
                            tpp.X = cp.X * 2 - Me.P(ii).X
                            tpp.Y = Me.P(ii).Y
                        Case EEXT.MIRRORU
                            tpp.X = Me.P(ii).X
                            tpp.Y = cp.Y * 2 - Me.P(ii).Y
                        Case EEXT.ROTATEL, EEXT.ROTATER
                            tpp.X = num.X * (Me.P(ii).X - cp.X) + num.Y * (Me.P(ii).Y - cp.Y) + cp.X
                            tpp.Y = -num.Y * (Me.P(ii).X - cp.X) + num.X * (Me.P(ii).Y - cp.Y) + cp.Y
                    End Select
                    Me.P(ii) = tpp
                Next
            Case EFKIND.FWORD
                Select Case mode
                    Case EEXT.EXTEND, EEXT.EXTENDH, EEXT.EXTENDV
                        ' E.g. U growing from length 1000 to 1500 gives zoomx=1.5, and Zoom.X goes
                        ' from 1 to 1.5.
                        Me.Zoom = New PointF(Me.Zoom.X * zoomx, Me.Zoom.Y * zoomy)
                End Select
            Case EFKIND.FFUNC
                Select Case mode
                    Case EEXT.EXTEND, EEXT.EXTENDH, EEXT.EXTENDV
                        tpp.X = cp.X + (Me.FuncCenter.X - cp.X) * num.X / 100.0F
                        tpp.Y = cp.Y + (Me.FuncCenter.Y - cp.Y) * num.Y / 100.0F
                        Me.Scale = New PointF(Me.Scale.X * zoomx, Me.Scale.Y * zoomy)
                    Case EEXT.MOVE
                        tpp.X = Me.FuncCenter.X + num.X
                        tpp.Y = Me.FuncCenter.Y + num.Y
                    Case EEXT.MIRRORL
                        tpp.X = cp.X * 2 - Me.FuncCenter.X
                        tpp.Y = Me.FuncCenter.Y
                    Case EEXT.MIRRORU
                        tpp.X = Me.FuncCenter.X
                        tpp.Y = cp.Y * 2 - Me.FuncCenter.Y
                    Case EEXT.ROTATEL, EEXT.ROTATER
                        tpp.X = num.X * (Me.FuncCenter.X - cp.X) + num.Y * (Me.FuncCenter.Y - cp.Y) + cp.X
                        tpp.Y = -num.Y * (Me.FuncCenter.X - cp.X) + num.X * (Me.FuncCenter.Y - cp.Y) + cp.Y
                End Select
                ' FuncCenter is written after every mode, so tpp must hold the transformed center
                ' here.
                Me.FuncCenter = tpp
        End Select
        ' This call is overridable, so a text figure's bounds include its zoom.
        Call CheckFigArea()
    End Sub
    '線幅指定
    Public Sub Thicken(ByVal ratep As Single)
        ' ratep is a percentage; e.g. LWidth 20 at 50 becomes 10. The floor of 0.001 keeps the
        ' width above zero.
        Me.LWidth = Math.Max(Me.LWidth * ratep / 100.0F, 0.001F)
    End Sub
    '■ここから下は描画補助関数
    Public Overridable Sub CheckFigArea()
        'クリッピングエリアの再設定(S,E座標値の再設定を行う)
        SetOUVArea(Me.O, Me.U, Me.V)
    End Sub
    ''' <summary>
    ''' Corners go in the order O, O+U, O+U+V, O+V; clsFigWord overrides this to include its zoom.
    ''' </summary>
    Public Overridable Function GetFigRegionPath() As GraphicsPath
        'GraphicsPathオブジェクトに座標空間の四角形を追加する処理
        Dim ret As New GraphicsPath
        With ret
            .AddPolygon(New PointF() {Me.O, New PointF(Me.O.X + Me.U.X, Me.O.Y + Me.U.Y), New PointF(Me.O.X + Me.U.X + Me.V.X, Me.O.Y + Me.U.Y + Me.V.Y), New PointF(Me.O.X + Me.V.X, Me.O.Y + Me.V.Y)})
        End With
        Return ret
    End Function
    '座標空間のピクチャー空間での領域を作成する
    Private Function GetFigRegion_pic(ByRef zm As Single, ByRef ofs As Point, ByVal pt As Point, ByRef onLine As Boolean) As Region
        ' With the Matrix default prepend order, the scale applies before the translation, so a
        ' point maps to p*zm+ofs, matching InFigRectangle.
        Using mm As New Matrix
            mm.Translate(ofs.X, ofs.Y)
            mm.Scale(zm, zm)
            Using gg As GraphicsPath = Me.GetFigRegionPath()
                gg.Transform(mm)
                ' The pen is applied after the transform, so the SELSPACE-pixel band around an open
                ' line stays the same on screen at any zoom.
                Using pn As New Pen(Color.Transparent, SELSPACE)
                    ' Only open lines are tested against a band; every other figure uses the
                    ' filled polygon region.
                    Select Case Me.FKind
                        Case EFKIND.FLINE
                            If Me.Closed = False Then
                                ' Or evaluates every operand, so P must hold at least two points.
                                ' A line is hit within the pen's band around it, its region left empty,
                                ' except a two-point line with coincident ends.
                                If Me.PNum > 2 Or Math.Abs(Me.P(0).X - Me.P(1).X) >= EPSILON Or Math.Abs(Me.P(0).Y - Me.P(1).Y) >= EPSILON Then onLine = gg.IsOutlineVisible(pt, pn) : gg.Reset()
                            End If
                    End Select
                    ' InFigRegion disposes the returned Region.
                    Return New Region(gg)
                End Using
            End Using
        End Using
    End Function
    ''' <summary>
    ''' A point hits if it is on an open line's band or inside the region; zm and ofs map logical to
    ''' picture coordinates and are not changed.
    ''' </summary>
    Public Function InFigRegion(ByVal x_pic As Integer, ByVal y_pic As Integer,
                                ByRef zm As Single, ByRef ofs As Point) As Boolean
        Dim onLine As Boolean = False
        Using rr As Region = Me.GetFigRegion_pic(zm, ofs, New Point(x_pic, y_pic), onLine)
            Return onLine Or rr.IsVisible(New Point(x_pic, y_pic))
        End Using
    End Function
    '返値がTRUEであれば、指定座標は図形内部の四角形領域内にある(線の場合は幅５の四角内にあるということ)
    Public Overridable Function InFigRectangle(ByVal x_pic As Integer, ByVal y_pic As Integer,
                                   ByRef zm As Single, ByRef ofs As Point) As Boolean
        InFigRectangle = False
        ' Example: S=(100,100), E=(300,200), zm=0.5, ofs=(10,10) accepts x from 60 to 160 and y
        ' from 60 to 110, edges included.
        If x_pic >= (Me.S.X * zm) + ofs.X And x_pic <= (Me.E.X * zm) + ofs.X And y_pic >= (Me.S.Y * zm) + ofs.Y And y_pic <= (Me.E.Y * zm) + ofs.Y Then InFigRectangle = True
    End Function

    ''' <summary>
    ''' Takes the minimum and maximum over the four corners O, O+U, O+V and O+U+V; e.g. O=(0,0),
    ''' U=(100,0), V=(0,-50) gives S=(0,-50) and E=(100,0). Callers may pass scaled vectors, as
    ''' clsFigWord does.
    ''' </summary>
    Protected Sub SetOUVArea(ByRef ro As PointF, ByRef ru As PointF, ByRef rv As PointF)
        'マウス座標ミリ単位の直接図形を表す四角形の左上と右下座標を求める
        With ro
            Me.S = New PointF(Math.Min(.X, ro.X + ru.X), Math.Min(.Y, ro.Y + ru.Y))
            Me.S = New PointF(Math.Min(Me.S.X, ro.X + rv.X), Math.Min(Me.S.Y, ro.Y + rv.Y))
            Me.S = New PointF(Math.Min(Me.S.X, ro.X + ru.X + rv.X), Math.Min(Me.S.Y, ro.Y + ru.Y + rv.Y))
            Me.E = ro
            Me.E = New PointF(Math.Max(Me.E.X, ro.X + ru.X), Math.Max(Me.E.Y, ro.Y + ru.Y))
            Me.E = New PointF(Math.Max(Me.E.X, ro.X + rv.X), Math.Max(Me.E.Y, ro.Y + rv.Y))
            Me.E = New PointF(Math.Max(Me.E.X, ro.X + ru.X + rv.X), Math.Max(Me.E.Y, ro.Y + ru.Y + rv.Y))
        End With
    End Sub
    '座標定義空間の中心座標を戻す
    Public ReadOnly Property Center() As PointF
        Get
            ' Midpoint of the diagonal from O to O+U+V.
            Center = New PointF(Me.O.X + (Me.U.X + Me.V.X) / 2, Me.O.Y + (Me.U.Y + Me.V.Y) / 2)
        End Get
    End Property
    '座標空間図形が歪んでいるならば、TRUE デフォルトでは四角形のはず
    Public ReadOnly Property IsSloped() As Boolean
        Get
            ' A non-zero dot product means U and V are not perpendicular, so the space is a
            ' slanted parallelogram.
            Return Math.Abs(InnerProduct(Me.U, Me.V)) >= EPSILON
        End Get
    End Property
    '座標空間図形が定型でないならばTRUEを戻す（当然のことながら指定より少なくとも大きくなっている）
    '<< 補足：描画を行う場合は回転、サイズ拡大や反転を考慮せずに描画を行っていい >>判別関数
    Public ReadOnly Property IsTransFormed() As Boolean
        Get
            ' False only when U points along +X (U.X not negative, U.Y about zero) and V along +Y;
            ' mirroring makes U.X or V.Y negative, and rotation gives U.Y or V.X a non-zero value.
            Return Me.U.X < 0 Or Math.Abs(Me.U.Y) >= EPSILON Or Math.Abs(Me.V.X) >= EPSILON Or Me.V.Y < 0
        End Get
    End Property
    '各種図形スタイル設定関係
    '描画の有無を設定する
    Public Property Stroked() As Boolean
        Get
            Return (Me.FStyle And STYLE_STROKE) > 0
        End Get
        Set(ByVal value As Boolean)
            ' Clearing ANDs with the bit's complement in a byte, e.g. 1 Xor &HFF = &HFE, which
            ' keeps every other flag.
            If value Then Me.FStyle = Me.FStyle Or STYLE_STROKE Else Me.FStyle = Me.FStyle And (STYLE_STROKE Xor &HFF)
        End Set
    End Property
    '塗つぶす場合に塗つぶし色を設定その有無は描画の有無とは別に指定する
    Public Property Filled() As Boolean
        Get
            Return (Me.FStyle And STYLE_FILL) > 0
        End Get
        Set(ByVal value As Boolean)
            If value Then Me.FStyle = Me.FStyle Or STYLE_FILL Else Me.FStyle = Me.FStyle And (STYLE_FILL Xor &HFF)
        End Set
    End Property
    '描画が実線でない場合の線の種類を設定する
    Public Property Dot() As LINEKIND
        Get
            ' Bits 2 and 3 divided by 4; e.g. FStyle &H0C gives 3, DASHDOT.
            Return CType(((Me.FStyle And STYLE_DOT1) Or (Me.FStyle And STYLE_DOT2)) \ STYLE_DOT1, LINEKIND)
        End Get
        Set(ByVal value As LINEKIND)
            ' Clears both dot bits, then ORs in value*4; e.g. DOT (2) sets &H08.
            Me.FStyle = (((Me.FStyle And (STYLE_DOT1 Xor &HFF)) And (STYLE_DOT2 Xor &HFF)) Or (CByte(value) * STYLE_DOT1))
        End Set
    End Property
    '同一オーナー属性を持つ図形を曲線で描画するか設定する
    Public Property Curved() As Boolean
        Get
            Return (Me.FStyle And STYLE_CURVE) > 0
        End Get
        Set(ByVal value As Boolean)
            If value Then Me.FStyle = Me.FStyle Or STYLE_CURVE Else Me.FStyle = Me.FStyle And (STYLE_CURVE Xor &HFF)
        End Set
    End Property
    '最後の点と始点を結ぶ指定
    Public Overridable Property Closed() As Boolean
        Get
            ' GetFigRegion_pic reads this to choose the band hit test for lines that are not
            ' closed.
            Return (Me.FStyle And STYLE_CLOSE) > 0
        End Get
        Set(ByVal value As Boolean)
            If value Then Me.FStyle = Me.FStyle Or STYLE_CLOSE Else Me.FStyle = Me.FStyle And (STYLE_CLOSE Xor &HFF)
        End Set
    End Property
    'ロック指定
    Public Property Unlocked() As Boolean
        Get
            Return (Me.FStyle And STYLE_UNL) > 0
        End Get
        Set(ByVal value As Boolean)
            If value Then Me.FStyle = Me.FStyle Or STYLE_UNL Else Me.FStyle = Me.FStyle And (STYLE_UNL Xor &HFF)
        End Set
    End Property

    '線につける始点・終点の指定
    Public Property Arrow() As Byte
        Get
            ' Bits 0 and 1 of FStyleL: 0 is none, 1 a start arrow, 2 an end arrow, 3 both.
            Return ((Me.FStyleL And STYLEL_ARROW1) Or (Me.FStyleL And STYLEL_ARROW2)) \ STYLEL_ARROW1
        End Get
        Set(ByVal value As Byte)
            Me.FStyleL = (((Me.FStyleL And (STYLEL_ARROW1 Xor &HFF)) And (STYLEL_ARROW2 Xor &HFF)) Or (value * STYLEL_ARROW1))
        End Set
    End Property
    '描画属性の図形とするかどうかを示す
    Public Property UseCommand() As Boolean
        Get
            Return (FStyleW And STYLEW_COMMAND) > 0
        End Get
        Set(ByVal value As Boolean)
            ' Sets or clears bit 0 of FStyleW; the other bits of FStyleW are kept.
            If value Then FStyleW = FStyleW Or STYLEW_COMMAND Else FStyleW = FStyleW And (STYLEW_COMMAND Xor &HFF)
        End Set
    End Property
    'データ変換用補助関数
    '角丸の比率
    Public Overridable Property RoundRate() As PointF
        Get

        End Get
        Set(ByVal value As PointF)

        End Set
    End Property
    '扇形の描画開始角度
    Public Overridable Property AngleS() As Single
        Get

        End Get
        Set(ByVal value As Single)

        End Set
    End Property
    '扇形の描画終了角度
    Public Overridable Property AngleE() As Single
        Get

        End Get
        Set(ByVal value As Single)

        End Set
    End Property
    '文字サイズ
    Public Overridable Property FontSize() As Single
        Get

        End Get
        Set(ByVal value As Single)

        End Set
    End Property
    '文字書体設定
    Public Overridable Property FontKind() As clsPSFont.EFONT
        Get

        End Get
        Set(ByVal value As clsPSFont.EFONT)

        End Set
    End Property
    '文字図形のズーム
    Public Overridable Property Zoom() As PointF
        Get

        End Get
        Set(ByVal value As PointF)

        End Set
    End Property
    '関数図形の中心領域
    Public Overridable Property FuncCenter() As PointF
        Get

        End Get
        Set(ByVal value As PointF)

        End Set
    End Property
    '関数定義域開始
    Public Overridable Property DomainS() As Single
        Get

        End Get
        Set(ByVal value As Single)

        End Set
    End Property
    '関数定義域終端
    Public Overridable Property DomainE() As Single
        Get

        End Get
        Set(ByVal value As Single)

        End Set
    End Property
    '関数文字サイズ拡大率
    Public Overridable Property Scale() As PointF
        Get

        End Get
        Set(ByVal value As PointF)

        End Set
    End Property
End Class
