' Reads two older text drawing formats into the form's shared Fig and Par arrays and their FigNum
' and ParNum counts, and helps export the drawing as an image or as EPS text. LoadFig_ replaces
' the whole document, while LoadPar_ appends one part file's figures after the existing ones and
' shifts that file's part start indexes to match. Both readers turn each old record into the
' current shape through the clsOldVer helpers: an origin plus U and V vectors, line width 1, then
' CheckFigArea. SaveBmp draws at triple size and shrinks onto a white canvas, and the two string
' functions build hex and escaped text.
Imports drawork.mdlMain

Partial Public Class frmMain

    Inherits System.Windows.Forms.Form

    '';;;;<<<<------------------------- For Version up 2011.04.19
    '';;;;;;------------------------- For Version up ? 

#Region "保存/読み込み"

    '***********************************************************
    'ファイルを読み込む
    '   引　数  Ｆstr   ファイル名
    '   戻り値  なし
    '   機　能  ファイルを読み込む
    '***********************************************************
    Private Sub LoadFig_(ByVal FStr As String)
        ' ElemKind receives the stored kind code; AllocNewFigure turns it into a figure object,
        ' and the Select below branches on that object's FKind.
        Dim ElemKind As clsFigure.EFKIND
        Dim i, j As Integer
        Dim f As Integer

        f = FreeFile()
        FileSystem.FileOpen(f, FStr, OpenMode.Input)
        ' Input reads the delimited fields strictly in file order, so every record must be read
        ' field by field exactly as written; one field out of step shifts all later reads.
        Input(f, Siz.Width)
        Input(f, Siz.Height)
        Input(f, FigNum)

        ' With no figures, the part list is not read and the current parts are dropped.
        If FigNum = 0 Then
            Fig = Nothing
            Par = Nothing
            ParNum = 0
        Else
            ' Fig is resized to exactly FigNum slots, dropping any figures loaded before.
            ReDim Fig(FigNum - 1)

            For i = 0 To FigNum - 1
                Input(f, ElemKind)    '図形の種類ｺｰﾄﾞ
                Fig(i) = clsFigure.AllocNewFigure(ElemKind)
                With Fig(i)
                    Select Case .FKind
                        Case clsFigure.EFKIND.FLINE
                            '図形固有ﾃﾞｰﾀ
                            Input(f, .PNum)     ' point數(=2)
                            ' Old style codes are mapped by clsOldVer.ChangeFStyle; width is not
                            ' stored, so it is fixed at 1.
                            Input(f, .FStyle)
                            .FStyle = clsOldVer.ChangeFStyle(.FStyle)
                            .LWidth = 1

                            ' .P is sized from the stored point count, so PNum 2 gives P(0) and
                            ' P(1); a count of 0 gives an empty array and the loop reads nothing.
                            ReDim .P(.PNum - 1)    ' 頂点
                            For j = 0 To .PNum - 1
                                Input(f, .P(j).X)
                                Input(f, .P(j).Y)
                            Next j

                            '色設定
                            Input(f, .SColor)   '枠の色,文字色
                            Input(f, .FColor)   '内部の色
                        Case clsFigure.EFKIND.FELLIPSE
                            ' Must Set `U` and `V` vertor
                            Input(f, .O.X)
                            ' The second stored point is turned into edge vectors relative to the
                            ' origin, whatever the trailing comments call it: a record 10,20,40,50
                            ' gives O=(10,20), U=(30,0), V=(0,30).
                            Input(f, .O.Y)
                            Input(f, .U.X)   '中心座標
                            .U.X = .U.X - Fig(i).O.X
                            .U.Y = 0
                            Input(f, .V.Y)   '半径
                            .V.X = 0
                            .V.Y = .V.Y - Fig(i).O.Y
                            Input(f, .FStyle)
                            .FStyle = clsOldVer.ChangeFStyle(.FStyle)
                            .LWidth = 1
                            ' No angles are stored; the ellipse is whole.
                            .AngleE = 360
                            '色設定
                            Input(f, .SColor)   '枠の色,文字色
                            Input(f, .FColor)   '内部の色
                        Case clsFigure.EFKIND.FRECTANGLE
                            Input(f, .O.X)
                            Input(f, .O.Y)
                            Input(f, .U.X)   '中心座標
                            .U.X = .U.X - Fig(i).O.X
                            .U.Y = 0
                            Input(f, .V.Y)   '半径
                            .V.X = 0
                            .V.Y = .V.Y - Fig(i).O.Y
                            Input(f, .FStyle)
                            .FStyle = clsOldVer.ChangeFStyle(.FStyle)
                            .LWidth = 1
                            ' After the same corner conversion as the ellipse, one extra point is
                            ' read into .P(0) without resizing .P, so the allocated rectangle must
                            ' already hold a P element.
                            For j = 0 To 0
                                Input(f, .P(j).X)
                                Input(f, .P(j).Y)
                            Next j
                            '色設定
                            Input(f, .SColor)   '枠の色,文字色
                            Input(f, .FColor)   '内部の色
                        Case clsFigure.EFKIND.FWORD

                            Input(f, .O.X)
                            Input(f, .O.Y)     ' 左上座標
                            Input(f, .FStyle)
                            .FStyle = clsOldVer.ChangeFStyleWord(.FStyle)
                            Input(f, .TStr)     ' 文字列
                            Input(f, .PNum)     ' 回転
                            ' The rotation code picks quarter turns for U and V: 0 gives
                            ' U=(1,0),V=(0,1) and 1 gives U=(0,-1),V=(1,0); 4 to 7 repeat 0 to 3.
                            ' Any other value leaves U and V as allocated.
                            Select Case .PNum
                                Case 0, 4
                                    .U.X = 1
                                    .U.Y = 0
                                    .V.X = 0
                                    .V.Y = 1
                                Case 1, 5
                                    .U.X = 0
                                    .U.Y = -1
                                    .V.X = 1
                                    .V.Y = 0
                                Case 2, 6
                                    .U.X = -1
                                    .U.Y = 0
                                    .V.X = 0
                                    .V.Y = -1
                                Case 3, 7
                                    .U.X = 0
                                    .U.Y = 1
                                    .V.X = -1
                                    .V.Y = 0
                            End Select

                            Input(f, .FontSize)  ' ﾌｫﾝﾄのｻｲｽﾞ
                            Input(f, .FontKind)  ' ﾌｫﾝﾄの種類
                            ' The old font number goes through ChangeFontNumber as an Integer and
                            ' is cast back to clsPSFont.EFONT.
                            .FontKind = CType(clsOldVer.ChangeFontNumber(CInt(.FontKind), 0, 5), clsPSFont.EFONT)
                            ' Codes 4 to 7 mean a mirrored string, so they flip the X zoom to -1;
                            ' PNum keeps the raw rotation code.
                            If .PNum < 4 Then
                                .Zoom = New PointF(1, 1)
                            Else
                                .Zoom = New PointF(-1, 1)
                            End If
                            '色設定
                            Input(f, .FColor)   '文字色

                        ' These kinds read no fields, so their record is just the kind code.
                        Case clsFigure.EFKIND.FNOTHING, clsFigure.EFKIND.FFUNC

                    End Select
                    ' Called only once every field is filled in, so it sees the final geometry.
                    .CheckFigArea()
                End With
            Next
            ' The part table follows the figures: each entry is a start index SI into Fig and a
            ' figure count PFNum.
            Input(f, ParNum)
            If ParNum = 0 Then
                Par = Nothing
            Else
                ReDim Par(ParNum - 1)
                For i = 0 To ParNum - 1
                    Input(f, Par(i).SI)        '登録図形
                    Input(f, Par(i).PFNum)     '図形の個数
                Next
            End If
        End If
        FileSystem.FileClose(f)
    End Sub
    '***********************************************************
    '部品ファイルを読み込む
    '   引　数  FStr As String 　　　　ファイル名
    '   戻り値  なし
    '   機　能  部品ファイルを読み込む
    '***********************************************************
    Private Sub LoadPar_(ByVal FStr As String)
        Dim ElemKind As clsFigure.EFKIND
        Dim i, j As Integer
        Dim temp As Integer
        ' FreeFile gives a file number not in use; every Input below reads through it until the
        ' close.
        Dim f As Integer = FreeFile()

        FileSystem.FileOpen(f, FStr, OpenMode.Input)

        ' The part file's width and height are read only to skip them; the current page size is
        ' kept.
        Input(f, temp)  ' 文書の幅
        Input(f, temp)  ' 文書の高さ
        Input(f, temp)  ' 図形要素総数

        ' A file with no figures changes nothing, and the rest of it is not read.
        If temp > 0 Then         ' / 0 or 1

            ' A new part entry covers the appended block, starting at the old FigNum: with FigNum
            ' 5 and 3 stored figures, SI=5, PFNum=3, FigNum becomes 8 and the figures fill Fig(5)
            ' to Fig(7).
            ParNum = ParNum + 1
            ReDim Preserve Par(ParNum - 1)

            Par(ParNum - 1).PFNum = temp      '図形の個数
            Par(ParNum - 1).SI = FigNum        '登録図形

            FigNum = FigNum + Par(ParNum - 1).PFNum

            ' Preserve keeps the figures already loaded; only the new slots are filled below.
            ReDim Preserve Fig(FigNum - 1)
            ' Record parsing here repeats LoadFig_ case for case, so a change to the old format
            ' must be made in both readers.
            For i = Par(ParNum - 1).SI To FigNum - 1
                Input(f, ElemKind)    '図形の種類ｺｰﾄﾞ
                Fig(i) = clsFigure.AllocNewFigure(ElemKind)
                With Fig(i)
                    Select Case .FKind
                        Case clsFigure.EFKIND.FLINE
                            '図形固有ﾃﾞｰﾀ

                            Input(f, .PNum)     ' point數(=2)
                            Input(f, .FStyle)
                            .FStyle = clsOldVer.ChangeFStyle(.FStyle)
                            .LWidth = 1

                            ReDim .P(.PNum - 1)    ' 頂点
                            For j = 0 To .PNum - 1
                                Input(f, .P(j).X)
                                Input(f, .P(j).Y)
                            Next j

                            '色設定
                            Input(f, .SColor)   '枠の色,文字色
                            Input(f, .FColor)   '内部の色

                        Case clsFigure.EFKIND.FELLIPSE

                            ' Must Set `U` and `V` vertor
                            Input(f, .O.X)
                            Input(f, .O.Y)
                            Input(f, .U.X)   '中心座標
                            .U.X = .U.X - Fig(i).O.X
                            .U.Y = 0
                            Input(f, .V.Y)   '半径
                            .V.X = 0
                            .V.Y = .V.Y - Fig(i).O.Y
                            Input(f, .FStyle)
                            .FStyle = clsOldVer.ChangeFStyle(.FStyle)
                            .LWidth = 1
                            .AngleE = 360

                            '色設定
                            Input(f, .SColor)   '枠の色,文字色
                            Input(f, .FColor)   '内部の色


                        Case clsFigure.EFKIND.FRECTANGLE

                            Input(f, .O.X)
                            Input(f, .O.Y)
                            Input(f, .U.X)   '中心座標
                            .U.X = .U.X - Fig(i).O.X
                            .U.Y = 0
                            Input(f, .V.Y)   '半径
                            .V.X = 0
                            .V.Y = .V.Y - Fig(i).O.Y
                            Input(f, .FStyle)
                            .FStyle = clsOldVer.ChangeFStyle(.FStyle)
                            .LWidth = 1

                            For j = 0 To 0
                                Input(f, .P(j).X)
                                Input(f, .P(j).Y)
                            Next j

                            '色設定
                            Input(f, .SColor)   '枠の色,文字色
                            Input(f, .FColor)   '内部の色

                        Case clsFigure.EFKIND.FWORD

                            Input(f, .O.X)
                            Input(f, .O.Y)     ' 左上座標
                            Input(f, .FStyle)
                            .FStyle = clsOldVer.ChangeFStyleWord(.FStyle)
                            Input(f, .TStr)     ' 文字列
                            Input(f, .PNum)     ' 回転再構築
                            Select Case .PNum
                                Case 0, 4
                                    .U.X = 1
                                    .U.Y = 0
                                    .V.X = 0
                                    .V.Y = 1
                                Case 1, 5
                                    .U.X = 0
                                    .U.Y = -1
                                    .V.X = 1
                                    .V.Y = 0
                                Case 2, 6
                                    .U.X = -1
                                    .U.Y = 0
                                    .V.X = 0
                                    .V.Y = -1
                                Case 3, 7
                                    .U.X = 0
                                    .U.Y = 1
                                    .V.X = -1
                                    .V.Y = 0
                            End Select
                            Input(f, Fig(i).FontSize)  ' ﾌｫﾝﾄのｻｲｽﾞ
                            Input(f, .FontKind)  ' ﾌｫﾝﾄの種類
                            .FontKind = CType(clsOldVer.ChangeFontNumber(CInt(.FontKind), 0, 5), clsPSFont.EFONT)
                            If Fig(i).PNum < 4 Then
                                .Zoom = New PointF(1, 1)
                            Else
                                .Zoom = New PointF(-1, 1)
                            End If
                            '色設定
                            Input(f, .FColor)   '文字色

                        Case clsFigure.EFKIND.FNOTHING, clsFigure.EFKIND.FFUNC

                    End Select
                    .CheckFigArea()
                End With
            Next

            ' The file may also list its own part entries, whose start indexes count from the
            ' file's first figure.
            Input(f, temp)  ' / 部品を含むとき
            If temp > 0 Then      ' / とき

                ParNum = ParNum + temp
                ReDim Preserve Par(ParNum - 1)
                For i = ParNum - temp To ParNum - 1
                    Input(f, Par(i).SI)        '登録図形
                    ' Par(ParNum - temp - 1) is the entry made above for the whole file, so its SI
                    ' rebases each nested index: block start 5 and stored SI 1 give 6.
                    Par(i).SI = Par(i).SI + Par(ParNum - temp - 1).SI
                    Input(f, Par(i).PFNum)     '図形の個数
                Next
            End If
        End If
        FileSystem.FileClose(f)
    End Sub

#End Region


#Region "Support"

    ''' <summary>
    ''' ext is matched without the dot and case-sensitively; an extension not listed keeps the BMP
    ''' default.
    ''' </summary>
    Private Sub SaveBmp(ByVal fstr As String, ByVal ext As String)
        'アクティブ状態解除
        RemoveSel()
        DrawFig()
        '描画先とするImageオブジェクトを作成する
        Using bmp As New Bitmap(CType(Siz.Width * 3, Integer) + 1, CType(Siz.Height * 3, Integer) + 1)
            Using bmp2 As New Bitmap(CType(Siz.Width, Integer) + 1, CType(Siz.Height, Integer) + 1)
                ' The figures are drawn at scale 3 from the top-left corner of the large bitmap.
                DrawFig(bmp, 3, New Point(0, 0))
                'ImageオブジェクトのGraphicsオブジェクトを作成する
                Using g As Graphics = Graphics.FromImage(bmp2)
                    '白で塗りつぶす
                    g.Clear(Color.White)
                    g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic

                    ' Shrinking the triple-size drawing with bicubic interpolation onto the white
                    ' canvas smooths edges in the saved image.
                    g.DrawImage(bmp, New Rectangle(0, 0, bmp2.Width, bmp2.Height), New Rectangle(0, 0, bmp.Width, bmp.Height), GraphicsUnit.Pixel)

                End Using

                Dim iFmt As System.Drawing.Imaging.ImageFormat = System.Drawing.Imaging.ImageFormat.Bmp

                Select Case ext
                    ' DEFPICEXT comes from mdlMain and is grouped with "dib" as BMP.
                    Case DEFPICEXT, "dib"
                        '拡張子「.bmp」、「.dib」の場合、BMP形式
                        iFmt = System.Drawing.Imaging.ImageFormat.Bmp
                    Case "jpg", "jpeg", "jpe", "jfif"
                        '拡張子「.jpg」、「.jpeg」、「.jpe」、「.jfif」の場合、JPEG形式
                        iFmt = System.Drawing.Imaging.ImageFormat.Jpeg
                    Case "tif", "tiff"
                        '拡張子「.tif」、「.tiff」の場合、TIFF形式
                        iFmt = System.Drawing.Imaging.ImageFormat.Tiff
                    Case "png"
                        '拡張子「.png」の場合、PNG形式
                        iFmt = System.Drawing.Imaging.ImageFormat.Png
                End Select

                'ファイル保存
                bmp2.Save(fstr, iFmt)
            End Using
        End Using
    End Sub

    '文字列を FILEENCODING(Shift-JIS)のバイト列の 16進数に変換して、結果を返す
    '   引数    : 変換する文字列
    '   戻り値  : 16 進数に変換した文字列
    Private Function GetStrCode(ByVal wStr As String) As String
        Dim temp As String = ""
        ' Each byte becomes two uppercase hex digits, so "A" gives "41"; an empty string gives "".
        For Each b As Byte In System.Text.Encoding.GetEncoding(FILEENCODING).GetBytes(wStr)
            temp = temp & b.ToString("X2")
        Next
        Return temp
    End Function

    'EPS ファイル作成用の制御文字列変換関数
    '   : 基本の操作コマンドとバックスラッシュマーク(\)、括弧（()）が同じであるため、
    '     それらに関しては、先頭にバックスラッシュマーク(\)を付加する.
    '   引数    : 変換する文字列、Symbol の断片か(その \ooo は clsSym.GetCommandStr の 8進表記なのでそのまま)
    '   戻り値  : 変換した文字列
    Private Function ChangeEpsStringCommand(ByVal str As String, Optional ByVal sym As Boolean = False) As String
        ' j counts backslashes inserted so far, the offset between a position in str and the same
        ' character in temp.
        Dim j As Integer = 0
        Dim i As Integer
        Dim temp As String = str

        For i = 0 To str.Length - 1
            Select Case str.Substring(i, 1)
                Case "(", ")", "\"
                    ' For symbol fragments a backslash followed by three octal digits is already
                    ' an escape and is left alone; the pattern can only match when the current
                    ' character is a backslash.
                    If sym And str.Substring(i) Like "\[0-7][0-7][0-7]*" Then Continue For
                    ' Everything from position i on is taken again from the unchanged str, and
                    ' later escapes are reapplied as the loop goes on: "a(b)" becomes "a\(b)" and
                    ' then "a\(b\)".
                    temp = temp.Substring(0, i + j) & "\" & str.Substring(i)
                    j += 1
            End Select
        Next

        Return temp
    End Function
#End Region


End Class
