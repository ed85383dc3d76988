Module mdlMain
    Public Const EPSILON As Single = 0.001 '誤差修正値
    Public Const INFTY As Single = 10000.0! '無限大値
    Public Const FLOATSTR As String = "0.###"                        'Single→String変換書式
    Public Const CRDSTR As String = "0.000"
    ''' <summary>
    ''' frmPoint compares combo text with this exact string, trailing character included, to mark a
    ''' value that differs across items.
    ''' </summary>
    Public Const INDETERMINATESTRING As String = "(不定)" & ChrW(29)
    Public Structure TImport
        Public SI As Integer
        Public PFNum As Integer
    End Structure
    Public Structure TFigSta
        Public FD() As clsFigure    '図形ファイルデータ
        Public FDNum As Integer     '図形ファイルデータ数
        Public PD() As TImport      '取込データバッファ
        Public PDNum As Integer     '取込データ数
        Public SD() As Integer      '選択項目バッファ
        Public SDNum As Integer     '選択項目数
        Public PSize As SizeF
    End Structure
    Public Enum EMODE As Integer
        MAREA   '面積描画モード
        MLINE   '線描画モード
        MRECTANGLE  '四角形描画モード
        MELLIPSE    '楕円描画モード
        MWORD   '文字描画モード
        MFUNC   '公式描画モード
    End Enum
    Public ComAct As Boolean    '-Nﾓｰﾄﾞ制御
    ''' <summary>
    ''' エントリポイント
    ''' </summary>
    ''' <remarks></remarks>
    <STAThread()> _
    Public Sub Main()
        Using MForm As New frmMain
            MForm.ShowDialog()
        End Using
    End Sub
    ''' <summary>
    ''' 真偽値を整数値へ変換する
    ''' </summary>
    ''' <param name="DB">真偽値</param>
    ''' <returns>整数値(1...True,0...False)</returns>
    ''' <remarks></remarks>
    Public Function ChangeBoolInt(ByVal DB As Boolean) As Integer
        Return CInt(IIf(DB, 1, 0))
    End Function
    ''' <summary>
    ''' 指定された角度が所定の間にあるか判定する
    ''' </summary>
    ''' <param name="sAng">開始角度</param>
    ''' <param name="eAng">終了角度</param>
    ''' <param name="iAng">判定角度</param>
    ''' <returns>判定結果</returns>
    ''' <remarks>時計回りを正とする</remarks>
    Public Function CheckAngleIn(ByVal sAng As Single, ByVal eAng As Single, ByVal iAng As Single) As Boolean
        Dim StartAngle, EndAngle, Ang As Single
        Dim DB As Boolean
        StartAngle = GetModSpan(sAng, 360.0!)
        EndAngle = GetModSpan(eAng, 360.0!)
        Ang = GetModSpan(iAng, 360.0!)
        DB = False	'範囲外
        ' An end below the start means the span crosses 0, so start 300 and end 30 accept both 350
        ' and 10. Both ends count as inside.
        If EndAngle >= StartAngle Then
            If Ang >= StartAngle And Ang <= EndAngle Then
                DB = True	'範囲内
            End If
        Else
            If Ang >= StartAngle Or Ang <= EndAngle Then
                DB = True	'範囲内
            End If
        End If
        Return DB
    End Function
    ''' <summary>
    ''' ファイル名に拡張子を付加する
    ''' </summary>
    ''' <param name="fstr">ファイル名</param>
    ''' <param name="estr">拡張子</param>
    ''' <returns>付加後のファイル名</returns>
    ''' <remarks></remarks>
    Public Function AddFileExtension(ByVal fstr As String, ByRef estr() As String) As String
        Dim i As Integer
        For i = 0 To estr.Length - 1
            ' The name's tail is compared with each extension ignoring case, so a name already
            ' ending in any listed one comes back untouched.
            If Right(StrConv(fstr, VbStrConv.Lowercase), estr(i).Length) = StrConv(estr(i), VbStrConv.Lowercase) Then Return fstr
        Next i
        ' Only the first extension is appended, as given, with no separator added. An empty name
        ' stays empty.
        If fstr <> "" Then Return fstr & estr(0)
        Return fstr
    End Function
    ''' <summary>
    ''' ファイル名から拡張子を取り出す
    ''' </summary>
    ''' <param name="fstr">ファイル名</param>
    ''' <returns>取り出し後ファイル名</returns>
    ''' <remarks></remarks>
    Public Function GetFileExtension(ByVal fstr As String) As String
        ' InStrRev gives 0 when there is no dot, so the whole name comes back. "a.b.txt" gives
        ' "txt".
        Return Mid(fstr, InStrRev(fstr, ".") + 1)
    End Function
    ''' <summary>
    ''' ベジェ曲線の求値点列を習得する
    ''' </summary>
    ''' <param name="pc">制御点点列</param>
    ''' <param name="close">閉曲線かどうかのブール値</param>
    ''' <returns>求値点列</returns>
    ''' <remarks></remarks>
    Public Function CurveToBezier(ByVal pc() As PointF, ByVal close As Boolean) As PointF()
        Dim buf() As PointF
        Using GP As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
            If close Then
                GP.AddClosedCurve(pc)
            Else
                GP.AddCurve(pc)
            End If
            GP.CloseFigure()
            ' GDI+ has turned the spline through pc into cubic Bezier segments, so this holds more
            ' points than pc. It is read before the path is disposed.
            buf = GP.PathPoints
        End Using
        Return buf
    End Function
    ''' <summary>
    ''' 角度からラジアンへの変換
    ''' </summary>
    ''' <param name="angle">角度</param>
    ''' <returns>ラジアン</returns>
    ''' <remarks></remarks>
    Public Function DegToRad(ByVal angle As Single) As Single
        Return angle * Math.PI / 180.0!
    End Function
    ''' <summary>
    ''' ラジアンから角度への変換
    ''' </summary>
    ''' <param name="angle">ラジアン</param>
    ''' <returns>角度</returns>
    ''' <remarks></remarks>
    Public Function RadToDeg(ByVal angle As Single) As Single
        Return angle * 180.0! / Math.PI
    End Function
    ''' <summary>
    ''' 図形間のベクトル計算(ノルム)
    ''' </summary>
    ''' <param name="p">PointF構造体</param>
    ''' <returns>ノルム</returns>
    ''' <remarks></remarks>
    Public Function AbsVector(ByVal p As PointF) As Single
        Return System.Math.Sqrt(System.Math.Pow(p.X, 2) + System.Math.Pow(p.Y, 2))
    End Function
    ''' <summary>
    ''' 図形間のベクトル計算(内積)
    ''' </summary>
    ''' <param name="p1">PointF構造体</param>
    ''' <param name="p2">PointF構造体</param>
    ''' <returns>内積</returns>
    ''' <remarks></remarks>
    Public Function InnerProduct(ByVal p1 As PointF, ByVal p2 As PointF) As Single
        Return p1.X * p2.X + p1.Y * p2.Y
    End Function
    ''' <summary>
    ''' 図形間のベクトル計算(外積)
    ''' </summary>
    ''' <param name="p1">PointF構造体(単位ベクトルへの変換済)</param>
    ''' <param name="p2">PointF構造体(単位ベクトルへの変換済)</param>
    ''' <returns>外積</returns>
    ''' <remarks></remarks>
    Public Function OuterProductZ(ByVal p1 As PointF, ByVal p2 As PointF) As Single
        Return p1.X * p2.Y - p1.Y * p2.X
    End Function
    ''' <summary>
    ''' ベクトル分解
    ''' </summary>
    ''' <param name="u">X軸ベクトル</param>
    ''' <param name="v">Y軸ベクトル</param>
    ''' <param name="p">分解ベクトル</param>
    ''' <returns>分解後ベクトル</returns>
    ''' <remarks></remarks>
    Public Function MultiplyVector(ByVal u As PointF, ByVal v As PointF, ByVal p As PointF) As PointF
        Dim NU, NV As Single
        NU = AbsVector(u)
        NV = AbsVector(v)
        ' p's components scale the unit vectors of u and v, so u=(3,4), v=(0,2), p=(5,1) gives
        ' (3,5). Neither axis may be zero length.
        Return New PointF(p.X * u.X / NU + p.Y * v.X / NV, p.X * u.Y / NU + p.Y * v.Y / NV)
    End Function
    ''' <summary>
    ''' 逆ベクトル分解
    ''' </summary>
    ''' <param name="u">X軸ベクトル</param>
    ''' <param name="v">Y軸ベクトル</param>
    ''' <param name="p">分解ベクトル</param>
    ''' <returns>逆分解後ベクトル</returns>
    ''' <remarks></remarks>
    Public Function MultiplyInverseVector(ByVal u As PointF, ByVal v As PointF, ByVal p As PointF) As PointF
        ' This undoes MultiplyVector by Cramer's rule. The divisor is the cross product of u and
        ' v, so parallel axes have no answer. (3,5) with the axes above gives (5,1).
        Return New PointF((p.X * v.Y - p.Y * v.X) * AbsVector(u) / (u.X * v.Y - u.Y * v.X), (-p.X * u.Y + p.Y * u.X) * AbsVector(v) / (u.X * v.Y - u.Y * v.X))
    End Function
    ''' <summary>
    ''' フルパスからフォルダー名を取得する
    ''' </summary>
    ''' <param name="NStr">フルパス</param>
    ''' <returns>フォルダー名</returns>
    ''' <remarks></remarks>
    Public Function GetFolderName(ByVal NStr As String) As String
        ' The path must contain a separator. "C:\a\b.txt" gives "C:\a", without the trailing
        ' separator.
        Return Left(NStr, InStrRev(NStr, IO.Path.DirectorySeparatorChar) - 1)
    End Function
    ''' <summary>
    ''' 文字列を数値にする(整数)
    ''' </summary>
    ''' <param name="istr">文字列</param>
    ''' <param name="min">最小値</param>
    ''' <param name="max">最大値</param>
    ''' <returns>返し値</returns>
    ''' <remarks></remarks>
    Public Function GetNumInt(ByVal istr As String, ByVal min As Integer, ByVal max As Integer) As Integer
        Dim w As Integer
        ' Val reads only the leading number and yields 0 when there is none, so empty or
        ' non-numeric text becomes 0 before clamping.
        w = CInt(Val(istr))
        ' Min is applied before max, so when min exceeds max the result is max.
        If w < min Then w = min
        If w > max Then w = max
        Return w
    End Function
    ''' <summary>
    ''' 文字列を数値にする(小数)
    ''' </summary>
    ''' <param name="istr">文字列</param>
    ''' <param name="min">最小値</param>
    ''' <param name="max">最大値</param>
    ''' <returns>返し値</returns>
    ''' <remarks></remarks>
    Public Function GetNumSng(ByVal istr As String, ByVal min As Single, ByVal max As Single) As Single
        Dim w As Single
        w = Single.Parse(CStr(Val(istr)))
        If w < min Then w = min
        If w > max Then w = max
        Return w
    End Function
    ''' <summary>
    ''' 除数剰余を出す
    ''' </summary>
    ''' <param name="num">値</param>
    ''' <param name="mnum">除数</param>
    ''' <returns>剰余</returns>
    ''' <remarks></remarks>
    Public Function GetModSpan(ByVal num As Single, ByVal mnum As Single) As Single
        ' Negative values wrap up from mnum, so -90 gives 270, but an exact negative multiple such
        ' as -360 gives 360, not 0.
        If num < 0 Then
            Return mnum - (-num Mod mnum)
        ElseIf Math.Abs(num - mnum) < EPSILON Then
            Return mnum
        End If
        Return num Mod mnum
    End Function
    ''' <summary>
    ''' 文字列を区切り文字で区切り、文字列配列にする
    ''' </summary>
    ''' <param name="str">文字列</param>
    ''' <param name="splitchar">区切り文字</param>
    ''' <param name="len">string配列要素数</param>
    ''' <returns>文字列配列</returns>
    ''' <remarks></remarks>
    Public Function GetStrSplit(ByVal str As String, ByVal splitchar As Char, ByVal len As Integer) As String()
        Dim i As Integer
        Dim returnstr() As String
        Dim substr() As String
        'データ配列の用意
        ReDim returnstr(len - 1)
        substr = str.Split(New Char() {splitchar})
        ' The result always has len elements. Missing fields become "" and fields beyond len are
        ' dropped, so "a,b" with len 3 gives a, b and "".
        For i = 0 To len - 1
            If i < substr.Length Then
                returnstr(i) = substr(i)
            Else
                returnstr(i) = ""
            End If
        Next i
        Return returnstr
    End Function
End Module
