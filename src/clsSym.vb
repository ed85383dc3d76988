''' <summary>
''' 文字コマンド(TeX 風)の記号表。記号は Symbol フォントの文字コードで持つ。
''' </summary>
Public Class clsSym

    'コマンド名 → Symbol フォントの文字コード
    Private Shared ReadOnly SymCode As New Dictionary(Of String, Integer) From {
        {"alpha", &H61}, {"beta", &H62}, {"gamma", &H67}, {"delta", &H64}, {"epsilon", &H65}, {"zeta", &H7A},
        {"eta", &H68}, {"theta", &H71}, {"iota", &H69}, {"kappa", &H6B}, {"lambda", &H6C}, {"mu", &H6D},
        {"nu", &H6E}, {"xi", &H78}, {"pi", &H70}, {"rho", &H72}, {"sigma", &H73}, {"tau", &H74},
        {"upsilon", &H75}, {"phi", &H66}, {"chi", &H63}, {"psi", &H79}, {"omega", &H77},
        {"vartheta", &H4A}, {"varpi", &H76}, {"varsigma", &H56}, {"varphi", &H6A},
        {"Gamma", &H47}, {"Delta", &H44}, {"Theta", &H51}, {"Lambda", &H4C}, {"Xi", &H58}, {"Pi", &H50},
        {"Sigma", &H53}, {"Upsilon", &HA1}, {"Phi", &H46}, {"Psi", &H59}, {"Omega", &H57},
        {"pm", &HB1}, {"times", &HB4}, {"div", &HB8}, {"cap", &HC7}, {"cup", &HC8}, {"vee", &HDA},
        {"wedge", &HD9}, {"oplus", &HC5}, {"otimes", &HC4}, {"cdot", &HD7}, {"bullet", &HB7}, {"ast", &H2A},
        {"le", &HA3}, {"leq", &HA3}, {"ge", &HB3}, {"geq", &HB3}, {"subset", &HCC}, {"subseteq", &HCD},
        {"supset", &HC9}, {"supseteq", &HCA}, {"in", &HCE}, {"notin", &HCF}, {"ni", &H27},
        {"equiv", &HBA}, {"approx", &HBB}, {"cong", &H40}, {"neq", &HB9}, {"ne", &HB9}, {"propto", &HB5},
        {"perp", &H5E}, {"sim", &H7E}, {"mid", &H7C},
        {"leftarrow", &HAC}, {"uparrow", &HAD}, {"rightarrow", &HAE}, {"to", &HAE}, {"downarrow", &HAF},
        {"leftrightarrow", &HAB}, {"Leftarrow", &HDC}, {"Uparrow", &HDD}, {"Rightarrow", &HDE},
        {"Downarrow", &HDF}, {"Leftrightarrow", &HDB},
        {"Re", &HC2}, {"Im", &HC1}, {"aleph", &HC0}, {"wp", &HC3}, {"partial", &HB6}, {"infty", &HA5},
        {"angle", &HD0}, {"nabla", &HD1}, {"forall", &H22}, {"exists", &H24}, {"emptyset", &HC6},
        {"neg", &HD8}, {"lnot", &HD8}, {"prime", &HA2}, {"ldots", &HBC}, {"therefore", &H5C}, {"surd", &HD6},
        {"sum", &HE5}, {"prod", &HD5}, {"int", &HF2}, {"langle", &HE1}, {"rangle", &HF1}, {"lozenge", &HE0},
        {"clubsuit", &HA7}, {"diamondsuit", &HA8}, {"heartsuit", &HA9}, {"spadesuit", &HAA}}

    '通常フォント(立体)で名前をそのまま書く関数名
    Private Shared ReadOnly FuncName() As String = {
        "arccos", "arcsin", "arctan", "arg", "cos", "cosh", "cot", "coth", "csc", "deg", "det", "dim", "exp",
        "gcd", "hom", "inf", "ker", "lg", "lim", "liminf", "limsup", "ln", "log", "max", "min", "Pr", "sec",
        "sin", "sinh", "sup", "tan", "tanh"}

    ''' <summary>
    ''' Returns what a command writes: for a symbol (sym = True) the Symbol font code, as the
    ''' character itself below &amp;H80 and as a PostScript octal escape (\ooo) from &amp;H80 and for the
    ''' backslash, so the EPS gets the byte whatever the encoding; for a function name the name.
    ''' Nothing when the command is unknown.
    ''' </summary>
    Public Shared Function GetCommandStr(ByVal name As String, ByRef sym As Boolean) As String
        Dim code As Integer
        sym = SymCode.TryGetValue(name, code)
        If sym Then
            If code < &H80 AndAlso code <> &H5C Then Return ChrW(code).ToString
            Return "\" & Convert.ToString(code, 8)
        End If
        If Array.IndexOf(FuncName, name) >= 0 Then Return name
        Return Nothing
    End Function

    '8進表記(\ooo)を文字に戻す(画面表示用)
    Public Shared Function DecodeStr(ByVal str As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(str, "\\([0-7]{3})", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 8)).ToString)
    End Function

    '日本語など ASCII 以外の文字を含むなら True
    Public Shared Function CheckJapanese(ByVal str As String) As Boolean
        For Each c As Char In str
            If AscW(c) > &H7F Then Return True
        Next
        Return False
    End Function

End Class
