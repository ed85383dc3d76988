''' <summary>
''' Property dialog for figures: it arranges rows of input controls, lets the user pick stroke and
''' fill colours, a font and a font style, and shows help texts for expressions and text commands.
''' The constructor sorts the tagged controls by screen position into tab order and rewrites each
''' Tag as a row number. On Load, rows without a visible control collapse and the form is resized.
''' Callers fill the dialog through the Set* methods: the first call on a control enables and shows
''' it with the labels and buttons on its row, and a later call with a different value switches it
''' to the INDETERMINATESTRING marker. The colour handlers share the ComAct re-entry flag and the
''' reColor field, and closing records in strokeBool and fillBool whether each colour swatch is
''' showing.
''' </summary>
Public Class frmFig
    ''' <summary>
    ''' Index values of cboColor and cboFColor: 0 means automatic colour with the swatch hidden, and
    ''' 1 means a colour picked in the dialog; a higher index is the mixed marker added at run time.
    ''' </summary>
    Private Const COLORMODEAUTO As Integer = 0
    Private Const COLORMODESELECT As Integer = 1
    ''' <summary>
    ''' Colour from the last ColorDlg call that ended with OK; SetFigColor and SetFigFColor read it
    ''' right after the dialog returns.
    ''' </summary>
    Private reColor As System.Drawing.Color
    ''' <summary>
    ''' Row pitch in pixels used by InitializeForm to stack visible rows; CONTROLMARGIN is the top
    ''' offset of the first row and the bottom padding in SetFormSize.
    ''' </summary>
    Private Const CONTROLINTERVAL As Integer = 24
    Private Const CONTROLMARGIN As Integer = 8
    ''' <summary>
    ''' Set on every close from the visibility of lblColor and lblFColor, which the colour code
    ''' shows for an explicitly chosen colour and hides for an automatic or mixed one.
    ''' </summary>
    Public strokeBool As Boolean    'OKフラグ
    Public fillBool As Boolean

    ''' <summary>
    ''' SetControlTab returns the number of controls with a positive Tag, and SetControlTagFromTab
    ''' uses that count to turn each such Tag into a row number, which InitializeForm and the Set*
    ''' methods then rely on.
    ''' </summary>
    Public Sub New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'ボタン以外のコントロールをタブINDEXとタブ順に並べ直す関数を実行、戻り値に行数を取得
        SetControlTagFromTab(SetControlTab())
    End Sub

    '** EVENT ************************************************************************

    Private Sub cboColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboColor.SelectedIndexChanged
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        SetFigColor()

    End Sub

    ''' <summary>
    ''' Setting SelectedIndex from code raises this too; the ComAct check in SetFigFColor keeps the
    ''' nested call made by its own revert to automatic from acting again.
    ''' </summary>
    Private Sub cboFColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFColor.SelectedIndexChanged
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        SetFigFColor()

    End Sub

    ''' <summary>
    ''' Clicking the swatch reopens the colour dialog while cboColor is on the select entry; with
    ''' the mixed marker selected, SetFigColor matches no case and does nothing.
    ''' </summary>
    Private Sub lblColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblColor.Click
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        SetFigColor()

    End Sub

    ''' <summary>
    ''' Fill-colour counterpart of the swatch click; it behaves like the stroke swatch.
    ''' </summary>
    Private Sub lblFColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFColor.Click
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        SetFigFColor()

    End Sub

    ''' <summary>
    ''' Row collapsing uses control visibility at this point, so Set* calls that show controls
    ''' affect the layout only if they run before the form loads.
    ''' </summary>
    Private Sub frmFig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        InitializeForm()

    End Sub

    ''' <summary>
    ''' Runs for every close, whichever button ended the dialog, so both flags always reflect the
    ''' last swatch state.
    ''' </summary>
    Private Sub frmFig_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        strokeBool = lblColor.Visible
        fillBool = lblFColor.Visible

    End Sub

    ''' <summary>
    ''' Enter acts as OK; keys pressed inside child controls reach this handler only when the form's
    ''' KeyPreview is on.
    ''' </summary>
    Private Sub frmFig_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        Select Case e.KeyCode
            Case Keys.Enter
                btnOK.PerformClick()

        End Select

    End Sub

    ''' <summary>
    ''' Help listing the operators, functions, constants and the parameter t accepted in expression
    ''' fields; it only displays text.
    ''' </summary>
    Private Sub btnFunc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunc.Click

        System.Windows.Forms.MessageBox.Show( _
            "算術演算子" & vbCrLf & _
                " 足す: +, 引く: -, 掛ける: *, 割る: /" & vbCrLf & _
                " 累乗: ^, 余り: %, 整数除算: \" & vbCrLf & _
            vbCrLf & _
            "比較演算子(真: -1, 偽: 0)" & vbCrLf & _
                " 小なり: <, 大なり: >, 以下: <=, 以上: >=" & vbCrLf & _
                " 等しい: ==, 等しくない: !=" & vbCrLf & _
            vbCrLf & _
            "論理演算子(真: -1, 偽: 0)" & vbCrLf & _
                " 論理積(And): &&, 論理和(Or): ||, 否定(Not): !" & vbCrLf & _
            vbCrLf & _
            "関数" & vbCrLf & _
                " 三角関数: sin( ), cos( ), tan( ), atan( )" & vbCrLf & _
                " 双曲線関数: sinh( ), cosh( ), tanh( )" & vbCrLf & _
                " 指数関数: exp( ), 常用対数関数: log( ), 自然対数関数: ln( )" & vbCrLf & _
                " 平方根: sqrt( ), 絶対値: abs( ), 符号関数: sgn( )" & vbCrLf & _
                " 切り捨て: floor( ), 切り上げ: ceil( ), 四捨五入: round( )" & vbCrLf & _
                " 大きい値: max( , ), 小さい値: min( , )" & vbCrLf & _
                " 条件分岐: if(条件, 真の場合, 偽の場合)" & vbCrLf & _
            vbCrLf & _
            "定数" & vbCrLf & _
                " 円周率: pi, 自然対数: e" & vbCrLf & _
            vbCrLf & _
            "変数" & vbCrLf & _
                " パラメータ: t" _
            , "式で使用できる文字一覧" _
                )

    End Sub

    ''' <summary>
    ''' Help for the text commands; this button is enabled only while cheWordCommand is checked.
    ''' </summary>
    Private Sub btnSym_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSym.Click

        System.Windows.Forms.MessageBox.Show( _
            "太字 : \textbf{abc}" & vbCrLf & _
            "数式モード(アルファベットのみ斜体) : $abc$" & vbCrLf & _
            "下付き文字 : _{abc}, 上付き文字 : ^{abc}" & vbCrLf & _
            "改行 : \\" & vbCrLf & _
            vbCrLf & _
            "ギリシャ文字(小文字) : \alpha, \beta, \gamma, \delta, \epsilon, \zeta, \eta 等" & vbCrLf & _
            "ギリシャ文字(小文字変体) : \vartheta, \varpi, \varsigma, \varphi 等" & vbCrLf & _
            "ギリシャ文字(大文字) : \Gamma, \Delta, \Lambda, \Pi, \Sigma, \Psi, \Omega 等" & vbCrLf & _
            vbCrLf & _
            "二項演算子 : \pm, \times, \div, \cap, \cup, \vee, \wedge, \oplus, \otimes 等" & vbCrLf & _
            "関係演算子(向きあり) : \le, \subset, \subseteq, \in, \notin, \ge, \supset, \ni 等" & vbCrLf & _
            "関係演算子(向きなし) : \equiv, \approx, \cong, \neq, \propto, \perp 等" & vbCrLf & _
            vbCrLf & _
            "矢印 : \leftarrow, \Leftarrow, \leftrightarrow, \Leftrightarrow, \uparrow 等" & vbCrLf & _
            "関数(通常フォントに変更) : \sin, \cos, \exp, \log, \lim 等" & vbCrLf & _
            "その他 : \Re, \Im, \partial, \infty, \angle, \nabla, \forall, \exists, \clubsuit 等" & vbCrLf & _
            vbCrLf & _
            "これら以外にもいくつかTeXのコマンドに対応した文字が出力可能" & vbCrLf & _
            vbCrLf & _
            "注意：文字コマンドの後に普通の文字を続ける場合はスペースか{}で区切る" _
            , "使用できるコマンド一覧(一例)" _
            )

    End Sub

    '** FUNCTION *****************************************************************************

    Private Sub InitializeForm()
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        Dim mtag As Integer
        ' First pass finds the highest row number among the control tags, which sizes rowTop.
        For Each ctl As Control In Me.Controls
            mtag = Math.Max(mtag, CInt(ctl.Tag))
        Next ctl

        ' rowTop(r-1) first marks that row r has a visible control, then is overwritten with that
        ' row's vertical offset.
        Dim rowTop(mtag - 1) As Integer
        For Each ctl As Control In Me.Controls
            If CInt(ctl.Tag) > 0 Then
                If ctl.Visible = True Then
                    rowTop(CInt(ctl.Tag) - 1) = CONTROLINTERVAL
                End If
            End If
        Next ctl
        ' Visible rows take consecutive CONTROLINTERVAL slots; a hidden row gets the offset of the
        ' next visible row, so it takes no space. Example with three rows and row 2 hidden: marks
        ' 24, 0, 24 become offsets 0, 24, 24, giving Top 8 for row 1 and 32 for rows 2 and 3.
        Dim c As Integer = 0
        For i As Integer = 0 To mtag - 1
            If rowTop(i) > 0 Then
                rowTop(i) = c
                c += CONTROLINTERVAL
            Else
                rowTop(i) = c
            End If
        Next i
        ' Only controls with a positive row tag move; tag 0 controls keep their designer position.
        For Each ctl As Control In Me.Controls
            If CInt(ctl.Tag) > 0 Then
                ctl.Top = rowTop(CInt(ctl.Tag) - 1) + CONTROLMARGIN
            End If
        Next ctl
        ' Resize after moving so the form height follows the collapsed rows.
        SetFormSize()

    End Sub

    ''' <summary>
    ''' Insertion sort over the controls with a positive Tag: pt keeps their positions in
    ''' top-then-left order and pti the matching temporary TabIndex. The second loop turns each
    ''' temporary TabIndex into the control's sorted slot, so TabIndex runs from 0 in reading order.
    ''' The returned length counts these controls, not rows.
    ''' </summary>
    Private Function SetControlTab() As Integer
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        'Me.Tag='0'のコントロール及びボタン移動をしているのでコントロールのインデックスを直接参照する
        Dim count As Integer = 0        '行カウント
        Dim pt() As Point = {}          '座標が見つかったtagの左上点保存用
        Dim pti() As Integer = {}       'タブINDEX移し替え用
        For Each ctl As Control In Me.Controls
            ' Empty tags are skipped before CInt, and tag 0 is skipped by the next test.
            If ctl.Tag <> "" Then           'ボタンの場合は Tag = '0'
                If CInt(ctl.Tag) > 0 Then
                    'インデックスの取得・再格納
                    ReDim Preserve pt(pt.Length)    '初期位置格納配列追加
                    ReDim Preserve pti(pti.Length)
                    ' Temporary unique TabIndex, the 1-based arrival number, which serves as the
                    ' key stored in pti.
                    ctl.TabIndex = count + 1        'タブINDEX移し替え
                    'コントロールの座標を取得・格納
                    For i = pt.Length - 1 To 0 Step -1
                        If i = 0 Then      '始点としてコントロールの座標を保存
                            pt(i) = ctl.Location
                            pti(i) = count + 1
                        Else
                            ' Entry i-1 sorts after the new control if it is lower on the form, or
                            ' on the same Top and further right. Example: an entry at Left 10 and
                            ' a new control at Left 5 with the same Top make the entry shift, and
                            ' the new control lands before it.
                            If ctl.Top < pt(i - 1).Y Or (ctl.Top = pt(i - 1).Y And ctl.Left < pt(i - 1).X) Then
                                pt(i) = pt(i - 1)
                                pti(i) = pti(i - 1)
                            Else
                                pt(i) = ctl.Location
                                pti(i) = count + 1
                                Exit For
                            End If
                        End If
                    Next i
                    count += 1  '行をカウント
                End If
            End If
        Next ctl
        'ボタン以外を再移し替え
        For Each ctl As Control In Me.Controls
            If ctl.Tag <> "" Then           'ボタンの場合は Tag = '0'
                If CInt(ctl.Tag) > 0 Then
                    ' Replace the temporary key with the control's slot in the sorted arrays,
                    ' giving 0 to the top-left control.
                    For i = 0 To pt.Length - 1
                        If pti(i) = ctl.TabIndex Then
                            ctl.TabIndex = i
                            Exit For
                        End If
                    Next i
                End If
            End If
        Next
        '行数を返す
        Return pt.Length

    End Function

    ''' <summary>
    ''' Walks the controls in the new TabIndex order 0 to l-1 and counts rows: the counter rises
    ''' whenever a control's Top differs from the previous control's, and the count becomes its Tag.
    ''' Controls sharing a Top share a row number, e.g. Tops 8, 8, 40 give tags 1, 1, 2.
    ''' </summary>
    Private Sub SetControlTagFromTab(ByVal l As Integer)
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        'フォームのタグをタブ順に
        Dim lastTop As Integer = 0      '前のコントロールのTOP
        Dim c As Integer = 0        '行カウント
        'タグNO=(行に振られた順)コントロールのタグ番号
        For i = 0 To l - 1
            ' Finds the one control whose TabIndex equals i; Exit For leaves as soon as it has
            ' been tagged.
            For Each ctl As Control In Me.Controls
                '順番にコントロールのタグ番号を検出
                If ctl.Tag <> "" Then           'ボタンの場合は Tag = '0'
                    If CInt(ctl.Tag) > 0 And ctl.TabIndex = i Then
                        If ctl.Top <> lastTop Then      '順番に調べた上一のコントロールの位置と一致しなければ
                            c += 1
                        End If
                        lastTop = ctl.Top
                        ctl.Tag = c.ToString
                        'コントロールの順番が決まった時点でループを抜ける（次のi=順番の検出へ）
                        Exit For
                    End If
                End If
            Next ctl
        Next i
        Return
    End Sub

    ''' <summary>
    ''' Target client height is the lowest bottom edge of any visible control plus CONTROLMARGIN.
    ''' The outer Height changes by the difference, so the border and title bar sizes are kept.
    ''' Example: client height 200 and lowest bottom 150 give t 158, so the form shrinks by 42.
    ''' </summary>
    Public Sub SetFormSize()
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        Dim t As Integer = 0
        For Each ctl As Control In Me.Controls
            If ctl.Visible = True Then
                t = Math.Max(t, ctl.Top + ctl.Height + CONTROLMARGIN)
            End If
        Next ctl
        Me.Height = Me.Height + (t - Me.ClientSize.Height)
    End Sub

    ''' <summary>
    ''' Shows a full-open ColorDialog starting on initialColor and returns the user's result. Only
    ''' OK writes the choice to reColor, so after a cancel reColor keeps its old value.
    ''' </summary>
    Private Function ColorDlg(ByVal initialColor As System.Drawing.Color) As System.Windows.Forms.DialogResult
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        Dim cd As New System.Windows.Forms.ColorDialog()
        Dim ret As System.Windows.Forms.DialogResult

        Try
            'はじめに選択されている色を設定
            cd.Color = initialColor
            'ユーザー定義色も参照できる状態で開く
            cd.FullOpen = True
            '任意の色を指定できるようにする
            cd.AnyColor = True
            'ヘルプボタンを表示する
            cd.ShowHelp = True

            ret = cd.ShowDialog()

            'ダイアログを表示する
            If ret = System.Windows.Forms.DialogResult.OK Then
                'OKボタンがクリックされたとき、選択された色をグローバルに参照
                reColor = cd.Color
            End If
        Finally
            ' The dialog is disposed even if ShowDialog throws.
            cd.Dispose()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Picks white or black text for a label whose background is IColor. ToWin32 packs the colour
    ''' as blue*65536 + green*256 + red, and the three terms below pull out each byte and add them.
    ''' Example: pure red sums to 255, so the text is white; yellow (255,255,0) sums to 510 and gets
    ''' black.
    ''' </summary>
    Private Function GetVisibleColor(ByVal IColor As System.Drawing.Color) As System.Drawing.Color
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        Dim win32Color As Integer
        Dim colorSum As Integer

        win32Color = System.Drawing.ColorTranslator.ToWin32(IColor)
        'Win32色に変換(BGR -> RGB)

        '色の合計値(0,0,0～255,255,255)
        colorSum = win32Color \ 65536 _
                    + (win32Color \ 256) Mod 256 _
                    + win32Color Mod 256

        ' The threshold is an average of 128 per channel.
        If colorSum < (128 * 3) Then
            'ラベル色が黒に近い時、白の文字を返す
            Return System.Drawing.Color.FromArgb(255, 255, 255)
        Else
            'ラベル色が白に近い時、黒の文字を返す
            Return System.Drawing.Color.FromArgb(0, 0, 0)
        End If
    End Function

    ''' <summary>
    ''' Applies the mode chosen in cboColor: automatic hides the swatch, and select opens the
    ''' dialog; any other index, such as the mixed marker, changes nothing. ComAct blocks re-entry,
    ''' because setting cboColor.SelectedIndex below raises SelectedIndexChanged, which calls this
    ''' method again.
    ''' </summary>
    Private Sub SetFigColor()
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        If ComAct = False Then
            ComAct = True
            Select Case cboColor.SelectedIndex
                Case COLORMODEAUTO
                    '色選択が自動の時選択色を黒にして非表示に
                    lblColor.Visible = False
                    ' Resetting to black makes the next dialog open on black.
                    lblColor.BackColor = System.Drawing.Color.FromArgb(0, 0, 0)

                Case COLORMODESELECT
                    '色選択ダイアログを表示
                    If ColorDlg(lblColor.BackColor) = System.Windows.Forms.DialogResult.OK Then
                        '値セットされて返ってきたとき選択色を設定
                        lblColor.BackColor = reColor
                        ' The text is the Win32 value in hex without padding, so it reads in
                        ' blue-green-red order: pure blue shows FF0000 and pure red shows FF.
                        lblColor.Text = Hex(System.Drawing.ColorTranslator.ToWin32(reColor))
                        lblColor.ForeColor = GetVisibleColor(reColor)
                        lblColor.Visible = True

                    ElseIf lblColor.Visible = False Then
                        ' A cancel with no swatch showing (automatic or mixed) returns to
                        ' automatic; a cancel with a swatch showing keeps the previous colour.
                        cboColor.SelectedIndex = COLORMODEAUTO
                    End If
            End Select
            ComAct = False
        End If

    End Sub

    ''' <summary>
    ''' Same flow as SetFigColor for the fill controls, under the same ComAct guard.
    ''' </summary>
    Private Sub SetFigFColor()
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        If ComAct = False Then
            ComAct = True
            Select Case cboFColor.SelectedIndex
                Case COLORMODEAUTO
                    '色選択が自動の時選択色を黒にして非表示に
                    lblFColor.Visible = False
                    lblFColor.BackColor = System.Drawing.Color.FromArgb(0, 0, 0)

                Case COLORMODESELECT
                    '色選択ダイアログを表示
                    If ColorDlg(lblFColor.BackColor) = System.Windows.Forms.DialogResult.OK Then
                        '値セットされて返ってきたとき選択色を設定
                        lblFColor.BackColor = reColor
                        lblFColor.Text = Hex(System.Drawing.ColorTranslator.ToWin32(reColor))
                        lblFColor.ForeColor = GetVisibleColor(reColor)
                        lblFColor.Visible = True

                    ElseIf lblFColor.Visible = False Then
                        cboFColor.SelectedIndex = COLORMODEAUTO
                    End If

            End Select
            ComAct = False
        End If

    End Sub

    '** FUNCTION *****************************************************************************

    Private Enum EFONTSTYLEKIND
        ''' <summary>
        ''' Which style list cboFontStyle holds; INDETERMINATE means the loaded figures need
        ''' different lists, so only the mixed marker is offered.
        ''' </summary>
        INDETERMINATE           'なし
        NORMAL                  '通常のみ(ゴシック, 明朝)
        MEDIUMITALIC            '普通か斜体(その他フォント)
        BOLDITALIC              '太字, 斜体, 太字斜体(基本フォント)
        HORIZONTALVERTICAL       '横, 縦
    End Enum

    ''' <summary>
    ''' fskind is the style kind from the first font loaded, or INDETERMINATE once fonts disagree;
    ''' fstext is the style text to restore when the font combo returns to a family of that kind,
    ''' and it may be the marker.
    ''' </summary>
    Private fskind As EFONTSTYLEKIND = EFONTSTYLEKIND.INDETERMINATE
    Private fstext As String
    ''' <summary>
    ''' Builds the font number as family base plus style offset. Both parts start from fontbefore,
    ''' and each is replaced by its combo's choice unless that combo shows the marker, so a mixed
    ''' field keeps the figure's own value. Example: fontbefore 14 gives base 13 and offset 1;
    ''' choosing combo entry 7 with style index 2 gives 17 + 2 = 19.
    ''' </summary>
    Public Function GetComboFontAndFontStyle(ByVal fontbefore As clsPSFont.EFONT) As clsPSFont.EFONT
        '*  機能      : コンボボックス選択内容からフォントスタイルを取得
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし

        Dim i As Integer = 0

        i = ComboFontToFontNormal(FontToComboFont(fontbefore))

        Dim j As Integer = FontToComboFontStyle(fontbefore)

        If cboFont.Text <> INDETERMINATESTRING Then
            i = ComboFontToFontNormal(cboFont.SelectedIndex)
        End If
        If cboFontStyle.Text <> INDETERMINATESTRING Then
            j = cboFontStyle.SelectedIndex
        End If

        Return CType(i + j, clsPSFont.EFONT)

    End Function

    ''' <summary>
    ''' Maps a cboFont index to the first font number of its family. Entries 1-4 give 0, 4, 8, 12,
    ''' entries 6-10 give 13 to 29 in steps of four, and 14-15 give 35 and 37. Headers and unknown
    ''' entries fall back to 8, which FontToComboFont maps back to its default entry 3.
    ''' </summary>
    Private Function ComboFontToFontNormal(ByVal index As Integer) As Integer
        '*  機能      : コンボボックス番号をフォント番号へ変換(スタイル無視)
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        Select Case index
            Case 1 To 4
                Return ((index - 1) * 4) + 0
            Case 6 To 10
                Return ((index - 6) * 4) + 13
            Case 11
                Return 33
            Case 12
                Return 34
            Case 14, 15
                Return ((index - 14) * 2) + 35
            Case 17
                Return (index - 17) + 39
            Case Else
                Return 8

        End Select

    End Function

    ''' <summary>
    ''' Style list per font number: 0-11 and 13-32 have four styles, 33 only italic, and 35-38
    ''' horizontal or vertical; 12, 34, 39 and any other number have only the normal style.
    ''' </summary>
    Private Function GetFontStyleKind(ByVal ifont As clsPSFont.EFONT) As EFONTSTYLEKIND
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        Select Case ifont
            Case 0 To 11, 13 To 32
                Return EFONTSTYLEKIND.BOLDITALIC
            Case 33
                Return EFONTSTYLEKIND.MEDIUMITALIC
            Case 35 To 38
                Return EFONTSTYLEKIND.HORIZONTALVERTICAL
            Case Else
                Return EFONTSTYLEKIND.NORMAL
        End Select
    End Function

    ''' <summary>
    ''' Integer division folds a family's style variants onto one combo entry, e.g. font 22 gives
    ''' (22-13)\4+6 = 8, whose base ComboFontToFontNormal returns as 21. Unknown numbers keep the
    ''' default 3.
    ''' </summary>
    Private Function FontToComboFont(ByVal ifont As clsPSFont.EFONT) As Integer
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        Dim index As Integer = 3

        Select Case ifont
            Case 0 To 12
                index = ((ifont - 0) \ 4) + 1
            Case 13 To 32
                index = ((ifont - 13) \ 4) + 6
            Case 33 To 34
                index = (ifont - 33) + 11
            Case 35 To 38
                index = ((ifont - 35) \ 2) + 14
            Case 39
                index = 17
        End Select
        Return index

    End Function

    ''' <summary>
    ''' Offset within the family, which is also the item index in the style list; e.g. font 22 gives
    ''' (22-13) Mod 4 = 1. Single-style fonts give 0.
    ''' </summary>
    Private Function FontToComboFontStyle(ByVal ifont As clsPSFont.EFONT) As Integer
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        Select Case ifont
            Case 0 To 12
                Return (ifont - 0) Mod 4
            Case 13 To 32
                Return (ifont - 13) Mod 4
            Case 35 To 38
                Return (ifont - 35) Mod 2
            Case Else
                Return 0
        End Select
    End Function

    Public Sub SetComboFont(ByVal ifont As clsPSFont.EFONT)
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        SetComboBox(cboFont, FontToComboFont(ifont))

    End Sub

    ''' <summary>
    ''' The first call fills the style list for the font's kind and selects its style. Later calls
    ''' of the same kind add the marker when the style differs. A call of a different kind replaces
    ''' the whole list with the marker alone and sets fskind to INDETERMINATE, after which later
    ''' calls change nothing.
    ''' </summary>
    Public Sub SetComboFontStyle(ByVal ifont As clsPSFont.EFONT)
        Dim index As Integer = FontToComboFontStyle(ifont)
        If cboFontStyle.Enabled = True Then
            'フォントスタイルコントロールが表示されている

            If GetFontStyleKind(ifont) = fskind Then
                'フォントスタイルに複数にわたる種別がある場合は不定
                If cboFontStyle.SelectedIndex <> index And cboFontStyle.Text <> INDETERMINATESTRING Then
                    cboFontStyle.Items.Add(INDETERMINATESTRING)
                    cboFontStyle.SelectedIndex = cboFontStyle.Items.Count - 1
                    fstext = INDETERMINATESTRING
                End If
            Else
                If fskind <> EFONTSTYLEKIND.INDETERMINATE Then
                    cboFontStyle.Items.Clear()
                    cboFontStyle.Items.Add(INDETERMINATESTRING)
                    cboFontStyle.SelectedIndex = cboFontStyle.Items.Count - 1
                    fskind = EFONTSTYLEKIND.INDETERMINATE
                    fstext = INDETERMINATESTRING
                End If
            End If
        Else
            fskind = GetFontStyleKind(ifont)
            SetComboFontStyleKind(fskind)
            cboFontStyle.SelectedIndex = index
            fstext = cboFontStyle.Text
            ' Enabled serves as the loaded flag tested at the top of this method.
            cboFontStyle.Enabled = True
            cboFontStyle.Visible = True

        End If

    End Sub

    ''' <summary>
    ''' Item order must match FontToComboFontStyle: four-style fonts use offsets 0-3 in this order,
    ''' and horizontal/vertical fonts use 0-1.
    ''' </summary>
    Private Sub SetComboFontStyleKind(ByVal ifskind As EFONTSTYLEKIND)
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        cboFontStyle.Items.Clear()

        Select Case ifskind
            Case EFONTSTYLEKIND.BOLDITALIC
                cboFontStyle.Items.AddRange(New String() {"標準", "太字", "斜体", "太字斜体"})
            Case EFONTSTYLEKIND.MEDIUMITALIC
                cboFontStyle.Items.AddRange(New String() {"斜体"})
            Case EFONTSTYLEKIND.HORIZONTALVERTICAL
                cboFontStyle.Items.AddRange(New String() {"横", "縦"})
            Case EFONTSTYLEKIND.NORMAL
                cboFontStyle.Items.AddRange(New String() {"標準"})
        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds the style list for the newly chosen font while keeping the style state saved in
    ''' fskind and fstext.
    ''' </summary>
    Private Sub cboFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFont.SelectedIndexChanged
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        Select Case cboFont.SelectedIndex
            ' Entries 0, 5 and 13 are headers. Stepping to the next entry raises this event again,
            ' which runs the rest for the real font; the outer call then repeats it with the same
            ' index.
            Case 0, 5, 13
                '分類項目だった場合一つずらす
                cboFont.SelectedIndex += 1
        End Select
        ' While the font stays mixed, only a list shared by all figures can be shown; if their
        ' kinds differ, only the marker is offered.
        If cboFont.Text = INDETERMINATESTRING Then
            'フォントに不定がある場合はスタイルが不定の時しか 設定や変更は出来ない
            If fskind = EFONTSTYLEKIND.INDETERMINATE Then
                cboFontStyle.Items.Clear()
                cboFontStyle.Items.Add(INDETERMINATESTRING)
                cboFontStyle.SelectedIndex = cboFontStyle.Items.Count - 1
            Else
                SetComboFontStyleKind(fskind)
                If fstext = INDETERMINATESTRING Then
                    cboFontStyle.Items.Add(INDETERMINATESTRING)
                    cboFontStyle.SelectedIndex = cboFontStyle.Items.Count - 1
                Else
                    cboFontStyle.Text = fstext
                End If
            End If

        Else
            ' A family whose kind matches fskind restores the saved style text or marker; a
            ' different kind starts at the first style, because the old style may not exist in the
            ' new list.
            Dim tmp As EFONTSTYLEKIND = GetFontStyleKind(ComboFontToFontNormal(cboFont.SelectedIndex))
            SetComboFontStyleKind(tmp)
            If fskind = EFONTSTYLEKIND.INDETERMINATE Then
                cboFontStyle.SelectedIndex = 0
            Else
                If fstext = INDETERMINATESTRING And tmp = fskind Then
                    cboFontStyle.Items.Add(INDETERMINATESTRING)
                    cboFontStyle.SelectedIndex = cboFontStyle.Items.Count - 1
                Else
                    If tmp = fskind Then
                        cboFontStyle.Text = fstext
                    Else
                        cboFontStyle.SelectedIndex = 0
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub cheWordCommand_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cheWordCommand.CheckedChanged
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        btnSym.Enabled = cheWordCommand.Checked
    End Sub

    ''' <summary>
    ''' Same first-then-later pattern as SetComboBox: the first call sets the value and shows the
    ''' box with the labels and buttons on its row, and later calls switch to the indeterminate
    ''' state when a value differs. ThreeState is turned on only then, so a box whose values all
    ''' agreed stays two-state.
    ''' </summary>
    Public Sub SetCheckBox(ByRef che As System.Windows.Forms.CheckBox, ByVal bool As Boolean)
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        If che.Enabled = True Then
            If bool <> che.Checked Then
                che.CheckState = CheckState.Indeterminate
                che.ThreeState = True
            End If
        Else
            che.Checked = bool
            che.Enabled = True
            che.Visible = True
            For Each ctl As Control In Me.Controls
                If ctl.GetType Is GetType(System.Windows.Forms.Label) Or _
                    ctl.GetType Is GetType(System.Windows.Forms.Button) Then

                    ' Tags hold row numbers from SetControlTagFromTab, so an equal Tag marks a
                    ' label or button on the same row.
                    If ctl.Tag() = che.Tag() Then ctl.Visible = True
                End If
            Next ctl
        End If
    End Sub

    ''' <summary>
    ''' The first call selects index and shows the combo with its row's labels and buttons; later
    ''' calls only compare with the current selection.
    ''' </summary>
    Public Sub SetComboBox(ByRef cbo As System.Windows.Forms.ComboBox, ByVal index As Integer)
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        If cbo.Enabled = True Then
            ' A later shape with a different value turns the field into the mixed marker. The Text
            ' check stops the marker from being added twice, and INDETERMINATESTRING, with its
            ' Chr(29) suffix, must match exactly everywhere it is compared.
            If cbo.SelectedIndex <> index And cbo.Text <> INDETERMINATESTRING Then
                cbo.Items.Add(INDETERMINATESTRING)
                cbo.SelectedIndex = cbo.Items.Count - 1
            End If
        Else
            cbo.SelectedIndex = index
            cbo.Enabled = True
            cbo.Visible = True
            For Each ctl As Control In Me.Controls
                If ctl.GetType Is GetType(System.Windows.Forms.Label) Or _
                    ctl.GetType Is GetType(System.Windows.Forms.Button) Then

                    If ctl.Tag() = cbo.Tag() Then ctl.Visible = True
                End If
            Next ctl
        End If

    End Sub

    ''' <summary>
    ''' Variant that compares by Text instead of by index; a differing later value adds the marker
    ''' just as the index variant does.
    ''' </summary>
    Public Sub SetComboBox(ByRef cbo As System.Windows.Forms.ComboBox, ByVal istr As String)
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        If cbo.Enabled = True Then
            If cbo.Text <> istr And cbo.Text <> INDETERMINATESTRING Then
                cbo.Items.Add(INDETERMINATESTRING)
                cbo.SelectedIndex = cbo.Items.Count - 1
            End If

        Else
            cbo.Text = istr
            cbo.Enabled = True
            cbo.Visible = True
            For Each ctl As Control In Me.Controls
                If ctl.GetType Is GetType(System.Windows.Forms.Label) Or _
                    ctl.GetType Is GetType(System.Windows.Forms.Button) Then

                    If ctl.Tag() = cbo.Tag() Then ctl.Visible = True
                End If
            Next ctl
        End If
    End Sub

    ''' <summary>
    ''' bool tells whether the figure has an explicit colour, and col is that colour as a Win32
    ''' value. The first call selects select or automatic mode; for select it paints the swatch with
    ''' the colour, its hex text and a readable text colour. Later calls switch to mixed when the
    ''' mode or the colour differs from what is shown.
    ''' </summary>
    Public Sub SetColorComboBox(ByRef cbo As System.Windows.Forms.ComboBox, _
            ByRef lbl As System.Windows.Forms.Label, _
            ByRef bool As Boolean, ByRef col As Integer)
        '*  機能      : 
        '*  処理説明  : 
        '*  引数説明  : なし
        '*  戻り値    : なし
        If cbo.Enabled = True Then
            ' Xor is True when bool disagrees with the shown mode. Example: a first figure in red
            ' (255) and a second in blue (16711680) share the mode, but blue differs from the
            ' swatch colour, so the marker is added.
            If ((bool Xor cbo.SelectedIndex = COLORMODESELECT) Or col <> System.Drawing.ColorTranslator.ToWin32(lbl.BackColor)) _
                And cbo.Text <> INDETERMINATESTRING Then

                '色が不定の時
                cbo.Items.Add(INDETERMINATESTRING)
                cbo.SelectedIndex = cbo.Items.Count - 1
                ' With the swatch hidden, a later cancel in the colour dialog returns the combo to
                ' automatic, and the close handler records no explicit colour for it.
                lbl.Visible = False
            End If
        Else
            If bool Then
                ' Changing SelectedIndex raises the combo's SelectedIndexChanged; for cboColor and
                ' cboFColor that reaches SetFigColor or SetFigFColor, which opens the colour
                ' dialog on the select entry unless ComAct is already True.
                cbo.SelectedIndex = COLORMODESELECT
                lbl.BackColor = System.Drawing.ColorTranslator.FromWin32(col)
                lbl.Text = Hex(col)
                lbl.ForeColor = GetVisibleColor(System.Drawing.ColorTranslator.FromWin32(col))
                lbl.Visible = True
            Else
                cbo.SelectedIndex = COLORMODEAUTO
            End If
            cbo.Enabled = True
            cbo.Visible = True
            For Each ctl As Control In Me.Controls
                If ctl.GetType Is GetType(System.Windows.Forms.Label) Or _
                    ctl.GetType Is GetType(System.Windows.Forms.Button) Then

                    ' The swatch is skipped, because its visibility already follows bool above.
                    If ctl IsNot lbl Then
                        If ctl.Tag() = cbo.Tag() Then ctl.Visible = True
                    End If
                End If
            Next ctl
        End If
    End Sub

End Class
