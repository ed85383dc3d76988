' Reads and writes a drawing as a space-separated text file. The file holds a header with the data
' version, the drawing size, the figure count, one block of lines per figure whose layout depends
' on its kind, and finally the part list. SaveFig writes the current layout, while LoadFig reads
' versions 1 and up and fills in fields that older files lack. Both work on the form's shared Fig,
' FigNum, Par, ParNum and Siz, so each per-kind block in LoadFig must read exactly the lines
' SaveFig writes, in the same order. LoadFig either replaces the drawing or, in part mode, appends
' the file's figures as one new part, and it hands any file that raises an exception to LoadFig_
' or LoadPar_.
Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the whole drawing to FStr, overwriting any existing file because the append argument
    ''' is False. An error while writing is shown in a message box and not rethrown, so the caller
    ''' gets no sign of failure, and the writer is disposed either way.
    ''' </summary>
    Private Sub SaveFig(ByVal FStr As String)
        ' Uses the same encoding that LoadFig reads with, so text in word and function figures
        ' comes back unchanged.
        Dim sw As New StreamWriter(FStr, False, System.Text.Encoding.GetEncoding(FILEENCODING))
        Try
            ' 3.06からスタートした[DataVersion]トークンによるバージョン管理
            ' 1.4    :3
            ' 1.5～  :4
            ' 2.2～  :5
            sw.WriteLine(FILEHEADER & " " & FILEVERSION.ToString)
            ' VERSION 2(3.10)開始
            ' 図面サイズ
            sw.WriteLine(Siz.Width.ToString("0.###") & " " & Siz.Height.ToString("0.###"))
            ' 図形数
            sw.WriteLine(FigNum)
            Dim i, j As Integer
            For i = 0 To FigNum - 1
                ' The kind is stored as a letter: kind 0 becomes "A" and kind 2 becomes "C".
                ' LoadFig turns it back with Asc(letter) - 65, and the layer follows on the same
                ' line.
                sw.WriteLine(Chr(CInt(Fig(i).FKind) + 65).ToString & " " & Fig(i).Layer.ToString)
                Select Case Fig(i).FKind
                    Case clsFigure.EFKIND.FLINE
                        ' Numbers use the format 0.###, which keeps at most three decimals:
                        ' 12.34567 is written as 12.346 and 5 as 5. The point count comes first
                        ' because LoadFig sizes the point array from it before reading the points.
                        sw.WriteLine(Fig(i).PNum.ToString & " " & Fig(i).FStyle.ToString & " " & Fig(i).FStyleL.ToString & " " & Fig(i).LWidth.ToString("0.###"))
                        For j = 0 To Fig(i).PNum - 1
                            sw.WriteLine(Fig(i).P(j).X.ToString("0.###") & " " & Fig(i).P(j).Y.ToString("0.###"))
                        Next
                        sw.WriteLine(Fig(i).SColor.ToString & " " & Fig(i).FColor.ToString)
                    Case clsFigure.EFKIND.FELLIPSE
                        ' Origin O and the two axis vectors U and V share one line. Data versions
                        ' below 2 stored an opposite corner here instead, which LoadFig converts.
                        sw.WriteLine(Fig(i).O.X.ToString("0.###") & " " & Fig(i).O.Y.ToString("0.###") & " " & Fig(i).U.X.ToString("0.###") & " " & Fig(i).U.Y.ToString("0.###") & " " & Fig(i).V.X.ToString("0.###") & " " & Fig(i).V.Y.ToString("0.###"))
                        sw.WriteLine(Fig(i).FStyle.ToString & " " & Fig(i).LWidth.ToString("0.###"))
                        ' Exactly one point, P(0), is written. LoadFig reads it back only for
                        ' version 5 and up.
                        For j = 0 To 0
                            sw.WriteLine(Fig(i).P(j).X.ToString("0.###") & " " & Fig(i).P(j).Y.ToString("0.###"))
                        Next
                        sw.WriteLine(Fig(i).SColor.ToString & " " & Fig(i).FColor.ToString)
                    Case clsFigure.EFKIND.FRECTANGLE
                        sw.WriteLine(Fig(i).O.X.ToString("0.###") & " " & Fig(i).O.Y.ToString("0.###") & " " & Fig(i).U.X.ToString("0.###") & " " & Fig(i).U.Y.ToString("0.###") & " " & Fig(i).V.X.ToString("0.###") & " " & Fig(i).V.Y.ToString("0.###"))
                        sw.WriteLine(Fig(i).FStyle.ToString & " " & Fig(i).LWidth.ToString("0.###"))
                        ' Rectangles also get one point line, but unlike ellipses LoadFig reads it
                        ' for every version.
                        For j = 0 To 0
                            sw.WriteLine(Fig(i).P(j).X.ToString("0.###") & " " & Fig(i).P(j).Y.ToString("0.###"))
                        Next
                        sw.WriteLine(Fig(i).SColor.ToString & " " & Fig(i).FColor.ToString)
                    Case clsFigure.EFKIND.FWORD
                        sw.WriteLine(Fig(i).O.X.ToString("0.###") & " " & Fig(i).O.Y.ToString("0.###") & " " & Fig(i).U.X.ToString("0.###") & " " & Fig(i).U.Y.ToString("0.###") & " " & Fig(i).V.X.ToString("0.###") & " " & Fig(i).V.Y.ToString("0.###"))
                        sw.WriteLine(Fig(i).FStyle.ToString & " " & Fig(i).FStyleW.ToString)
                        ' The text takes a whole line of its own and is written as is, so a line
                        ' break inside TStr would shift every later line that LoadFig reads.
                        sw.WriteLine(Fig(i).TStr)
                        sw.WriteLine(Fig(i).FontSize.ToString("0.###") & " " & CInt(Fig(i).FontKind).ToString)
                        sw.WriteLine(Fig(i).Zoom.X.ToString("0.###") & " " & Fig(i).Zoom.Y.ToString("0.###"))
                        ' Word figures store only FColor, with no SColor.
                        sw.WriteLine(Fig(i).FColor.ToString)
                    Case clsFigure.EFKIND.FFUNC
                        ' Function figures have no colour line. After the text and the count line
                        ' come exactly three points.
                        sw.WriteLine(Fig(i).O.X.ToString("0.###") & " " & Fig(i).O.Y.ToString("0.###") & " " & Fig(i).U.X.ToString("0.###") & " " & Fig(i).U.Y.ToString("0.###") & " " & Fig(i).V.X.ToString("0.###") & " " & Fig(i).V.Y.ToString("0.###"))
                        sw.WriteLine(Fig(i).TStr)
                        sw.WriteLine(Fig(i).PNum.ToString & " " & Fig(i).FStyle.ToString & " " & Fig(i).LWidth.ToString("0.###"))
                        For j = 0 To 2
                            sw.WriteLine(Fig(i).P(j).X.ToString("0.###") & " " & Fig(i).P(j).Y.ToString("0.###"))
                        Next
                End Select
            Next
            ' VERSION 2(3.10が開始
            ' 部品リストの情報を保存する。
            sw.WriteLine(ParNum)
            ' Each part entry is the index of its first figure in Fig plus its figure count. When
            ' LoadFig reads the file in part mode, it shifts the index to where the loaded figures
            ' land.
            For i = 0 To ParNum - 1
                sw.WriteLine(Par(i).SI.ToString & " " & Par(i).PFNum.ToString)
            Next
        Catch ex As Exception
            MessageBox.Show("ファイルを保存できません。" & vbCrLf & ex.Message, TOOL_NAME, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            If Not sw Is Nothing Then sw.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads FStr into the shared figure and part arrays. With parmode False the size, figures and
    ''' parts are replaced. With parmode True the stored size is ignored, and the figures are
    ''' appended after the existing ones and recorded as one new part.
    ''' </summary>
    Private Sub LoadFig(ByVal FStr As String, ByVal parmode As Boolean)
        Dim sr As New StreamReader(FStr, System.Text.Encoding.GetEncoding(FILEENCODING))
        Try
            ' The first line holds the header token and the data version, separated by a space.
            Dim sta() As String = Split(sr.ReadLine, " ")
            ' 3.06からスタートしたトークンによるバージョン管理
            If sta(0) <> FILEHEADER Then Throw New ApplicationException("ファイルの形式が異なります。")
            ' The per-kind branches below test iVER, so one reader handles each older layout. A
            ' version below 1 leaves the rest of the file unread.
            Dim iVER As Integer = CInt(sta(1))
            If iVER >= 1 Then
                ' VERSION 2(3.10)開始
                ' 図面サイズ
                sta = Split(sr.ReadLine, " ")
                ' In part mode the size line is still consumed to keep the reader in step, but the
                ' current drawing size is kept.
                If Not parmode Then
                    Siz.Width = CSng(sta(0))
                    Siz.Height = CSng(sta(1))
                End If
                ' 図形数
                sta = Split(sr.ReadLine, " ")
                Dim kk As Integer
                If Not parmode Then
                    FigNum = CInt(sta(0))
                    ' An empty drawing clears the part list here, because the part section below
                    ' is read only when the figure count is positive.
                    If FigNum = 0 Then Fig = Nothing : Par = Nothing : ParNum = 0
                End If
                If CInt(sta(0)) > 0 Then
                    If parmode Then
                        ' The loaded figures become one new part whose start index SI is the old
                        ' FigNum. Example: with 10 figures and 2 parts, loading a 5-figure file
                        ' gives Par(2) with SI 10 and PFNum 5, FigNum becomes 15, and the new
                        ' figures fill Fig(10) to Fig(14).
                        ParNum += 1
                        ReDim Preserve Par(ParNum - 1)
                        Par(ParNum - 1).PFNum = CInt(sta(0))
                        Par(ParNum - 1).SI = FigNum
                        ' kk is the first slot to fill, so the loop below leaves the existing
                        ' figures untouched.
                        kk = FigNum
                        FigNum = FigNum + CInt(sta(0))
                        ReDim Preserve Fig(FigNum - 1)
                    Else
                        kk = 0
                        ' Without Preserve, the old figures are dropped.
                        ReDim Fig(FigNum - 1)
                    End If
                    Dim i, j As Integer
                    For i = kk To FigNum - 1
                        ' 図形タイプ
                        If iVER < 4 Then
                            ' Versions below 4 store the kind as a bare number with no layer, so
                            ' Layer keeps the value AllocNewFigure gives it.
                            Fig(i) = clsFigure.AllocNewFigure(CInt(sr.ReadLine))
                        Else
                            sta = Split(sr.ReadLine, " ")
                            ' Inverts SaveFig's letter code, so "C" gives 2.
                            Fig(i) = clsFigure.AllocNewFigure(Asc(sta(0)) - 65)
                            Fig(i).Layer = CByte(sta(1))
                        End If
                        Select Case Fig(i).FKind
                            Case clsFigure.EFKIND.FLINE
                                sta = Split(sr.ReadLine, " ")
                                Fig(i).PNum = CInt(sta(0))
                                Fig(i).FStyle = CByte(sta(1))
                                Fig(i).FStyleL = CByte(sta(2))
                                Fig(i).LWidth = CSng(sta(3))
                                ' The array is sized from PNum before the point lines are read, so
                                ' the count must match the number of point lines that follow.
                                ReDim Fig(i).P(Fig(i).PNum - 1)
                                For j = 0 To Fig(i).PNum - 1
                                    sta = Split(sr.ReadLine, " ")
                                    Fig(i).P(j).X = CSng(sta(0))
                                    Fig(i).P(j).Y = CSng(sta(1))
                                Next
                                sta = Split(sr.ReadLine, " ")
                                Fig(i).SColor = CInt(sta(0))
                                Fig(i).FColor = CInt(sta(1))
                            Case clsFigure.EFKIND.FELLIPSE
                                sta = Split(sr.ReadLine, " ")
                                Fig(i).O.X = CSng(sta(0)) : Fig(i).O.Y = CSng(sta(1))
                                ' Before version 2 the second pair is the opposite corner, which
                                ' is turned into axis vectors along X and Y. Example: O = (10, 20)
                                ' and corner (50, 80) give U = (40, 0) and V = (0, 60).
                                If iVER >= 2 Then
                                    Fig(i).U.X = CSng(sta(2)) : Fig(i).U.Y = CSng(sta(3))
                                    Fig(i).V.X = CSng(sta(4)) : Fig(i).V.Y = CSng(sta(5))
                                Else
                                    Fig(i).U.X = CSng(sta(2)) - Fig(i).O.X : Fig(i).U.Y = 0
                                    Fig(i).V.X = 0 : Fig(i).V.Y = CSng(sta(3)) - Fig(i).O.Y
                                End If
                                sta = Split(sr.ReadLine, " ")
                                Fig(i).FStyle = CByte(sta(0))
                                Fig(i).LWidth = CSng(sta(1))
                                ' Ellipses have their point line only from version 5; older files
                                ' go straight on to the colour line and hold whole ellipses.
                                If iVER >= 5 Then
                                    For j = 0 To 0
                                        sta = Split(sr.ReadLine, " ")
                                        Fig(i).P(j).X = CSng(sta(0))
                                        Fig(i).P(j).Y = CSng(sta(1))
                                    Next
                                Else
                                    Fig(i).AngleE = 360
                                End If
                                sta = Split(sr.ReadLine, " ")
                                Fig(i).SColor = CInt(sta(0))
                                Fig(i).FColor = CInt(sta(1))
                            Case clsFigure.EFKIND.FRECTANGLE
                                sta = Split(sr.ReadLine, " ")
                                Fig(i).O.X = CSng(sta(0)) : Fig(i).O.Y = CSng(sta(1))
                                ' Same corner conversion as for ellipses.
                                If iVER >= 2 Then
                                    Fig(i).U.X = CSng(sta(2)) : Fig(i).U.Y = CSng(sta(3))
                                    Fig(i).V.X = CSng(sta(4)) : Fig(i).V.Y = CSng(sta(5))
                                Else
                                    Fig(i).U.X = CSng(sta(2)) - Fig(i).O.X : Fig(i).U.Y = 0
                                    Fig(i).V.X = 0 : Fig(i).V.Y = CSng(sta(3)) - Fig(i).O.Y
                                End If
                                sta = Split(sr.ReadLine, " ")
                                Fig(i).FStyle = CByte(sta(0))
                                Fig(i).LWidth = CSng(sta(1))
                                For j = 0 To 0
                                    sta = Split(sr.ReadLine, " ")
                                    Fig(i).P(j).X = CSng(sta(0))
                                    Fig(i).P(j).Y = CSng(sta(1))
                                Next
                                sta = Split(sr.ReadLine, " ")
                                Fig(i).SColor = CInt(sta(0))
                                Fig(i).FColor = CInt(sta(1))
                            Case clsFigure.EFKIND.FWORD
                                sta = Split(sr.ReadLine, " ")
                                Fig(i).O.X = CSng(sta(0)) : Fig(i).O.Y = CSng(sta(1))
                                ' Before version 2 only O is taken from this line. U, V and Zoom
                                ' are derived further down from the orientation number.
                                If iVER >= 2 Then
                                    Fig(i).U.X = CSng(sta(2)) : Fig(i).U.Y = CSng(sta(3))
                                    Fig(i).V.X = CSng(sta(4)) : Fig(i).V.Y = CSng(sta(5))
                                End If
                                sta = Split(sr.ReadLine, " ")
                                Fig(i).FStyle = CByte(sta(0))
                                ' Older files have no FStyleW value, so it keeps its allocated
                                ' value.
                                If iVER >= 5 Then Fig(i).FStyleW = CByte(sta(1))
                                Fig(i).TStr = sr.ReadLine
                                If iVER >= 2 Then
                                    ' From version 2 on, the font-size line and the zoom line that
                                    ' SaveFig writes are read straight into P(0) and P(1).
                                    For j = 0 To 1
                                        sta = Split(sr.ReadLine, " ")
                                        Fig(i).P(j).X = CSng(sta(0))
                                        Fig(i).P(j).Y = CSng(sta(1))
                                    Next
                                Else
                                    ' The orientation number turns the text in quarter turns. 0
                                    ' gives U = (1, 0) and V = (0, 1), 1 gives U = (0, -1) and V =
                                    ' (1, 0), and so on, while 4 to 7 repeat the same turns. Any
                                    ' other value leaves U and V as allocated.
                                    Fig(i).PNum = CInt(sr.ReadLine)
                                    Select Case Fig(i).PNum
                                        Case 0, 4
                                            Fig(i).U.X = 1 : Fig(i).U.Y = 0 : Fig(i).V.X = 0 : Fig(i).V.Y = 1
                                        Case 1, 5
                                            Fig(i).U.X = 0 : Fig(i).U.Y = -1 : Fig(i).V.X = 1 : Fig(i).V.Y = 0
                                        Case 2, 6
                                            Fig(i).U.X = -1 : Fig(i).U.Y = 0 : Fig(i).V.X = 0 : Fig(i).V.Y = -1
                                        Case 3, 7
                                            Fig(i).U.X = 0 : Fig(i).U.Y = 1 : Fig(i).V.X = -1 : Fig(i).V.Y = 0
                                    End Select
                                    sta = Split(sr.ReadLine, " ")
                                    Fig(i).FontSize = CSng(sta(0))
                                    Fig(i).FontKind = CInt(sta(1))
                                    ' Orientations 4 to 7 set the X zoom to -1, while 0 to 3 use
                                    ' (1, 1).
                                    If Fig(i).PNum < 4 Then
                                        Fig(i).Zoom = New PointF(1, 1)
                                    Else
                                        Fig(i).Zoom = New PointF(-1, 1)
                                    End If
                                End If
                                ' GetUseCommand runs before ChangeFontNumber so that it sees the
                                ' font number as stored in the old file. Swapping the two steps
                                ' would pass it the converted number instead.
                                If iVER < 5 Then
                                    Fig(i).UseCommand = clsOldVer.GetUseCommand(CInt(Fig(i).FontKind), iVER, 5)
                                End If
                                If iVER < 5 Then
                                    Fig(i).FontKind = clsOldVer.ChangeFontNumber(CInt(Fig(i).FontKind), iVER, 5)
                                End If
                                Fig(i).FColor = CInt(sr.ReadLine)
                            Case clsFigure.EFKIND.FFUNC
                                sta = Split(sr.ReadLine, " ")
                                Fig(i).O.X = CSng(sta(0)) : Fig(i).O.Y = CSng(sta(1))
                                If iVER >= 2 Then
                                    Fig(i).U.X = CSng(sta(2)) : Fig(i).U.Y = CSng(sta(3))
                                    Fig(i).V.X = CSng(sta(4)) : Fig(i).V.Y = CSng(sta(5))
                                Else
                                    Fig(i).U.X = CSng(sta(2)) - Fig(i).O.X : Fig(i).U.Y = 0
                                    Fig(i).V.X = 0 : Fig(i).V.Y = CSng(sta(3)) - Fig(i).O.Y
                                End If
                                Fig(i).TStr = sr.ReadLine
                                ' Before version 5 the text used '|' where the current format uses
                                ' ';', so every '|' is replaced.
                                If iVER < 5 Then Fig(i).TStr = Fig(i).TStr.Replace("|"c, ";"c)
                                sta = Split(sr.ReadLine, " ")
                                Fig(i).PNum = CInt(sta(0))
                                Fig(i).FStyle = CByte(sta(1))
                                Fig(i).LWidth = CSng(sta(2))
                                For j = 0 To 2
                                    sta = Split(sr.ReadLine, " ")
                                    Fig(i).P(j).X = CSng(sta(0))
                                    Fig(i).P(j).Y = CSng(sta(1))
                                Next
                        End Select
                        ' Runs once per figure after all of its fields are set, so it works on the
                        ' loaded values.
                        Fig(i).CheckFigArea()
                    Next
                    ' VERSION 2(3.10が開始
                    ' 部品リストの情報を読み込む。
                    sta = Split(sr.ReadLine, " ")
                    ' The part list follows all the figures. In replace mode its count overwrites
                    ' ParNum.
                    If Not parmode Then
                        ParNum = CInt(sta(0))
                        If ParNum = 0 Then Par = Nothing
                    End If
                    If CInt(sta(0)) > 0 Then
                        If parmode Then
                            ' ParNum already includes the entry added above for this file, so
                            ' Par(kk - 1) is that new part.
                            kk = ParNum
                            ParNum = ParNum + CInt(sta(0))
                            ReDim Preserve Par(ParNum - 1)
                        Else
                            kk = 0
                            ReDim Par(ParNum - 1)
                        End If
                        For i = kk To ParNum - 1
                            sta = Split(sr.ReadLine, " ")
                            Par(i).SI = CInt(sta(0))
                            ' Part indices in the file count from the file's own first figure, so
                            ' they are moved by the SI of the new part. Example: with the new part
                            ' at SI 10, a stored SI of 1 becomes 11.
                            If parmode Then Par(i).SI += Par(kk - 1).SI
                            Par(i).PFNum = CInt(sta(1))
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            ' The reader is closed before the fallback runs on the same file name. The Finally
            ' block disposes it again, which a StreamReader allows.
            sr.Dispose()
            ' The same parmode choice picks which fallback loader receives the file name.
            If parmode Then
                LoadPar_(FStr)
            Else
                LoadFig_(FStr)
            End If
        Finally
            If Not sr Is Nothing Then sr.Dispose()
        End Try
    End Sub
End Class
