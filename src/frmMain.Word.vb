Partial Public Class frmMain
    Inherits Form

#Region "PS文字列構造体"
    ''' <summary>
    ''' One laid-out piece of text in a single font, size and lift; FlushWord creates its Fnt and
    ''' SF, and DrawFigWord disposes both after drawing it, so a TWord array can be drawn only once.
    ''' </summary>
    Private Structure TWord
        Public Str As String
        ''' <summary>
        ''' Symbol pieces are passed through clsSym.DecodeStr both when measured in FlushWord and
        ''' when drawn, so the width and the drawn glyphs come from the same string.
        ''' </summary>
        Public Kind As clsPSFont.EFONT
        Public Siz As Single
        Public Fnt As Font
        Public SF As StringFormat
        ''' <summary>
        ''' X is the advance within the line. FlushWord first sets Y relative to the baseline
        ''' (negative above it), and EndWordLine then adds the line top and ascent, so Y ends up
        ''' measured from the top of the text box. The height is asc + desc.
        ''' </summary>
        Public Ofs As RectangleF
        Public Rect As RectangleF
        ''' <summary>
        ''' Set only for horizontal pieces; vertical pieces keep 0.
        ''' </summary>
        Public BL As Single
    End Structure
#End Region

#Region "文字列図形"
    '文字コマンドの読み取り状態(組 {..} ごとに積む)
    Private Structure TWordState
        Public Bold As Boolean
        Public Siz As Single
        ''' <summary>
        ''' A positive value moves the piece up, because FlushWord subtracts it from Ofs.Y.
        ''' </summary>
        Public Rise As Single      '基準線からの持ち上げ
        ''' <summary>
        ''' A state with this flag is popped by PutWord after the next item is placed, or by the
        ''' closing brace of the group it applied to.
        ''' </summary>
        Public One As Boolean      '次の1文字(1コマンド)だけに効く
    End Structure
    'GetWordData の組み立て中の状態
    Private Structure TWordLayout
        Public W() As TWord, N As Integer           '断片とその数
        ''' <summary>
        ''' St(0) is the base state and is never popped, because every pop checks D &gt; 1.
        ''' </summary>
        Public St() As TWordState, D As Integer     '読み取り状態の積み重ねとその深さ
        ''' <summary>
        ''' The pending Buf characters all share Kind, Siz and Rise; any change to one of them
        ''' flushes Buf first.
        ''' </summary>
        Public Buf As String, Kind As clsPSFont.EFONT, Siz, Rise As Single '書きかけの断片とその書体・大きさ・持ち上げ
        ''' <summary>
        ''' Y adds up the line heights, so after the last line it is the total text height.
        ''' </summary>
        Public X, Y, Bw As Single                   '行内の送り、行の上端、全体の幅
        Public LineTop As Integer                   '今の行の最初の断片
        ''' <summary>
        ''' Asc and Desc give the height of a line that has no pieces.
        ''' </summary>
        Public Font As clsPSFont.EFONT, Asc, Desc As Single '元の書体と、その基準線より上と下の高さ
    End Structure

    ''' <summary>
    ''' Draws a text figure at s, turned by the unit vectors of u and v and stretched by zoom, and
    ''' sets u and v to the width and height of the text (at least 1) in their own directions.
    ''' </summary>
    Private Sub DrawFigWord(ByRef g As Graphics, ByRef br As Brush, ByRef zm As Single, ByRef ofs As Point, ByVal s As PointF, ByRef u As PointF, ByRef v As PointF, ByVal tStr As String, ByVal zoom As PointF, ByVal fontSize As Single, ByVal fontKind As clsPSFont.EFONT, ByVal useCommand As Boolean)
        Dim dw() As TWord = Nothing
        Dim dr As Integer
        Dim bx As SizeF
        Dim t As String
        Dim eu As New PointF(u.X / AbsVector(u), u.Y / AbsVector(u))
        Dim ev As New PointF(v.X / AbsVector(v), v.Y / AbsVector(v))

        ' The reset comes before GetWordData so that text is measured without the zoom or rotation
        ' of the previous figure.
        g.ResetTransform()
        GetWordData(g, dw, dr, bx, tStr, s, fontKind, fontSize, useCommand)
        ' Clamping to 1 keeps u and v non-zero even for an empty text. For example, a width of 0
        ' returns u as the unit vector eu.
        u = New PointF(eu.X * Math.Max(bx.Width, 1.0!), eu.Y * Math.Max(bx.Width, 1.0!))
        v = New PointF(ev.X * Math.Max(bx.Height, 1.0!), ev.Y * Math.Max(bx.Height, 1.0!))
        ' Each call prepends its transform, so a text point passes first through the matrix, then
        ' the move to s, then the zm scale, then the ofs shift.
        g.TranslateTransform(ofs.X, ofs.Y)
        g.ScaleTransform(zm, zm)
        g.TranslateTransform(s.X, s.Y)
        ' The text x axis maps to zoom.X·eu and the y axis to zoom.Y·ev. For example, with zoom
        ' (2, 1), eu (1, 0) and ev (0, 1), text is stretched twice as wide.
        Using mat As New System.Drawing.Drawing2D.Matrix(zoom.X * eu.X, zoom.X * eu.Y, zoom.Y * ev.X, zoom.Y * ev.Y, 0.0!, 0.0!)
            g.MultiplyTransform(mat)
        End Using
        For i As Integer = 0 To dr - 1
            t = dw(i).Str
            If dw(i).Kind = clsPSFont.EFONT.Symbol Then t = clsSym.DecodeStr(t)
            If (dw(i).SF.FormatFlags And StringFormatFlags.DirectionVertical) <> 0 Then
                '縦書きは DrawString で描く(AddString は縦の指定を無視して横に並べる)
                g.DrawString(t, dw(i).Fnt, br, New RectangleF(dw(i).Ofs.Location, dw(i).Rect.Size), dw(i).SF)
            Else
                '文字の輪郭を塗る(縦横の倍率が違っても送り幅が字形に合う)
                Using gp As New System.Drawing.Drawing2D.GraphicsPath
                    gp.AddString(t, dw(i).Fnt.FontFamily, CInt(dw(i).Fnt.Style), dw(i).Fnt.Size, New RectangleF(dw(i).Ofs.Location, dw(i).Rect.Size), dw(i).SF)
                    g.FillPath(br, gp)
                End Using
            End If
            dw(i).Fnt.Dispose()
            dw(i).SF.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Lays the text out into pieces of one font each, in figure units from the top left of the
    ''' text box, whose size comes back in br. Ofs is a piece's box, Rect its measured size (Rect.X:
    ''' the PostScript origin right of Ofs.X), BL the baseline below Ofs.Y. o is not needed.
    ''' </summary>
    Private Sub GetWordData(ByVal g As Graphics, ByRef dw() As TWord, ByRef dr As Integer, ByRef br As SizeF, ByVal tStr As String, ByVal o As PointF, ByVal fontKind As clsPSFont.EFONT, ByVal fontSize As Single, ByVal useCommand As Boolean)
        Dim L As New TWordLayout
        Dim s As String = tStr
        Dim i As Integer = 0
        Dim inMath As Boolean                   '$..$ の中

        ' A null text is treated as empty; it still yields one forced empty piece, so the box is
        ' one line high.
        If s Is Nothing Then s = ""
        '測るときと拡大して描くときの幅をそろえる
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        L.Buf = "" : L.Kind = fontKind : L.Siz = fontSize : L.Font = fontKind
        ' This font is built only to read the base ascent and descent for empty lines.
        GetWordFont(fontKind, fontSize, L.Asc, L.Desc).Dispose()
        ReDim L.St(0)
        L.St(0).Siz = fontSize
        L.D = 1

        ' Without commands, the whole string, including any $, { or \, becomes one piece in the
        ' base font.
        If Not useCommand Then
            L.Buf = s
        Else
            Do While i < s.Length
                Dim c As Char = s(i)
                ' A copy of the top state; a change to ns takes effect only when it is pushed.
                Dim ns As TWordState = L.St(L.D - 1)
                i += 1
                Select Case c
                    ' Inside math mode, spaces are dropped and letters are set italic.
                    Case "$"c
                        inMath = Not inMath
                    ' An explicit group is never auto-popped by PutWord; only the matching }
                    ' removes it.
                    Case "{"c
                        ns.One = False
                        ReDim Preserve L.St(L.D)
                        L.St(L.D) = ns : L.D += 1
                    ' A one-item state whose item was this group ends with it. For example, in
                    ' "^_{a}" the } pops the _ group and then the ^ state too.
                    Case "}"c
                        If L.D > 1 Then L.D -= 1
                        Do While L.D > 1 And L.St(L.D - 1).One
                            L.D -= 1
                        Loop
                    Case "^"c, "_"c
                        ' At size 10, ^ lifts by 4 and shrinks the size to 7, while _ lowers by 2.
                        ' A nested ^^ from 10 lifts 4 + 2.8 = 6.8 at size 4.9.
                        If c = "^"c Then ns.Rise += 0.4! * ns.Siz Else ns.Rise -= 0.2! * ns.Siz
                        ns.Siz *= 0.7!
                        PushWord(L, ns, s, i)
                    Case "\"c
                        '英字の続くかぎりがコマンド名、ほかは次の1文字(\\ は改行)
                        Dim j As Integer = i
                        Do While j < s.Length
                            If Not s(j) Like "[A-Za-z]" Then Exit Do
                            j += 1
                        Loop
                        ' When no letters follow, the name is the single next character: "\{"
                        ' gives "{" and "\\" gives "\". A backslash at the very end gives an empty
                        ' name.
                        If j = i And j < s.Length Then j += 1
                        Dim nm As String = s.Substring(i, j - i)
                        i = j
                        '後ろの空白1つは区切り
                        If i < s.Length Then
                            ' A space after a letter command or after a line break is eaten as a
                            ' separator; after "\{" it is kept as text.
                            If (nm = "\" Or nm Like "[A-Za-z]*") And s(i) = " "c Then i += 1
                        End If
                        If nm = "\" Then
                            EndWordLine(g, L)
                        ElseIf nm = "textbf" Then
                            ns.Bold = True
                            PushWord(L, ns, s, i)
                        Else
                            Dim sym As Boolean
                            ' sym comes back telling whether t should be set in the Symbol font;
                            ' PutWord then uses Symbol as the font kind.
                            Dim t As String = clsSym.GetCommandStr(nm, sym)
                            '未知のコマンドはそのまま、\{ \$ などは記号そのもの
                            If t Is Nothing Then
                                t = nm
                                If nm Like "[A-Za-z]*" Or nm = "" Then t = "\" & nm
                            End If
                            PutWord(g, L, t, False, sym)
                        End If
                    Case " "c
                        If Not inMath Then PutWord(g, L, " ", False, False)
                    Case Else
                        '数式中の英字は斜体(\textbf の中は立体の太字)
                        PutWord(g, L, c, inMath And Not ns.Bold And c Like "[A-Za-z]", False)
                End Select
            Loop
        End If
        ' The piece is forced only when nothing has been laid out yet, so every text has at least
        ' one measured piece.
        FlushWord(g, L, L.N = 0)
        EndWordLine(g, L)
        dw = L.W
        dr = L.N
        ' Width is the widest line; height is the sum of the line heights.
        br = New SizeF(L.Bw, L.Y)
    End Sub

    '書きかけの断片を測って足す(force なら空でも足す)
    Private Sub FlushWord(ByVal g As Graphics, ByRef L As TWordLayout, ByVal force As Boolean)
        Dim w As New TWord
        Dim asc, desc As Single
        Dim t As String = L.Buf

        ' Skipping empty buffers means back-to-back font changes add no empty pieces.
        If L.Buf = "" And Not force Then Exit Sub
        w.Str = L.Buf : w.Kind = L.Kind : w.Siz = L.Siz
        w.Fnt = GetWordFont(L.Kind, L.Siz, asc, desc)
        ' GenericTypographic drops the extra padding, so piece widths add up exactly.
        ' MeasureTrailingSpaces keeps a trailing space in the width, so the next piece does not
        ' overlap it.
        w.SF = New StringFormat(StringFormat.GenericTypographic)
        w.SF.FormatFlags = w.SF.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap
        If L.Kind = clsPSFont.EFONT.Ryumin_V Or L.Kind = clsPSFont.EFONT.Gothic_V Then
            w.SF.FormatFlags = w.SF.FormatFlags Or StringFormatFlags.DirectionVertical
        End If
        If L.Kind = clsPSFont.EFONT.Symbol Then t = clsSym.DecodeStr(t)
        Dim sz As SizeF = g.MeasureString(t, w.Fnt, PointF.Empty, w.SF)
        If (w.SF.FormatFlags And StringFormatFlags.DirectionVertical) <> 0 Then
            ' A vertical piece is placed entirely above the baseline, and Rect.X marks its
            ' horizontal centre.
            asc = sz.Height : desc = 0.0!
            w.Rect = New RectangleF(sz.Width / 2.0!, 0.0!, sz.Width, sz.Height)
        Else
            w.Rect = New RectangleF(0.0!, 0.0!, sz.Width, sz.Height)
            w.BL = asc
        End If
        'Y は行の基準線から。行を閉じるときに基準線の位置を足す
        w.Ofs = New RectangleF(L.X, -L.Rise - asc, sz.Width, asc + desc)
        L.X += sz.Width
        ReDim Preserve L.W(L.N)
        L.W(L.N) = w : L.N += 1
        L.Buf = ""
    End Sub

    '行を閉じる: 行の断片を基準線にそろえて行の位置へ下ろす
    Private Sub EndWordLine(ByVal g As Graphics, ByRef L As TWordLayout)
        Dim a, d As Single

        FlushWord(g, L, False)
        ' An empty line takes the base font's height; otherwise a and d start at 0 and grow from
        ' the pieces.
        If L.LineTop = L.N Then a = L.Asc : d = L.Desc '空の行
        For j As Integer = L.LineTop To L.N - 1
            ' a is the largest height above the baseline and d the largest depth below it, so a
            ' raised piece increases a and a lowered one increases d.
            a = Math.Max(a, -L.W(j).Ofs.Y)
            d = Math.Max(d, L.W(j).Ofs.Bottom)
        Next
        For j As Integer = L.LineTop To L.N - 1
            ' The line's baseline is placed at L.Y + a from the top of the box.
            L.W(j).Ofs.Y += L.Y + a
        Next
        L.Y += a + d : L.Bw = Math.Max(L.Bw, L.X) : L.X = 0.0! : L.LineTop = L.N
    End Sub

    '文字列を今の状態の書体で足し、次の1文字だけに効く状態を外す
    Private Sub PutWord(ByVal g As Graphics, ByRef L As TWordLayout, ByVal t As String, ByVal italic As Boolean, ByVal sym As Boolean)
        Dim ws As TWordState = L.St(L.D - 1)
        ' Symbol is the result when sym is set; otherwise the kind comes from the base font.
        Dim k As clsPSFont.EFONT = clsPSFont.EFONT.Symbol

        ' Styles are worked out from the original font L.Font, not the current piece's font, so
        ' bold and italic always stay within the same family.
        If Not sym Then k = GetWordKind(L.Font, ws.Bold, italic)
        If k <> L.Kind Or ws.Siz <> L.Siz Or ws.Rise <> L.Rise Then
            FlushWord(g, L, False)
            L.Kind = k : L.Siz = ws.Siz : L.Rise = ws.Rise
        End If
        L.Buf &= t
        ' Every stacked one-item state is popped at once, so "^^a" ends both lifts after the a.
        Do While L.D > 1 And L.St(L.D - 1).One
            L.D -= 1
        Loop
    End Sub

    '状態を積む。直後が { ならその組の終わりまで、でなければ次の1文字だけに効く
    Private Sub PushWord(ByRef L As TWordLayout, ByVal ns As TWordState, ByVal s As String, ByRef i As Integer)
        ' With "^{2}", the { is consumed here and the state lasts until }; with "^2" it lasts for
        ' the 2 only.
        ns.One = True
        If i < s.Length Then
            If s(i) = "{"c Then ns.One = False : i += 1
        End If
        ReDim Preserve L.St(L.D)
        L.St(L.D) = ns : L.D += 1
    End Sub

    '書体と大きさからフォントを作り、基準線より上(asc)と下(desc)の高さを返す
    Private Function GetWordFont(ByVal kind As clsPSFont.EFONT, ByVal siz As Single, ByRef asc As Single, ByRef desc As Single) As Font
        ' Pixel units make the em size equal to siz in figure units.
        Dim fnt As New Font(psFont.GetFontName(kind), siz, psFont.GetFontStyle(kind), GraphicsUnit.Pixel)
        Dim em As Single = fnt.FontFamily.GetEmHeight(fnt.Style)
        ' For example, siz 10 with em 1000 and cell ascent 800 gives asc 8.
        asc = siz * fnt.FontFamily.GetCellAscent(fnt.Style) / em
        desc = siz * fnt.FontFamily.GetCellDescent(fnt.Style) / em
        Return fnt
    End Function

    '太字・斜体の書体。4書体(標準,太字,斜体,太字斜体の順)のそろった系列のほかは元のまま
    Private Function GetWordKind(ByVal kind As clsPSFont.EFONT, ByVal bold As Boolean, ByVal italic As Boolean) As clsPSFont.EFONT
        Dim n As Integer = CInt(kind)
        Dim top As Integer
        ' This relies on the enum order: kinds up to Times_BI come in groups of four from 0, and
        ' AvantGarde_B..Palatino_BI come in groups of four starting at AvantGarde_B.
        If n <= CInt(clsPSFont.EFONT.Times_BI) Then
            top = n - n Mod 4
        ElseIf n >= CInt(clsPSFont.EFONT.AvantGarde_B) And n <= CInt(clsPSFont.EFONT.Palatino_BI) Then
            top = n - (n - CInt(clsPSFont.EFONT.AvantGarde_B)) Mod 4
        Else
            Return kind
        End If
        ' n becomes the style offset within the group (0 to 3). Flags are only ORed in, so a base
        ' font that is already bold stays bold; for example, offset 0 with bold and italic gives
        ' offset 3.
        n -= top
        If bold Then n = n Or 1
        If italic Then n = n Or 2
        Return CType(top + n, clsPSFont.EFONT)
    End Function
#End Region

End Class
