''' <summary>
''' Evaluates the x and y formulas of a function figure. Each formula is parsed once into an RPN list
''' and evaluated per call; any error sets errflag and yields 0.
''' </summary>
Public Class clsFunc

    '式クラス(媒介変数表示の x式, y式)
    Public errflag As Boolean       'エラーフラグ(呼び出し側でクリアする)

    Private Const K_NUM As Integer = 0   '数値
    Private Const K_VAR As Integer = 1   '変数・定数
    Private Const K_UN As Integer = 2    '単項(1引数)
    Private Const K_BIN As Integer = 3   '二項(2引数)
    Private Const K_IF As Integer = 4    'if(3引数)

    Private Structure Item
        Public Kind As Integer
        Public Num As Double
        Public Name As String
        Public F1 As Func(Of Double, Double)
        Public F2 As Func(Of Double, Double, Double)
    End Structure

    '単項演算子と1引数関数(記号のキーは単項演算子)
    Private Shared ReadOnly Fn1 As New Dictionary(Of String, Func(Of Double, Double)) From {
        {"-", Function(a) -a}, {"!", Function(a) B(a = 0)},
        {"sin", AddressOf Math.Sin}, {"cos", AddressOf Math.Cos}, {"tan", AddressOf Math.Tan},
        {"atan", AddressOf Math.Atan}, {"sinh", AddressOf Math.Sinh}, {"cosh", AddressOf Math.Cosh},
        {"tanh", AddressOf Math.Tanh}, {"exp", AddressOf Math.Exp}, {"log", AddressOf Math.Log10},
        {"ln", Function(a) Math.Log(a)}, {"sqrt", AddressOf Math.Sqrt}, {"abs", Function(a) Math.Abs(a)},
        {"sgn", Function(a) If(Double.IsNaN(a), a, Math.Sign(a))},
        {"floor", Function(a) Math.Floor(a)}, {"ceil", Function(a) Math.Ceiling(a)},
        {"round", Function(a) Math.Round(a, MidpointRounding.AwayFromZero)}}   '四捨五入

    '二項演算子と2引数関数
    Private Shared ReadOnly Fn2 As New Dictionary(Of String, Func(Of Double, Double, Double)) From {
        {"||", Function(a, c) B(a <> 0 OrElse c <> 0)}, {"&&", Function(a, c) B(a <> 0 AndAlso c <> 0)},
        {"==", Function(a, c) B(a = c)}, {"!=", Function(a, c) B(a <> c)},
        {"<", Function(a, c) B(a < c)}, {">", Function(a, c) B(a > c)},
        {"<=", Function(a, c) B(a <= c)}, {">=", Function(a, c) B(a >= c)},
        {"+", Function(a, c) a + c}, {"-", Function(a, c) a - c},
        {"*", Function(a, c) a * c}, {"/", Function(a, c) a / c},
        {"%", Function(a, c) a Mod c},                      '切り捨て剰余(fmod)
        {"\", Function(a, c) Math.Truncate(a / c)},         '整数除算
        {"^", AddressOf Math.Pow}, {"max", Function(a, c) Math.Max(a, c)}, {"min", Function(a, c) Math.Min(a, c)}}

    '優先順位の低い順の二項演算子(長い記号を先に)
    Private Shared ReadOnly Levels()() As String = {
        New String() {"||"}, New String() {"&&"}, New String() {"==", "!="},
        New String() {"<=", ">=", "<", ">"}, New String() {"+", "-"}, New String() {"*", "/", "%", "\"}}

    Private ReadOnly mX() As Item   'x式(Nothing は構文エラー)
    Private ReadOnly mY() As Item   'y式

    '構文解析の作業領域
    Private mSrc As String
    Private mPos As Integer
    Private mOut As List(Of Item)

    Public Sub New(ByVal fx As String, ByVal fy As String)
        mX = Compile(fx)
        mY = Compile(fy)
    End Sub

    Public Function CalculateX(ByVal vName As String, ByVal vValue As Double) As Double
        Return Evaluate(mX, vName, vValue)
    End Function

    Public Function CalculateY(ByVal vName As String, ByVal vValue As Double) As Double
        Return Evaluate(mY, vName, vValue)
    End Function

    '---- 評価 ----
    Private Function Evaluate(ByVal code() As Item, ByVal vName As String, ByVal vValue As Double) As Double
        If code Is Nothing Then errflag = True : Return 0
        Dim st(code.Length) As Double
        Dim sp As Integer = -1
        Dim r As Double
        Try
            For Each it As Item In code
                Select Case it.Kind
                    Case K_NUM
                        sp += 1 : st(sp) = it.Num
                    Case K_VAR
                        sp += 1
                        If String.Equals(it.Name, vName) Then
                            st(sp) = vValue
                        ElseIf it.Name = "pi" Then
                            st(sp) = Math.PI
                        ElseIf it.Name = "e" Then
                            st(sp) = Math.E
                        Else
                            errflag = True : Return 0     '未定義の名前
                        End If
                    Case K_UN
                        st(sp) = it.F1(st(sp))
                    Case K_BIN
                        sp -= 1 : st(sp) = it.F2(st(sp), st(sp + 1))
                    Case Else
                        sp -= 2 : st(sp) = If(st(sp) <> 0, st(sp + 1), st(sp + 2))
                End Select
            Next
            r = st(0)
        Catch
            r = Double.NaN
        End Try
        If Double.IsNaN(r) OrElse Double.IsInfinity(r) Then errflag = True : Return 0
        Return r
    End Function

    Private Shared Function B(ByVal v As Boolean) As Double
        Return If(v, -1.0, 0.0)     '真 = -1, 偽 = 0
    End Function

    '---- 構文解析(再帰下降 → RPN) ----
    Private Function Compile(ByVal f As String) As Item()
        If f Is Nothing Then Return Nothing
        mSrc = f : mPos = 0 : mOut = New List(Of Item)
        Try
            ParseBinary(0)
            SkipWs()
            If mPos < mSrc.Length Then Return Nothing   '余分な文字
            Return mOut.ToArray()
        Catch
            Return Nothing
        Finally
            mSrc = Nothing : mOut = Nothing
        End Try
    End Function

    Private Sub ParseBinary(ByVal level As Integer)
        If level >= Levels.Length Then ParseUnary() : Return
        ParseBinary(level + 1)
        Dim found As Boolean = True
        While found
            found = False
            For i As Integer = 0 To Levels(level).Length - 1
                If Accept(Levels(level)(i)) Then
                    ParseBinary(level + 1)
                    EmitBin(Levels(level)(i))
                    found = True
                    Exit For
                End If
            Next
        End While
    End Sub

    Private Sub ParseUnary()
        If Accept("-") Then
            ParseUnary() : EmitUn("-")
        ElseIf Accept("+") Then
            ParseUnary()
        ElseIf Accept("!") Then
            ParseUnary() : EmitUn("!")
        Else
            ParsePrimary()
            If Accept("^") Then ParseUnary() : EmitBin("^")   '右結合
        End If
    End Sub

    Private Sub ParsePrimary()
        SkipWs()
        If mPos >= mSrc.Length Then Throw New FormatException()
        Dim ch As Char = mSrc(mPos)
        Dim st As Integer = mPos
        If Char.IsDigit(ch) OrElse ch = "."c Then
            While mPos < mSrc.Length AndAlso (Char.IsDigit(mSrc(mPos)) OrElse mSrc(mPos) = "."c)
                mPos += 1
            End While
            Dim it As New Item With {.Kind = K_NUM}
            If Not Double.TryParse(mSrc.Substring(st, mPos - st), Globalization.NumberStyles.AllowDecimalPoint,
                                   Globalization.CultureInfo.InvariantCulture, it.Num) Then Throw New FormatException()
            mOut.Add(it)
        ElseIf Char.IsLetter(ch) OrElse ch = "_"c Then
            While mPos < mSrc.Length AndAlso (Char.IsLetterOrDigit(mSrc(mPos)) OrElse mSrc(mPos) = "_"c)
                mPos += 1
            End While
            Dim name As String = mSrc.Substring(st, mPos - st)
            If Accept("(") Then
                Dim n As Integer = 0
                If Not Accept(")") Then
                    Do
                        ParseBinary(0) : n += 1
                    Loop While Accept(",")
                    If Not Accept(")") Then Throw New FormatException()
                End If
                EmitFunc(name, n)
            Else
                mOut.Add(New Item With {.Kind = K_VAR, .Name = name})
            End If
        ElseIf Accept("(") Then
            ParseBinary(0)
            If Not Accept(")") Then Throw New FormatException()
        Else
            Throw New FormatException()
        End If
    End Sub

    '関数名と引数の数を確認して出力
    Private Sub EmitFunc(ByVal name As String, ByVal n As Integer)
        If n = 1 AndAlso Fn1.ContainsKey(name) Then   '名前は英字で始まるので記号キーとは一致しない
            EmitUn(name)
        ElseIf n = 2 AndAlso (name = "max" OrElse name = "min") Then
            EmitBin(name)
        ElseIf n = 3 AndAlso name = "if" Then
            mOut.Add(New Item With {.Kind = K_IF})
        Else
            Throw New FormatException()     '未定義の関数・引数の数が違う
        End If
    End Sub

    Private Sub EmitUn(ByVal op As String)
        mOut.Add(New Item With {.Kind = K_UN, .F1 = Fn1(op)})
    End Sub

    Private Sub EmitBin(ByVal op As String)
        mOut.Add(New Item With {.Kind = K_BIN, .F2 = Fn2(op)})
    End Sub

    Private Sub SkipWs()
        While mPos < mSrc.Length AndAlso Char.IsWhiteSpace(mSrc(mPos))
            mPos += 1
        End While
    End Sub

    '記号が続けば読み進める
    Private Function Accept(ByVal tok As String) As Boolean
        SkipWs()
        If mPos + tok.Length <= mSrc.Length AndAlso String.CompareOrdinal(mSrc, mPos, tok, 0, tok.Length) = 0 Then
            mPos += tok.Length
            Return True
        End If
        Return False
    End Function

End Class
