''' <summary>
''' 文字コマンド(TeX 風)の記号表。記号は Symbol フォントの文字コードで持つ。
''' </summary>
Public Class clsSym

    'コマンド名と、同じ順にその Symbol フォントの文字コード
    Private Shared ReadOnly SymName() As String = {
        "alpha", "beta", "gamma", "delta", "epsilon", "zeta", "eta", "theta", "iota", "kappa", "lambda",
        "mu", "nu", "xi", "pi", "rho", "sigma", "tau", "upsilon", "phi", "chi", "psi", "omega", "vartheta",
        "varpi", "varsigma", "varphi", "Gamma", "Delta", "Theta", "Lambda", "Xi", "Pi", "Sigma", "Upsilon",
        "Phi", "Psi", "Omega", "pm", "times", "div", "cap", "cup", "vee", "wedge", "oplus", "otimes",
        "cdot", "bullet", "ast", "le", "leq", "ge", "geq", "subset", "subseteq", "supset", "supseteq", "in",
        "notin", "ni", "equiv", "approx", "cong", "neq", "ne", "propto", "perp", "sim", "mid", "leftarrow",
        "uparrow", "rightarrow", "to", "downarrow", "leftrightarrow", "Leftarrow", "Uparrow", "Rightarrow",
        "Downarrow", "Leftrightarrow", "Re", "Im", "aleph", "wp", "partial", "infty", "angle", "nabla",
        "forall", "exists", "emptyset", "neg", "lnot", "prime", "ldots", "therefore", "surd", "sum", "prod",
        "int", "langle", "rangle", "lozenge", "clubsuit", "diamondsuit", "heartsuit", "spadesuit"}
    ''' <summary>
    ''' Paired with SymName by index, so both arrays must keep the same length and order. Aliases
    ''' such as le and leq repeat a code.
    ''' </summary>
    Private Shared ReadOnly SymCode() As Integer = {
        &H61, &H62, &H67, &H64, &H65, &H7A, &H68, &H71, &H69, &H6B, &H6C, &H6D, &H6E, &H78, &H70, &H72,
        &H73, &H74, &H75, &H66, &H63, &H79, &H77, &H4A, &H76, &H56, &H6A, &H47, &H44, &H51, &H4C, &H58,
        &H50, &H53, &HA1, &H46, &H59, &H57, &HB1, &HB4, &HB8, &HC7, &HC8, &HDA, &HD9, &HC5, &HC4, &HD7,
        &HB7, &H2A, &HA3, &HA3, &HB3, &HB3, &HCC, &HCD, &HC9, &HCA, &HCE, &HCF, &H27, &HBA, &HBB, &H40,
        &HB9, &HB9, &HB5, &H5E, &H7E, &H7C, &HAC, &HAD, &HAE, &HAE, &HAF, &HAB, &HDC, &HDD, &HDE, &HDF,
        &HDB, &HC2, &HC1, &HC0, &HC3, &HB6, &HA5, &HD0, &HD1, &H22, &H24, &HC6, &HD8, &HD8, &HA2, &HBC,
        &H5C, &HD6, &HE5, &HD5, &HF2, &HE1, &HF1, &HE0, &HA7, &HA8, &HA9, &HAA}

    '通常フォント(立体)で名前をそのまま書く関数名
    Private Shared ReadOnly FuncName() As String = {
        "arccos", "arcsin", "arctan", "arg", "cos", "cosh", "cot", "coth", "csc", "deg", "det", "dim", "exp",
        "gcd", "hom", "inf", "ker", "lg", "lim", "liminf", "limsup", "ln", "log", "max", "min", "Pr", "sec",
        "sin", "sinh", "sup", "tan", "tanh"}

    '記号なら sym = True で Symbol の文字(&H80 以上と \ は EPS にそのバイトが出るよう 8進表記 \ooo)、
    '関数名なら名前そのもの、未知のコマンドなら Nothing を返す
    Public Shared Function GetCommandStr(ByVal name As String, ByRef sym As Boolean) As String
        ' The match is exact and case-sensitive, so "Gamma" and "gamma" are separate entries.
        Dim n As Integer = Array.IndexOf(SymName, name)
        ' sym is assigned on every call. It is False for function names and for unknown names.
        sym = n >= 0
        If sym Then
            ' Example: &H61 comes back as one character. &HB1 = 177 = 2·64+6·8+1 comes back as
            ' "\261", and &H5C comes back as "\134".
            If SymCode(n) < &H80 And SymCode(n) <> &H5C Then Return ChrW(SymCode(n)).ToString
            Return "\" & Convert.ToString(SymCode(n), 8)
        End If
        ' Function names come back unchanged with sym False.
        If Array.IndexOf(FuncName, name) >= 0 Then Return name
        Return Nothing
    End Function

    '8進表記(\ooo)を文字に戻す(画面表示用)
    Public Shared Function DecodeStr(ByVal str As String) As String
        ' Reverses the escaping of GetCommandStr: a backslash followed by exactly three octal
        ' digits becomes one character.
        Dim r As String = ""
        Dim o As String
        Dim i As Integer = 0
        Do While i < str.Length
            o = ""
            ' Reads four characters only when they exist. Otherwise o stays empty and the
            ' remaining characters are copied as they are.
            If i + 3 < str.Length Then o = str.Substring(i, 4)
            ' In Like, "\" is an ordinary character. Example: "\261" becomes character 177, while
            ' "\12" or a lone "\" is copied unchanged.
            If o Like "\[0-7][0-7][0-7]" Then
                r &= ChrW(Convert.ToInt32(o.Substring(1), 8)) : i += 4
            Else
                r &= str(i) : i += 1
            End If
        Loop
        Return r
    End Function

    '日本語など ASCII 以外の文字を含むなら True
    Public Shared Function CheckJapanese(ByVal str As String) As Boolean
        ' Any character above &H7F counts, not only Japanese. An empty string gives False.
        For Each c As Char In str
            If AscW(c) > &H7F Then Return True
        Next
        Return False
    End Function

End Class
