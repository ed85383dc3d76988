Partial Public Class frmMain
    Inherits Form

#Region "PS文字列構造体"
    ''' <summary>
    ''' Value type: an element read from a list is a copy, so edits must be stored back.
    ''' </summary>
    Private Structure TWord
        Public Str As String
        Public Kind As clsPSFont.EFONT
        Public Siz As Single
        Public Fnt As Font
        Public SF As StringFormat
        Public Ofs As RectangleF
        Public Rect As RectangleF
        Public BL As Single
    End Structure
#End Region

#Region "文字列図形"
    '文字コマンドの読み取り状態(組 {..} ごとに積む)
    Private Structure TWordState
        Public Bold As Boolean
        Public Siz As Single
        Public Rise As Single      '基準線からの持ち上げ
        Public One As Boolean      '次の1文字(1コマンド)だけに効く
    End Structure

    ''' <summary>
    ''' Draws a text figure at s, turned by the unit vectors of u and v and stretched by zoom, and
    ''' sets u and v to the width and height of the text (at least 1) in their own directions.
    ''' </summary>
    Private Sub DrawFigWord(ByRef g As Graphics, ByRef br As Brush, ByRef zm As Single, ByRef ofs As Point, ByVal s As PointF, ByRef u As PointF, ByRef v As PointF, ByVal tStr As String, ByVal zoom As PointF, ByVal fontSize As Single, ByVal fontKind As clsPSFont.EFONT, ByVal useCommand As Boolean)
        Dim dw() As TWord = Nothing
        Dim dr As Integer
        Dim bx As SizeF
        Dim eu As New PointF(u.X / AbsVector(u), u.Y / AbsVector(u))
        Dim ev As New PointF(v.X / AbsVector(v), v.Y / AbsVector(v))

        GetWordData(g, dw, dr, bx, tStr, s, fontKind, fontSize, useCommand)
        u = New PointF(eu.X * Math.Max(bx.Width, 1.0!), eu.Y * Math.Max(bx.Width, 1.0!))
        v = New PointF(ev.X * Math.Max(bx.Height, 1.0!), ev.Y * Math.Max(bx.Height, 1.0!))
        g.ResetTransform()
        g.TranslateTransform(ofs.X, ofs.Y)
        g.ScaleTransform(zm, zm)
        g.TranslateTransform(s.X, s.Y)
        Using mat As New System.Drawing.Drawing2D.Matrix(zoom.X * eu.X, zoom.X * eu.Y, zoom.Y * ev.X, zoom.Y * ev.Y, 0.0!, 0.0!)
            g.MultiplyTransform(mat)
        End Using
        For i As Integer = 0 To dr - 1
            '文字の輪郭を塗る(縦横の倍率が違っても送り幅が字形に合う)
            Using gp As New System.Drawing.Drawing2D.GraphicsPath
                gp.AddString(If(dw(i).Kind = clsPSFont.EFONT.Symbol, clsSym.DecodeStr(dw(i).Str), dw(i).Str), dw(i).Fnt.FontFamily, CInt(dw(i).Fnt.Style), dw(i).Fnt.Size, New RectangleF(dw(i).Ofs.Location, dw(i).Rect.Size), dw(i).SF)
                g.FillPath(br, gp)
            End Using
            dw(i).Fnt.Dispose()
            dw(i).SF.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Lays the text out into pieces of one font each, in figure units (points: a piece of size
    ''' Siz has an em of Siz units), from the top left of the text box, whose size comes back in br.
    ''' Ofs is the piece's box (left, top, advance, ascent + descent), Rect its measured size with
    ''' Rect.X the offset of the PostScript origin from Ofs.X, and BL the offset of that origin (the
    ''' baseline) below Ofs.Y; vertical fonts have it at the top centre. Without useCommand the whole
    ''' text is one piece. Symbol pieces hold codes as clsSym.GetCommandStr gives them. There is
    ''' always at least one piece. o is not needed.
    ''' </summary>
    Private Sub GetWordData(ByVal g As Graphics, ByRef dw() As TWord, ByRef dr As Integer, ByRef br As SizeF, ByVal tStr As String, ByVal o As PointF, ByVal fontKind As clsPSFont.EFONT, ByVal fontSize As Single, ByVal useCommand As Boolean)
        Dim pcs As New List(Of TWord)
        Dim st As New Stack(Of TWordState)
        Dim s As String = If(tStr, "")
        Dim i As Integer = 0
        Dim buf As String = ""                  '書きかけの断片とその書体・大きさ・持ち上げ
        Dim bk As clsPSFont.EFONT = fontKind
        Dim bs As Single = fontSize
        Dim bRise As Single = 0.0!
        Dim x, y, bw As Single                  '行内の送り、行の上端、全体の幅
        Dim lineTop As Integer = 0              '今の行の最初の断片
        Dim baseAsc, baseDesc As Single
        Dim inMath As Boolean                   '$..$ の中

        '測るときと拡大して描くときの幅をそろえる
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        GetWordFont(fontKind, fontSize, baseAsc, baseDesc).Dispose()
        st.Push(New TWordState With {.Siz = fontSize})

        Dim flush As Action(Of Boolean) =
            Sub(force As Boolean)
                If buf = "" AndAlso Not force Then Exit Sub
                Dim w As New TWord
                Dim asc, desc As Single
                w.Str = buf : w.Kind = bk : w.Siz = bs
                w.Fnt = GetWordFont(bk, bs, asc, desc)
                w.SF = New StringFormat(StringFormat.GenericTypographic)
                w.SF.FormatFlags = w.SF.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap
                If bk = clsPSFont.EFONT.Ryumin_V OrElse bk = clsPSFont.EFONT.Gothic_V Then
                    w.SF.FormatFlags = w.SF.FormatFlags Or StringFormatFlags.DirectionVertical
                End If
                Dim sz As SizeF = g.MeasureString(If(bk = clsPSFont.EFONT.Symbol, clsSym.DecodeStr(buf), buf), w.Fnt, PointF.Empty, w.SF)
                If (w.SF.FormatFlags And StringFormatFlags.DirectionVertical) <> 0 Then
                    asc = sz.Height : desc = 0.0!
                    w.Rect = New RectangleF(sz.Width / 2.0!, 0.0!, sz.Width, sz.Height)
                Else
                    w.Rect = New RectangleF(0.0!, 0.0!, sz.Width, sz.Height)
                    w.BL = asc
                End If
                'Y は行の基準線から。行を閉じるときに基準線の位置を足す
                w.Ofs = New RectangleF(x, -bRise - asc, sz.Width, asc + desc)
                x += sz.Width
                pcs.Add(w)
                buf = ""
            End Sub
        Dim endLine As Action =
            Sub()
                flush(False)
                Dim a, d As Single
                If lineTop = pcs.Count Then a = baseAsc : d = baseDesc '空の行
                For j As Integer = lineTop To pcs.Count - 1
                    a = Math.Max(a, -pcs(j).Ofs.Y)
                    d = Math.Max(d, pcs(j).Ofs.Bottom)
                Next
                For j As Integer = lineTop To pcs.Count - 1
                    Dim w As TWord = pcs(j)
                    w.Ofs.Y += y + a
                    pcs(j) = w
                Next
                y += a + d : bw = Math.Max(bw, x) : x = 0.0! : lineTop = pcs.Count
            End Sub
        Dim put As Action(Of String, Boolean, Boolean) =
            Sub(t As String, italic As Boolean, sym As Boolean)
                Dim ws As TWordState = st.Peek()
                Dim k As clsPSFont.EFONT = If(sym, clsPSFont.EFONT.Symbol, GetWordKind(fontKind, ws.Bold, italic))
                If k <> bk OrElse ws.Siz <> bs OrElse ws.Rise <> bRise Then
                    flush(False)
                    bk = k : bs = ws.Siz : bRise = ws.Rise
                End If
                buf &= t
                Do While st.Count > 1 AndAlso st.Peek().One
                    st.Pop()
                Loop
            End Sub
        Dim push As Action(Of TWordState) =
            Sub(ns As TWordState)
                '直後が { ならその組の終わりまで、でなければ次の1文字だけに効く
                ns.One = Not (i < s.Length AndAlso s(i) = "{"c)
                If Not ns.One Then i += 1
                st.Push(ns)
            End Sub

        If Not useCommand Then
            buf = s
        Else
            Do While i < s.Length
                Dim c As Char = s(i)
                Dim ns As TWordState = st.Peek()
                i += 1
                Select Case c
                    Case "$"c
                        inMath = Not inMath
                    Case "{"c
                        ns.One = False
                        st.Push(ns)
                    Case "}"c
                        If st.Count > 1 Then st.Pop()
                        Do While st.Count > 1 AndAlso st.Peek().One
                            st.Pop()
                        Loop
                    Case "^"c, "_"c
                        ns.Rise += If(c = "^"c, 0.4!, -0.2!) * ns.Siz
                        ns.Siz *= 0.7!
                        push(ns)
                    Case "\"c
                        '英字の続くかぎりがコマンド名、ほかは次の1文字(\\ は改行)
                        Dim j As Integer = i
                        Do While j < s.Length AndAlso s(j) Like "[A-Za-z]"
                            j += 1
                        Loop
                        If j = i AndAlso j < s.Length Then j += 1
                        Dim nm As String = s.Substring(i, j - i)
                        i = j
                        '後ろの空白1つは区切り
                        If (nm = "\" OrElse nm Like "[A-Za-z]*") AndAlso i < s.Length AndAlso s(i) = " "c Then i += 1
                        If nm = "\" Then
                            endLine()
                        ElseIf nm = "textbf" Then
                            ns.Bold = True
                            push(ns)
                        Else
                            Dim sym As Boolean
                            Dim t As String = clsSym.GetCommandStr(nm, sym)
                            '未知のコマンドはそのまま、\{ \$ などは記号そのもの
                            If t Is Nothing Then t = If(nm Like "[A-Za-z]*" OrElse nm = "", "\" & nm, nm)
                            put(t, False, sym)
                        End If
                    Case " "c
                        If Not inMath Then put(" ", False, False)
                    Case Else
                        '数式中の英字は斜体(\textbf の中は立体の太字)
                        put(c, inMath AndAlso Not ns.Bold AndAlso c Like "[A-Za-z]", False)
                End Select
            Loop
        End If
        flush(pcs.Count = 0)
        endLine()
        dw = pcs.ToArray()
        dr = pcs.Count
        br = New SizeF(bw, y)
    End Sub

    '書体と大きさからフォントを作り、基準線より上(asc)と下(desc)の高さを返す
    Private Function GetWordFont(ByVal kind As clsPSFont.EFONT, ByVal siz As Single, ByRef asc As Single, ByRef desc As Single) As Font
        Dim fnt As New Font(psFont.GetFontName(kind), siz, psFont.GetFontStyle(kind), GraphicsUnit.Pixel)
        Dim em As Single = fnt.FontFamily.GetEmHeight(fnt.Style)
        asc = siz * fnt.FontFamily.GetCellAscent(fnt.Style) / em
        desc = siz * fnt.FontFamily.GetCellDescent(fnt.Style) / em
        Return fnt
    End Function

    '太字・斜体の書体。4書体(標準,太字,斜体,太字斜体の順)のそろった系列のほかは元のまま
    Private Function GetWordKind(ByVal kind As clsPSFont.EFONT, ByVal bold As Boolean, ByVal italic As Boolean) As clsPSFont.EFONT
        Dim n As Integer = CInt(kind)
        Dim top As Integer
        If n <= CInt(clsPSFont.EFONT.Times_BI) Then
            top = n - n Mod 4
        ElseIf n >= CInt(clsPSFont.EFONT.AvantGarde_B) AndAlso n <= CInt(clsPSFont.EFONT.Palatino_BI) Then
            top = n - (n - CInt(clsPSFont.EFONT.AvantGarde_B)) Mod 4
        Else
            Return kind
        End If
        Return CType(top + ((n - top) Or If(bold, 1, 0) Or If(italic, 2, 0)), clsPSFont.EFONT)
    End Function
#End Region

End Class
