''' <summary>
''' Evaluates the x and y formulas of a function figure. Each formula is parsed once into an RPN list
''' and evaluated per call; any error sets errflag and yields 0.
''' </summary>
Public Class clsFunc

    '式クラス(媒介変数表示の x式, y式)
    Public errflag As Boolean       'エラーフラグ(呼び出し側でクリアする)

    ''' <summary>
    ''' Kind codes of the RPN items. K_NUM pushes Num, K_VAR pushes a looked-up value, K_UN replaces
    ''' the top value, K_BIN pops two and pushes one, and K_IF pops three and pushes one.
    ''' </summary>
    Private Const K_NUM As Integer = 0   '数値
    Private Const K_VAR As Integer = 1   '変数・定数
    Private Const K_UN As Integer = 2    '単項(1引数)
    Private Const K_BIN As Integer = 3   '二項(2引数)
    Private Const K_IF As Integer = 4    'if(3引数)

    ''' <summary>
    ''' One RPN instruction. Num is read only for K_NUM, and Name is read for every other kind.
    ''' </summary>
    Private Structure Item
        Public Kind As Integer
        Public Num As Double
        Public Name As String       '変数名・演算子名・関数名
    End Structure

    '優先順位の低い順の二項演算子(空白区切り、長い記号を先に)
    Private Shared ReadOnly Levels() As String = {"||", "&&", "== !=", "<= >= < >", "+ -", "* / % \"}

    ''' <summary>
    ''' Built once by the constructor. It is Nothing when the formula was Nothing or failed to
    ''' parse, and Evaluate then sets errflag and returns 0 on every call.
    ''' </summary>
    Private ReadOnly mX() As Item   'x式(Nothing は構文エラー)
    Private ReadOnly mY() As Item   'y式

    '構文解析の作業領域
    Private mSrc As String
    ''' <summary>
    ''' mPos indexes the next unread character of mSrc. Emit grows mOut one item at a time, and mCnt
    ''' is both the item count and the next index.
    ''' </summary>
    Private mPos As Integer
    Private mOut() As Item
    Private mCnt As Integer

    ''' <summary>
    ''' Parse errors are not thrown here; they show up only as errflag during later evaluation.
    ''' </summary>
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
        ' Each item pushes at most one value, so code.Length + 1 slots can never overflow.
        Dim st(code.Length) As Double
        Dim sp As Integer = -1
        Dim r As Double
        Try
            ' Example: "t*2+1" compiles to t 2 * 1 +. With t=3 the stack goes 3; 3,2; 6; 6,1; 7.
            For Each it As Item In code
                Select Case it.Kind
                    Case K_NUM
                        sp += 1 : st(sp) = it.Num
                    Case K_VAR
                        sp += 1
                        ' The parameter name is tested first, so a parameter called pi or e hides
                        ' the constant.
                        If String.Equals(it.Name, vName) Then
                            st(sp) = vValue
                        ElseIf it.Name = "pi" Then
                            st(sp) = Math.PI
                        ElseIf it.Name = "e" Then
                            st(sp) = Math.E
                        Else
                            ' This Return skips the NaN check below and hands back 0 with errflag
                            ' already set.
                            errflag = True : Return 0     '未定義の名前
                        End If
                    Case K_UN
                        st(sp) = Apply1(it.Name, st(sp))
                    Case K_BIN
                        ' After the pop, the left operand is st(sp) and the right one is st(sp+1).
                        ' The result overwrites the left.
                        sp -= 1 : st(sp) = Apply2(it.Name, st(sp), st(sp + 1))
                    Case Else
                        ' Condition, then-value and else-value sit at sp..sp+2. Only zero picks
                        ' the else-value. Both branches were already computed, so an infinity in
                        ' the unused branch is not reported.
                        sp -= 2 : If st(sp) = 0 Then st(sp) = st(sp + 2) Else st(sp) = st(sp + 1)
                End Select
            Next
            ' Compiled RPN always leaves exactly one value, at st(0).
            r = st(0)
        Catch
            ' Any exception during evaluation becomes NaN, so it goes through the same error path
            ' as bad arithmetic.
            r = Double.NaN
        End Try
        ' Only the final value is checked. For example, 1/(1/0) gives 0 and passes.
        If Double.IsNaN(r) Or Double.IsInfinity(r) Then errflag = True : Return 0
        Return r
    End Function

    '単項演算子と1引数関数
    Private Shared Function Apply1(ByVal op As String, ByVal a As Double) As Double
        ' The names match the one-argument list in EmitFunc. Since EmitFunc lets no other name
        ' through, only "round" reaches Case Else.
        Select Case op
            Case "-" : Return -a
            Case "!" : Return B(a = 0)
            Case "sin" : Return Math.Sin(a)
            Case "cos" : Return Math.Cos(a)
            Case "tan" : Return Math.Tan(a)
            Case "atan" : Return Math.Atan(a)
            Case "sinh" : Return Math.Sinh(a)
            Case "cosh" : Return Math.Cosh(a)
            Case "tanh" : Return Math.Tanh(a)
            Case "exp" : Return Math.Exp(a)
            ' log is base 10 and ln is natural.
            Case "log" : Return Math.Log10(a)
            Case "ln" : Return Math.Log(a)
            Case "sqrt" : Return Math.Sqrt(a)
            Case "abs" : Return Math.Abs(a)
            ' Math.Sign throws on NaN, so NaN is passed through and caught by the final check.
            Case "sgn" : If Double.IsNaN(a) Then Return a Else Return Math.Sign(a)
            Case "floor" : Return Math.Floor(a)
            Case "ceil" : Return Math.Ceiling(a)
            ' Examples: 2.5 gives 3 and -2.5 gives -3.
            Case Else : Return Math.Round(a, MidpointRounding.AwayFromZero)   'round(四捨五入)
        End Select
    End Function

    '二項演算子と2引数関数
    Private Shared Function Apply2(ByVal op As String, ByVal a As Double, ByVal c As Double) As Double
        Select Case op
            ' Any nonzero value counts as true, including NaN.
            Case "||" : Return B(a <> 0 Or c <> 0)
            Case "&&" : Return B(a <> 0 And c <> 0)
            Case "==" : Return B(a = c)
            Case "!=" : Return B(a <> c)
            Case "<" : Return B(a < c)
            Case ">" : Return B(a > c)
            Case "<=" : Return B(a <= c)
            Case ">=" : Return B(a >= c)
            Case "+" : Return a + c
            Case "-" : Return a - c
            Case "*" : Return a * c
            Case "/" : Return a / c
            ' The sign of the result follows a. Example: -7 % 3 = -1.
            Case "%" : Return a Mod c                   '切り捨て剰余(fmod)
            ' Example: -7 \ 3 = Truncate(-2.33) = -2. Division by zero produces an infinity or NaN
            ' rather than an exception.
            Case "\" : Return Math.Truncate(a / c)      '整数除算
            Case "^" : Return Math.Pow(a, c)
            Case "max" : Return Math.Max(a, c)
            ' Only "min" reaches Case Else.
            Case Else : Return Math.Min(a, c)           'min
        End Select
    End Function

    ''' <summary>
    ''' True is -1, as with VB's CInt(True), so "!0" gives -1.
    ''' </summary>
    Private Shared Function B(ByVal v As Boolean) As Double
        If v Then Return -1 Else Return 0     '真 = -1, 偽 = 0
    End Function

    '---- 構文解析(再帰下降 → RPN) ----
    Private Function Compile(ByVal f As String) As Item()
        ' A Nothing formula compiles to Nothing, and it is reported as an error at evaluation.
        If f Is Nothing Then Return Nothing
        ' The work fields are shared by both Compile calls, so they are reset here.
        mSrc = f : mPos = 0 : mOut = Nothing : mCnt = 0
        Try
            ParseBinary(0)
            SkipWs()
            ' Trailing text such as the "2" in "1 2" rejects the whole formula.
            If mPos < mSrc.Length Then Return Nothing   '余分な文字
            Return mOut
        Catch
            Return Nothing
        Finally
            ' The returned array reference is captured before Finally runs, so clearing mOut does
            ' not affect it.
            mSrc = Nothing : mOut = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Each level reads its operands from the next higher-precedence level, and the last level goes
    ''' to ParseUnary. Example: "1-2-3" emits 1 2 - 3 -, which is left-associative and gives -4.
    ''' </summary>
    Private Sub ParseBinary(ByVal level As Integer)
        If level >= Levels.Length Then ParseUnary() : Return
        ' The operators are tried in listed order, so "<=" is matched before "<" could take its
        ' first character.
        Dim ops() As String = Levels(level).Split(" "c)
        ParseBinary(level + 1)
        Dim i As Integer = 0
        While i < ops.Length
            If Accept(ops(i)) Then
                ParseBinary(level + 1) : Emit(K_BIN, 0, ops(i))
                ' After a match, the search restarts at the first operator of the same level.
                i = 0                       '左結合で続きを読む
            Else
                i += 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' Prefix operators bind looser than "^": "-2^2" is read as -(2^2) = -4.
    ''' </summary>
    Private Sub ParseUnary()
        If Accept("-") Then
            ParseUnary() : Emit(K_UN, 0, "-")
        ElseIf Accept("+") Then
            ParseUnary()
        ElseIf Accept("!") Then
            ParseUnary() : Emit(K_UN, 0, "!")
        Else
            ParsePrimary()
            ' The right side goes back through ParseUnary, so "2^3^2" = 2^9 = 512 and "2^-1" =
            ' 0.5.
            If Accept("^") Then ParseUnary() : Emit(K_BIN, 0, "^")   '右結合
        End If
    End Sub

    Private Sub ParsePrimary()
        SkipWs()
        Dim ch As Char = Cur()
        Dim st As Integer = mPos
        ' Only digits and dots are read, with no exponent or sign. "1.2.3" fails TryParse, and the
        ' whole formula is rejected.
        If Char.IsDigit(ch) Or ch = "."c Then
            While Char.IsDigit(Cur()) Or Cur() = "."c
                mPos += 1
            End While
            Dim v As Double
            If Not Double.TryParse(mSrc.Substring(st, mPos - st), Globalization.NumberStyles.AllowDecimalPoint,
                                   Globalization.CultureInfo.InvariantCulture, v) Then Throw New FormatException()
            Emit(K_NUM, v, Nothing)
        ElseIf Char.IsLetter(ch) Or ch = "_"c Then
            While Char.IsLetterOrDigit(Cur()) Or Cur() = "_"c
                mPos += 1
            End While
            Dim name As String = mSrc.Substring(st, mPos - st)
            ' A name directly followed by "(" is a call. Plain names are not checked here; unknown
            ' ones fail only in Evaluate.
            If Accept("(") Then
                Dim n As Integer = 0
                If Not Accept(")") Then
                    Do
                        ' Every argument's RPN is emitted in order before the function item.
                        ParseBinary(0) : n += 1
                    Loop While Accept(",")
                    If Not Accept(")") Then Throw New FormatException()
                End If
                ' The name or the argument count is rejected here rather than in Evaluate.
                EmitFunc(name, n)
            Else
                ' The variable item keeps the name as written, and Evaluate compares it with vName
                ' case-sensitively.
                Emit(K_VAR, 0, name)
            End If
        ElseIf Accept("(") Then
            ' Parentheses emit nothing themselves; they only change the order of the items.
            ParseBinary(0)
            If Not Accept(")") Then Throw New FormatException()
        Else
            ' The end of the input arrives here as NUL.
            Throw New FormatException()     '末尾も含む
        End If
    End Sub

    '関数名と引数の数を確認して出力
    Private Sub EmitFunc(ByVal name As String, ByVal n As Integer)
        Select Case name
            Case "sin", "cos", "tan", "atan", "sinh", "cosh", "tanh", "exp", "log", "ln",
                 "sqrt", "abs", "sgn", "floor", "ceil", "round"
                ' A wrong argument count leaves the Select and reaches the throw below.
                If n = 1 Then Emit(K_UN, 0, name) : Return
            Case "max", "min" : If n = 2 Then Emit(K_BIN, 0, name) : Return
            ' "if(c,a,b)" is emitted as c a b if.
            Case "if" : If n = 3 Then Emit(K_IF, 0, name) : Return
        End Select
        Throw New FormatException()     '未定義の関数・引数の数が違う
    End Sub

    Private Sub Emit(ByVal kind As Integer, ByVal num As Double, ByVal name As String)
        ' After each call, the array length equals mCnt.
        ReDim Preserve mOut(mCnt)
        mOut(mCnt).Kind = kind : mOut(mCnt).Num = num : mOut(mCnt).Name = name
        mCnt += 1
    End Sub

    '現在の文字(末尾では NUL)
    Private Function Cur() As Char
        ' NUL matches no digit, letter or whitespace test, so every scanning loop stops at the
        ' end.
        If mPos < mSrc.Length Then Return mSrc(mPos)
        Return ChrW(0)
    End Function

    Private Sub SkipWs()
        While Char.IsWhiteSpace(Cur())
            mPos += 1
        End While
    End Sub

    '記号が続けば読み進める
    Private Function Accept(ByVal tok As String) As Boolean
        SkipWs()
        ' This guard keeps CompareOrdinal inside the string near its end.
        If mPos + tok.Length > mSrc.Length Then Return False
        ' The match is ordinal and case-sensitive, and it tests only a prefix.
        If String.CompareOrdinal(mSrc, mPos, tok, 0, tok.Length) <> 0 Then Return False
        mPos += tok.Length
        Return True
    End Function

End Class
