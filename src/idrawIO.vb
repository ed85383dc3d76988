''' <summary>
''' Supports a drawing program with four independent helpers. clsIni reads and writes typed settings
''' in an INI file beside the executable through the Win32 private-profile functions. clsOldVer
''' rewrites style bit flags and font numbers when data moves from an older format version to a
''' newer one. clsPSFont resolves each EFONT identifier to an installed Windows font family and a
''' GDI+ style, doing the family lookups once in its constructor. clsShape draws a temporary line,
''' rectangle or ellipse straight onto a control and redraws whenever its geometry changes while
''' visible; the classes share no fields, so each works on its own.
''' </summary>
Public Class clsIni
    ''' <summary>
    ''' Full INI path, fixed once by the constructor; every read and write below goes to this one
    ''' file.
    ''' </summary>
    Private fStr As String
    Private Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Declared without Auto, so VB marshals this call's strings as ANSI, whereas the two reader
    ''' declarations use Auto.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' The startup folder is always prefixed, with a backslash added only when the folder lacks
    ''' one, so fName is taken as relative to the executable's folder.
    ''' </summary>
    Public Sub New(ByRef fName As String)
        fStr = System.Windows.Forms.Application.StartupPath
        If fStr.EndsWith("\") = False Then
            fStr = fStr + "\"
        End If
        fStr = fStr + fName
    End Sub

    ''' <summary>
    ''' The Win32 call returns nDefault when the section or key is missing.
    ''' </summary>
    Public Function GetIniInt(ByRef lpAppName As String, ByRef lpKeyName As String, ByVal nDefault As Integer) As Integer
        GetIniInt = GetPrivateProfileInt(lpAppName, lpKeyName, nDefault, fStr)
    End Function

    ''' <summary>
    ''' The default is passed as 1 or 0 so a missing key yields it unchanged; any stored value other
    ''' than exactly 1 reads as False, e.g. a stored 2 gives False.
    ''' </summary>
    Public Function GetIniBool(ByRef lpAppName As String, ByRef lpKeyName As String, ByVal nDefault As Boolean) As Boolean
        Dim a As Integer
        If nDefault = True Then
            a = GetPrivateProfileInt(lpAppName, lpKeyName, 1, fStr)
        Else
            a = GetPrivateProfileInt(lpAppName, lpKeyName, 0, fStr)
        End If
        Return a = 1

    End Function

    ''' <summary>
    ''' The 256-character buffer bounds the result, so longer values come back truncated by the
    ''' Win32 call; a missing key returns nDefault.
    ''' </summary>
    Public Function GetIniStr(ByRef lpAppName As String, ByRef lpKeyName As String, ByVal nDefault As String) As String
        Dim RetSbl As New System.Text.StringBuilder(256)
        GetPrivateProfileString(lpAppName, lpKeyName, nDefault, RetSbl, 256, fStr)
        Return RetSbl.ToString
    End Function

    Public Sub WriteIni(ByRef lpAppName As String, ByRef lpKeyName As String, ByVal lpSng As Single)
        ' F3 always writes three decimals in the current culture, e.g. 2.5 becomes "2.500"; there
        ' is no Single reader here, so such a value comes back through GetIniStr.
        WritePrivateProfileString(lpAppName, lpKeyName, lpSng.ToString("F3"), fStr)
    End Sub

    Public Sub WriteIni(ByRef lpAppName As String, ByRef lpKeyName As String, ByVal lpInt As Integer)
        WritePrivateProfileString(lpAppName, lpKeyName, lpInt.ToString, fStr)
    End Sub

    ''' <summary>
    ''' Writes 1 or 0, the exact values GetIniBool tests for.
    ''' </summary>
    Public Sub WriteIni(ByRef lpAppName As String, ByRef lpKeyName As String, ByVal lpBool As Boolean)
        If lpBool = True Then
            WritePrivateProfileString(lpAppName, lpKeyName, "1", fStr)
        Else
            WritePrivateProfileString(lpAppName, lpKeyName, "0", fStr)
        End If
    End Sub

    Public Sub WriteIni(ByRef lpAppName As String, ByRef lpKeyName As String, ByVal lpStr As String)
        WritePrivateProfileString(lpAppName, lpKeyName, lpStr, fStr)
    End Sub

End Class
''' <summary>
''' Shared conversions applied when data saved under an older version number (verOld) is taken into
''' a newer one (verNew); the constants are the style bit flags used by the two style converters.
''' </summary>
Friend Class clsOldVer

    Const O_STYLE_STROKE As Byte = &H1
    Const O_STYLE_FILL As Byte = &H2
    Const O_STYLE_DOT1 As Byte = &H4
    Const O_STYLE_CLOSE As Byte = &H8
    Const O_STYLE_CURVE As Byte = &H10
    Const O_STYLE_UNL As Byte = &H20
    Const O_STYLE_DOT2 As Byte = &H40

    Public Shared Function ChangeFStyle(ByVal ib As Byte) As Byte
        'Ver2とVer3の塗りつぶしスタイルの変換 コマンド
        Dim obj As Byte = ib
        ' All three moving bits are cleared first so that each can be set again purely from ib.
        obj = obj And Not O_STYLE_DOT2
        obj = obj And Not O_STYLE_CLOSE
        obj = obj And Not O_STYLE_UNL

        If (ib And O_STYLE_DOT2) > 0 Then
            obj = obj Or O_STYLE_CLOSE
        End If
        ' The checks read the original ib, not obj, so the three bits swap without cascading: DOT2
        ' (&H40) becomes CLOSE (&H8), CLOSE becomes UNL (&H20) and UNL becomes DOT2. For example,
        ' &H48 becomes &H28. All other bits pass through unchanged.
        If (ib And O_STYLE_CLOSE) > 0 Then
            obj = obj Or O_STYLE_UNL
        End If
        If (ib And O_STYLE_UNL) > 0 Then
            obj = obj Or O_STYLE_DOT2
        End If

        Return obj
    End Function

    ''' <summary>
    ''' Moves UNL to DOT2 and STROKE to FILL; unlike ChangeFStyle, DOT2 and FILL already present in
    ''' ib are not cleared and stay set. Example: &amp;H23 (UNL, FILL, STROKE) clears to &amp;H02,
    ''' then gains DOT2 and FILL, giving &amp;H42.
    ''' </summary>
    Public Shared Function ChangeFStyleWord(ByVal ib As Byte) As Byte
        Dim obj As Byte = ib
        obj = obj And Not O_STYLE_UNL
        obj = obj And Not O_STYLE_STROKE

        If (ib And O_STYLE_UNL) > 0 Then
            obj = obj Or O_STYLE_DOT2
        End If
        If (ib And O_STYLE_STROKE) > 0 Then
            obj = obj Or O_STYLE_FILL
        End If
        Return obj
    End Function

    ''' <summary>
    ''' Both numbers tested here are ones that ChangeFontNumber maps to 8 across the same version
    ''' boundaries.
    ''' </summary>
    Public Shared Function GetUseCommand(ByVal num As Integer, ByVal verOld As Integer, ByVal verNew As Integer) As Boolean
        Dim b As Boolean
        b = False
        ' The two checks are independent, so a jump such as 2 to 5 tests both numbers; any other
        ' number, or a change that stays on one side of a boundary, gives False.
        If (verOld <= 4) And (verNew >= 5) Then
            Select Case num
                Case &H27
                    b = True
                Case Else
            End Select
        End If
        If (verOld <= 2) And (verNew >= 3) Then
            Select Case num
                Case &H11
                    b = True
                Case Else
            End Select
        End If

        Return b

    End Function

    ''' <summary>
    ''' Returns num unchanged when verNew is not newer; otherwise applies each version boundary the
    ''' range crosses.
    ''' </summary>
    Public Shared Function ChangeFontNumber(ByVal num As Integer, ByVal verOld As Integer, ByVal verNew As Integer) As Integer

        If verNew <= verOld Then
            Return num
        End If
        Dim obj As Integer = num
        If (verOld <= 4) And (verNew >= 5) Then
            Select Case num
                Case &H27
                    obj = &H8
                Case Else
            End Select
            'commandであるとされる
        End If
        ' This Select tests the original num, not obj, so a value already rewritten by the 4-to-5
        ' step is not remapped; for a 2-to-5 jump, &H27 still ends as 8. Numbers above &H11 other
        ' than &H27 pass through unchanged.
        If (verOld <= 2) And (verNew >= 3) Then
            Select Case num
                ' Traced mappings: 0 to 3 become 8 to &HB, 4 to 7 stay as they are, 8 to &HB
                ' become 0 to 3, &HC to &HF become &H23 to &H26, &H10 becomes &HC and &H11 becomes
                ' 8; e.g. num &HD gives &H24.
                Case &H0 To &H3
                    obj = num + &H8
                Case &H4 To &H7
                    obj = num - &H4 + &H4
                Case &H8 To &HB
                    obj = num - &H8 + &H0
                Case &HC To &HF
                    obj = num - &HC + &H23
                Case &H10
                    obj = &HC
                Case &H11
                    obj = &H8
                Case Else
            End Select
        End If
        Return obj

    End Function


End Class

'****************************************************************
'　描画イメージの定義部**********************************************
'****************************************************************
Public Class clsPSFont

    ''' <summary>
    ''' Indexes into uFont, one per font family; FONTCOUNT sizes that array.
    ''' </summary>
    Private Const FONT_COURIER As Integer = 0
    Private Const FONT_HELVETICA As Integer = 1
    Private Const FONT_TIMES As Integer = 2
    Private Const FONT_SYMBOL As Integer = 3
    Private Const FONT_AVANTGARDE As Integer = 4
    Private Const FONT_BOOKMAN As Integer = 5
    Private Const FONT_HELVETICA_N As Integer = 6
    Private Const FONT_NEWCENTURYSCHLBK As Integer = 7
    Private Const FONT_PALATINO As Integer = 8
    Private Const FONT_ZAPFCHANCERY As Integer = 9
    Private Const FONT_ZAPFDINGBATS As Integer = 10
    Private Const FONT_RYUMIN As Integer = 11
    Private Const FONT_GOTHIC As Integer = 12
    Private Const FONTCOUNT As Integer = 13
    ''' <summary>
    ''' Used both as the Times family candidate and as the fallback name when no candidate is
    ''' installed.
    ''' </summary>
    Private Const FONT_DEFAULT As String = "Times New Roman"

    Public Enum EFONT As Integer
        Courier = 0
        Courier_B
        Courier_O
        Courier_BO
        Helvetica
        Helvetica_B
        Helvetica_O
        Helvetica_BO
        Times_R
        Times_B
        Times_I
        Times_BI
        Symbol
        AvantGarde_B
        AvantGarde_D
        AvantGarde_BO
        AvantGarde_DO
        Bookman_L
        Bookman_D
        Bookman_LI
        Bookman_DI
        Helvetica_N
        Helvetica_NB
        Helvetica_NO
        Helvetica_NBO
        NewCenturySchlbk_R
        NewCenturySchlbk_B
        NewCenturySchlbk_I
        NewCenturySchlbk_BI
        Palatino_R
        Palatino_B
        Palatino_I
        Palatino_BI
        ZapfChancery_MI
        ZapfDingbats
        Ryumin_H
        Ryumin_V
        Gothic_H
        Gothic_V
        Command
    End Enum

    ''' <summary>
    ''' Installed family name per FONT_ index, filled once by the constructor so later lookups do
    ''' not rescan the installed fonts.
    ''' </summary>
    Private uFont(FONTCOUNT - 1) As String

    ''' <summary>
    ''' Each call enumerates the installed families; later candidates are used only if earlier ones
    ''' are missing, e.g. Symbol tries "Symbol" before "Standard Symbols PS".
    ''' </summary>
    Public Sub New()
        uFont(FONT_AVANTGARDE) = SearchFont(New String() {"Century Gothic"})
        uFont(FONT_BOOKMAN) = SearchFont(New String() {"Bookman Old Style"})
        uFont(FONT_COURIER) = SearchFont(New String() {"Courier New"})
        uFont(FONT_HELVETICA) = SearchFont(New String() {"Arial"})
        uFont(FONT_HELVETICA_N) = SearchFont(New String() {"Arial Narrow"})
        uFont(FONT_NEWCENTURYSCHLBK) = SearchFont(New String() {"Century"})
        uFont(FONT_PALATINO) = SearchFont(New String() {"Palatino Linotype"})
        uFont(FONT_TIMES) = SearchFont(New String() {FONT_DEFAULT})
        uFont(FONT_ZAPFCHANCERY) = SearchFont(New String() {"Monotype Corsiva"})
        uFont(FONT_ZAPFDINGBATS) = SearchFont(New String() {"Monotype Sorts"})
        uFont(FONT_SYMBOL) = SearchFont(New String() {"Symbol", "Standard Symbols PS"})
        uFont(FONT_RYUMIN) = SearchFont(New String() {"ＭＳ 明朝", "MS Mincho"})
        uFont(FONT_GOTHIC) = SearchFont(New String() {"ＭＳ ゴシック", "MS Gothic"})
    End Sub

    ''' <summary>
    ''' Tries the candidates in order and returns the first installed family's own Name; if none
    ''' matches, returns FONT_DEFAULT without checking that it is installed.
    ''' </summary>
    Private Function SearchFont(ByVal fontStr() As String) As String
        Dim bFound As Boolean = False
        Dim fCount As Integer
        Dim retStr As String = ""
        Dim fl As New System.Drawing.Text.InstalledFontCollection
        Try
            Dim ff() As System.Drawing.FontFamily = fl.Families

            For fCount = 0 To fontStr.Length - 1
                For Each family As System.Drawing.FontFamily In ff
                    ' StrConv with vbNarrow turns full-width characters into half-width on both
                    ' sides, so names differing only in character width still match, such as the
                    ' full-width "ＭＳ" spelling.
                    If (StrConv(family.Name, vbNarrow) = StrConv(fontStr(fCount), vbNarrow)) Then
                        bFound = True
                        retStr = family.Name
                        Exit For
                    End If
                Next
                If bFound Then
                    Exit For
                End If
            Next
        Finally
            ' Disposed in Finally so the collection is released even when reading Families throws.
            If fl IsNot Nothing Then
                fl.Dispose()
            End If
        End Try
        If bFound = False Then
            retStr = FONT_DEFAULT
        End If

        Return retStr
    End Function

    ''' <summary>
    ''' Every EFONT member is listed below; an integer outside the enum falls to Case Else, leaves
    ''' fN at 0 and so returns the Courier entry. Command resolves to the Times family.
    ''' </summary>
    Public Function GetFontName(ByVal wFont As EFONT) As String
        Dim fN As Integer
        Select Case wFont
            Case EFONT.Courier, EFONT.Courier_B, EFONT.Courier_O, EFONT.Courier_BO
                fN = FONT_COURIER
            Case EFONT.Helvetica, EFONT.Helvetica_B, EFONT.Helvetica_O, EFONT.Helvetica_BO
                fN = FONT_HELVETICA
            Case EFONT.Times_R, EFONT.Times_B, EFONT.Times_I, EFONT.Times_BI, EFONT.Command
                fN = FONT_TIMES
            Case EFONT.Symbol
                fN = FONT_SYMBOL
            Case EFONT.AvantGarde_B, EFONT.AvantGarde_D, EFONT.AvantGarde_BO, EFONT.AvantGarde_DO
                fN = FONT_AVANTGARDE
            Case EFONT.Bookman_L, EFONT.Bookman_D, EFONT.Bookman_LI, EFONT.Bookman_DI
                fN = FONT_BOOKMAN
            Case EFONT.Helvetica_N, EFONT.Helvetica_NB, EFONT.Helvetica_NO, EFONT.Helvetica_NBO
                fN = FONT_HELVETICA_N
            Case EFONT.NewCenturySchlbk_R, EFONT.NewCenturySchlbk_B, EFONT.NewCenturySchlbk_I, EFONT.NewCenturySchlbk_BI
                fN = FONT_NEWCENTURYSCHLBK
            Case EFONT.Palatino_R, EFONT.Palatino_B, EFONT.Palatino_I, EFONT.Palatino_BI
                fN = FONT_PALATINO
            Case EFONT.ZapfChancery_MI
                fN = FONT_ZAPFCHANCERY
            Case EFONT.ZapfDingbats
                fN = FONT_ZAPFDINGBATS
            Case EFONT.Ryumin_H, EFONT.Ryumin_V
                fN = FONT_RYUMIN
            Case EFONT.Gothic_H, EFONT.Gothic_V
                fN = FONT_GOTHIC
            Case Else
        End Select
        Return uFont(fN)
    End Function

    ''' <summary>
    ''' Select Case runs only the first matching branch, so members also listed under Bold, such as
    ''' Courier_BO or Helvetica_NO, keep the style of the earlier branch; members in no list, such
    ''' as Times_R or Symbol, are Regular.
    ''' </summary>
    Public Function GetFontStyle(ByVal wFont As EFONT) As System.Drawing.FontStyle
        Dim f As System.Drawing.FontStyle
        Select Case wFont
            Case EFONT.Courier_BO, EFONT.Helvetica_BO, EFONT.Helvetica_NBO, EFONT.Times_BI, EFONT.AvantGarde_DO, EFONT.Bookman_DI, EFONT.NewCenturySchlbk_BI, EFONT.Palatino_BI
                f = System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic
            Case EFONT.AvantGarde_BO, EFONT.Bookman_LI, EFONT.Courier_O, EFONT.Helvetica_NO, EFONT.Helvetica_O, EFONT.NewCenturySchlbk_I, EFONT.Palatino_I, EFONT.Times_I, EFONT.ZapfChancery_MI
                f = System.Drawing.FontStyle.Italic
            Case EFONT.AvantGarde_D, EFONT.AvantGarde_DO, EFONT.Bookman_DI, EFONT.Bookman_D, EFONT.Courier_B, EFONT.Courier_BO, EFONT.Helvetica_B, EFONT.Helvetica_BO, EFONT.Helvetica_NB, EFONT.Helvetica_NBO, EFONT.Helvetica_NO, EFONT.NewCenturySchlbk_B, EFONT.NewCenturySchlbk_BI, EFONT.Palatino_B, EFONT.Palatino_BI, EFONT.Times_B, EFONT.Times_BI
                f = System.Drawing.FontStyle.Bold
            Case Else

                f = System.Drawing.FontStyle.Regular
        End Select

        Return f
    End Function

End Class

''' <summary>
''' Preview shape kept as a start point mp1 plus an offset mv, with the end point derived as their
''' sum; it is painted on the parent control's surface, not stored in it, so any repaint of the
''' parent erases it.
''' </summary>
Public Class clsShape
    Private msstyle As ESHAPEMODE
    Private mp1 As System.Drawing.PointF
    Private mv As System.Drawing.PointF
    Private mangle As Single
    Private mvisible As Boolean
    Private parent As System.Windows.Forms.Control
    Public Enum ESHAPEMODE
        SHAPEMODELINE
        SHAPEMODEDASHEDLINE
        SHAPEMODEDOTTEDLINE
        SHAPEMODERECTANGLE
        SHAPEMODEDASHEDRECTANGLE
        SHAPEMODEDOTTEDRECTANGLE
        SHAPEMODEELLIPSE
    End Enum
    Public Sub New(ByVal ctl As System.Windows.Forms.Control)
        parent = ctl
    End Sub
    ''' <summary>
    ''' Refresh repaints the parent first to erase the previous frame, then the new frame is drawn
    ''' with a fresh Graphics.
    ''' </summary>
    Private Sub DrawShape()
        parent.Refresh()
        ' Normalizes the box from P1 and V so negative offsets still give a positive size; e.g. P1
        ' (100,50) and V (-30,20) give x 70, y 50, width 30, height 20. CInt rounds to nearest,
        ' ties to even.
        Dim r As New System.Drawing.Rectangle( _
        CInt(Math.Min(mp1.X, mp1.X + mv.X)), _
        CInt(Math.Min(mp1.Y, mp1.Y + mv.Y)), _
        CInt(Math.Abs(mv.X)), CInt(Math.Abs(mv.Y)))
        Using g As System.Drawing.Graphics = parent.CreateGraphics()
            ' Translate, rotate, translate back makes the rotation pivot on P1 for every style;
            ' the angle is negated, so a positive Angle in degrees turns the shape
            ' counter-clockwise on screen.
            g.ResetTransform()
            g.TranslateTransform(mp1.X, mp1.Y)
            g.RotateTransform(-1 * mangle)
            g.TranslateTransform(-mp1.X, -mp1.Y)
            Using pn As New System.Drawing.Pen(System.Drawing.Color.Black)
                Select Case msstyle
                    Case ESHAPEMODE.SHAPEMODELINE
                        'L
                        g.DrawLine(pn, mp1, New System.Drawing.PointF(mp1.X + mv.X, mp1.Y + mv.Y))
                    Case ESHAPEMODE.SHAPEMODEDASHEDLINE
                        'L
                        pn.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                        g.DrawLine(pn, mp1, New System.Drawing.PointF(mp1.X + mv.X, mp1.Y + mv.Y))
                    Case ESHAPEMODE.SHAPEMODEDOTTEDLINE
                        'L
                        pn.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
                        g.DrawLine(pn, mp1, New System.Drawing.PointF(mp1.X + mv.X, mp1.Y + mv.Y))
                    Case ESHAPEMODE.SHAPEMODERECTANGLE
                        'R
                        g.DrawRectangle(pn, r)
                    Case ESHAPEMODE.SHAPEMODEDASHEDRECTANGLE
                        'R
                        pn.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                        g.DrawRectangle(pn, r)
                    Case ESHAPEMODE.SHAPEMODEDOTTEDRECTANGLE
                        'R
                        pn.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
                        g.DrawRectangle(pn, r)
                    Case ESHAPEMODE.SHAPEMODEELLIPSE
                        'C
                        g.DrawEllipse(pn, r)
                End Select
            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Same effect as setting P1; V is kept, so the whole shape moves with its start point.
    ''' </summary>
    Public Sub MoveP1(ByVal p As System.Drawing.PointF)
        mp1 = p
        If mvisible Then
            DrawShape()
        End If
    End Sub
    ''' <summary>
    ''' Setting the style does not redraw; it shows on the next change of P1, V or Angle while
    ''' visible.
    ''' </summary>
    Public Property ShapeStyle() As ESHAPEMODE
        Get
            Return msstyle
        End Get
        Set(ByVal value As ESHAPEMODE)
            msstyle = value
        End Set
    End Property
    Public Property P1() As System.Drawing.PointF
        Get
            Return mp1
        End Get
        Set(ByVal value As System.Drawing.PointF)
            mp1 = value
            If mvisible Then
                DrawShape()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored as an offset through V, so setting P2 redraws once and a later move of P1 drags P2
    ''' along.
    ''' </summary>
    Public Property P2() As System.Drawing.PointF
        Get
            Return New System.Drawing.PointF(mp1.X + mv.X, mp1.Y + mv.Y)
        End Get
        Set(ByVal value As System.Drawing.PointF)
            V = New System.Drawing.PointF(value.X - mp1.X, value.Y - mp1.Y)
        End Set
    End Property
    Public Property V() As System.Drawing.PointF
        Get
            Return mv
        End Get
        Set(ByVal value As System.Drawing.PointF)
            mv = value
            If mvisible Then
                DrawShape()
            End If
        End Set
    End Property
    Public Property Angle() As Single
        Get
            Return mangle
        End Get
        Set(ByVal value As Single)
            mangle = value
            If mvisible Then
                DrawShape()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hiding refreshes the parent to erase the shape; showing does not draw until a geometry
    ''' property changes.
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Return mvisible
        End Get
        Set(ByVal value As Boolean)
            mvisible = value
            If mvisible = False Then
                parent.Refresh()
            End If
        End Set
    End Property

End Class
