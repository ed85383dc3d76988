<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFig
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFig))
        Me.cheCurve = New System.Windows.Forms.CheckBox
        Me.cheClose = New System.Windows.Forms.CheckBox
        Me.lblAngle = New System.Windows.Forms.Label
        Me.lblAngleTo = New System.Windows.Forms.Label
        Me.lblCol = New System.Windows.Forms.Label
        Me.lblFCol = New System.Windows.Forms.Label
        Me.cboColor = New System.Windows.Forms.ComboBox
        Me.cboFColor = New System.Windows.Forms.ComboBox
        Me.lblWord = New System.Windows.Forms.Label
        Me.cboFont = New System.Windows.Forms.ComboBox
        Me.lblFont = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblColor = New System.Windows.Forms.Label
        Me.lblFColor = New System.Windows.Forms.Label
        Me.lblLKind = New System.Windows.Forms.Label
        Me.cboLKind = New System.Windows.Forms.ComboBox
        Me.cboLWidth = New System.Windows.Forms.ComboBox
        Me.cboFontSize = New System.Windows.Forms.ComboBox
        Me.cboWord = New System.Windows.Forms.ComboBox
        Me.cboAngleStart = New System.Windows.Forms.ComboBox
        Me.cboAngleEnd = New System.Windows.Forms.ComboBox
        Me.lblArrow = New System.Windows.Forms.Label
        Me.cboArrow = New System.Windows.Forms.ComboBox
        Me.cboFuncX = New System.Windows.Forms.ComboBox
        Me.lblFuncX = New System.Windows.Forms.Label
        Me.cboFuncY = New System.Windows.Forms.ComboBox
        Me.lblFuncY = New System.Windows.Forms.Label
        Me.cboTDomStart = New System.Windows.Forms.ComboBox
        Me.lblTDom = New System.Windows.Forms.Label
        Me.lblTDomTo = New System.Windows.Forms.Label
        Me.cboTDomEnd = New System.Windows.Forms.ComboBox
        Me.lblTInterval = New System.Windows.Forms.Label
        Me.cboTInterval = New System.Windows.Forms.ComboBox
        Me.btnFunc = New System.Windows.Forms.Button
        Me.lblFuncZoom = New System.Windows.Forms.Label
        Me.lblFuncZoomX = New System.Windows.Forms.Label
        Me.lblFuncZoomY = New System.Windows.Forms.Label
        Me.cboFuncZoomY = New System.Windows.Forms.ComboBox
        Me.cboFuncZoomX = New System.Windows.Forms.ComboBox
        Me.btnSym = New System.Windows.Forms.Button
        Me.lblFontSize = New System.Windows.Forms.Label
        Me.lblWordZoom = New System.Windows.Forms.Label
        Me.cboWordZoomY = New System.Windows.Forms.ComboBox
        Me.cboWordZoomX = New System.Windows.Forms.ComboBox
        Me.lblWordZoomY = New System.Windows.Forms.Label
        Me.lblWordZoomX = New System.Windows.Forms.Label
        Me.lblLWidth = New System.Windows.Forms.Label
        Me.cboFontStyle = New System.Windows.Forms.ComboBox
        Me.lblRound = New System.Windows.Forms.Label
        Me.cboRoundY = New System.Windows.Forms.ComboBox
        Me.cboRoundX = New System.Windows.Forms.ComboBox
        Me.lblRoundY = New System.Windows.Forms.Label
        Me.lblRoundX = New System.Windows.Forms.Label
        Me.lblLTerminal = New System.Windows.Forms.Label
        Me.lblLShape = New System.Windows.Forms.Label
        Me.lblWordCommand = New System.Windows.Forms.Label
        Me.lblEdit = New System.Windows.Forms.Label
        Me.cheUnlock = New System.Windows.Forms.CheckBox
        Me.cheWordCommand = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'cheCurve
        '
        Me.cheCurve.Enabled = False
        Me.cheCurve.Location = New System.Drawing.Point(96, 32)
        Me.cheCurve.Name = "cheCurve"
        Me.cheCurve.Size = New System.Drawing.Size(160, 16)
        Me.cheCurve.TabIndex = 11
        Me.cheCurve.Tag = "1"
        Me.cheCurve.Text = "曲線"
        Me.cheCurve.Visible = False
        '
        'cheClose
        '
        Me.cheClose.Enabled = False
        Me.cheClose.Location = New System.Drawing.Point(96, 56)
        Me.cheClose.Name = "cheClose"
        Me.cheClose.Size = New System.Drawing.Size(160, 16)
        Me.cheClose.TabIndex = 13
        Me.cheClose.Tag = "1"
        Me.cheClose.Text = "閉じる"
        Me.cheClose.Visible = False
        '
        'lblAngle
        '
        Me.lblAngle.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblAngle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAngle.Location = New System.Drawing.Point(8, 176)
        Me.lblAngle.Name = "lblAngle"
        Me.lblAngle.Size = New System.Drawing.Size(80, 16)
        Me.lblAngle.TabIndex = 30
        Me.lblAngle.Tag = "1"
        Me.lblAngle.Text = "描画角(&H):"
        Me.lblAngle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblAngle.Visible = False
        '
        'lblAngleTo
        '
        Me.lblAngleTo.Location = New System.Drawing.Point(136, 176)
        Me.lblAngleTo.Name = "lblAngleTo"
        Me.lblAngleTo.Size = New System.Drawing.Size(22, 16)
        Me.lblAngleTo.TabIndex = 32
        Me.lblAngleTo.Tag = "1"
        Me.lblAngleTo.Text = "～"
        Me.lblAngleTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblAngleTo.Visible = False
        '
        'lblCol
        '
        Me.lblCol.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblCol.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCol.Location = New System.Drawing.Point(8, 320)
        Me.lblCol.Name = "lblCol"
        Me.lblCol.Size = New System.Drawing.Size(80, 16)
        Me.lblCol.TabIndex = 60
        Me.lblCol.Tag = "1"
        Me.lblCol.Text = "線色(&L):"
        Me.lblCol.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblCol.Visible = False
        '
        'lblFCol
        '
        Me.lblFCol.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFCol.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFCol.Location = New System.Drawing.Point(8, 344)
        Me.lblFCol.Name = "lblFCol"
        Me.lblFCol.Size = New System.Drawing.Size(80, 16)
        Me.lblFCol.TabIndex = 63
        Me.lblFCol.Tag = "1"
        Me.lblFCol.Text = "塗色(&N):"
        Me.lblFCol.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblFCol.Visible = False
        '
        'cboColor
        '
        Me.cboColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboColor.Enabled = False
        Me.cboColor.Items.AddRange(New Object() {"自動", "色選択..."})
        Me.cboColor.Location = New System.Drawing.Point(96, 320)
        Me.cboColor.Name = "cboColor"
        Me.cboColor.Size = New System.Drawing.Size(96, 20)
        Me.cboColor.TabIndex = 61
        Me.cboColor.Tag = "1"
        Me.cboColor.Visible = False
        '
        'cboFColor
        '
        Me.cboFColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFColor.Enabled = False
        Me.cboFColor.Items.AddRange(New Object() {"自動", "色選択..."})
        Me.cboFColor.Location = New System.Drawing.Point(96, 344)
        Me.cboFColor.Name = "cboFColor"
        Me.cboFColor.Size = New System.Drawing.Size(96, 20)
        Me.cboFColor.TabIndex = 64
        Me.cboFColor.Tag = "1"
        Me.cboFColor.Visible = False
        '
        'lblWord
        '
        Me.lblWord.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblWord.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblWord.Location = New System.Drawing.Point(8, 200)
        Me.lblWord.Name = "lblWord"
        Me.lblWord.Size = New System.Drawing.Size(80, 16)
        Me.lblWord.TabIndex = 40
        Me.lblWord.Tag = "1"
        Me.lblWord.Text = "文字列(&S):"
        Me.lblWord.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblWord.Visible = False
        '
        'cboFont
        '
        Me.cboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFont.DropDownWidth = 200
        Me.cboFont.Enabled = False
        Me.cboFont.Items.AddRange(New Object() {"(欧文基本)", " Courier", " Helvetica", " Times", " Symbol", "(欧文その他(表示が異なる可能性高))", " Avangarde", " Bookman", " Helvetica-Narrow", " NewCenturySchlbk", " Palatino", " ZapfChancery", " ZapfDingbats", "(和文)", " 明朝", " ゴシック"})
        Me.cboFont.Location = New System.Drawing.Point(96, 224)
        Me.cboFont.MaxDropDownItems = 20
        Me.cboFont.Name = "cboFont"
        Me.cboFont.Size = New System.Drawing.Size(80, 20)
        Me.cboFont.TabIndex = 43
        Me.cboFont.Tag = "1"
        Me.cboFont.Visible = False
        '
        'lblFont
        '
        Me.lblFont.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFont.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFont.Location = New System.Drawing.Point(8, 224)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.Size = New System.Drawing.Size(80, 16)
        Me.lblFont.TabIndex = 42
        Me.lblFont.Tag = "1"
        Me.lblFont.Text = "フォント(&F):"
        Me.lblFont.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblFont.Visible = False
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(272, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 100
        Me.btnOK.Tag = "0"
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(272, 40)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 101
        Me.btnCancel.Tag = "0"
        Me.btnCancel.Text = "ｷｬﾝｾﾙ"
        '
        'lblColor
        '
        Me.lblColor.BackColor = System.Drawing.Color.Black
        Me.lblColor.ForeColor = System.Drawing.Color.White
        Me.lblColor.Location = New System.Drawing.Point(200, 320)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(64, 16)
        Me.lblColor.TabIndex = 62
        Me.lblColor.Tag = "1"
        Me.lblColor.Text = "0"
        Me.lblColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblColor.Visible = False
        '
        'lblFColor
        '
        Me.lblFColor.BackColor = System.Drawing.Color.Black
        Me.lblFColor.ForeColor = System.Drawing.Color.White
        Me.lblFColor.Location = New System.Drawing.Point(200, 344)
        Me.lblFColor.Name = "lblFColor"
        Me.lblFColor.Size = New System.Drawing.Size(64, 16)
        Me.lblFColor.TabIndex = 65
        Me.lblFColor.Tag = "1"
        Me.lblFColor.Text = "0"
        Me.lblFColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblFColor.Visible = False
        '
        'lblLKind
        '
        Me.lblLKind.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLKind.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLKind.Location = New System.Drawing.Point(8, 80)
        Me.lblLKind.Name = "lblLKind"
        Me.lblLKind.Size = New System.Drawing.Size(80, 16)
        Me.lblLKind.TabIndex = 14
        Me.lblLKind.Tag = "1"
        Me.lblLKind.Text = "線種(&K):"
        Me.lblLKind.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblLKind.Visible = False
        '
        'cboLKind
        '
        Me.cboLKind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLKind.Enabled = False
        Me.cboLKind.Items.AddRange(New Object() {"実線", "破線", "点線", "一点鎖線"})
        Me.cboLKind.Location = New System.Drawing.Point(96, 80)
        Me.cboLKind.Name = "cboLKind"
        Me.cboLKind.Size = New System.Drawing.Size(96, 20)
        Me.cboLKind.TabIndex = 15
        Me.cboLKind.Tag = "1"
        Me.cboLKind.Visible = False
        '
        'cboLWidth
        '
        Me.cboLWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboLWidth.Enabled = False
        Me.cboLWidth.Location = New System.Drawing.Point(96, 104)
        Me.cboLWidth.Name = "cboLWidth"
        Me.cboLWidth.Size = New System.Drawing.Size(40, 20)
        Me.cboLWidth.TabIndex = 17
        Me.cboLWidth.Tag = "1"
        Me.cboLWidth.Text = "1"
        Me.cboLWidth.Visible = False
        '
        'cboFontSize
        '
        Me.cboFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboFontSize.Enabled = False
        Me.cboFontSize.Location = New System.Drawing.Point(96, 272)
        Me.cboFontSize.Name = "cboFontSize"
        Me.cboFontSize.Size = New System.Drawing.Size(40, 20)
        Me.cboFontSize.TabIndex = 49
        Me.cboFontSize.Tag = "1"
        Me.cboFontSize.Text = "12"
        Me.cboFontSize.Visible = False
        '
        'cboWord
        '
        Me.cboWord.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboWord.Enabled = False
        Me.cboWord.Location = New System.Drawing.Point(96, 200)
        Me.cboWord.Name = "cboWord"
        Me.cboWord.Size = New System.Drawing.Size(168, 20)
        Me.cboWord.TabIndex = 41
        Me.cboWord.Tag = "1"
        Me.cboWord.Text = "文字"
        Me.cboWord.Visible = False
        '
        'cboAngleStart
        '
        Me.cboAngleStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboAngleStart.Enabled = False
        Me.cboAngleStart.Location = New System.Drawing.Point(96, 176)
        Me.cboAngleStart.Name = "cboAngleStart"
        Me.cboAngleStart.Size = New System.Drawing.Size(40, 20)
        Me.cboAngleStart.TabIndex = 31
        Me.cboAngleStart.Tag = "1"
        Me.cboAngleStart.Text = "0"
        Me.cboAngleStart.Visible = False
        '
        'cboAngleEnd
        '
        Me.cboAngleEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboAngleEnd.Enabled = False
        Me.cboAngleEnd.Location = New System.Drawing.Point(152, 176)
        Me.cboAngleEnd.Name = "cboAngleEnd"
        Me.cboAngleEnd.Size = New System.Drawing.Size(40, 20)
        Me.cboAngleEnd.TabIndex = 33
        Me.cboAngleEnd.Tag = "1"
        Me.cboAngleEnd.Text = "0"
        Me.cboAngleEnd.Visible = False
        '
        'lblArrow
        '
        Me.lblArrow.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblArrow.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblArrow.Location = New System.Drawing.Point(8, 128)
        Me.lblArrow.Name = "lblArrow"
        Me.lblArrow.Size = New System.Drawing.Size(80, 16)
        Me.lblArrow.TabIndex = 18
        Me.lblArrow.Tag = "1"
        Me.lblArrow.Text = "矢印(&A):"
        Me.lblArrow.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblArrow.Visible = False
        '
        'cboArrow
        '
        Me.cboArrow.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboArrow.Enabled = False
        Me.cboArrow.Items.AddRange(New Object() {"なし", "始点のみ", "終点のみ", "始点と終点"})
        Me.cboArrow.Location = New System.Drawing.Point(96, 128)
        Me.cboArrow.Name = "cboArrow"
        Me.cboArrow.Size = New System.Drawing.Size(96, 20)
        Me.cboArrow.TabIndex = 19
        Me.cboArrow.Tag = "1"
        Me.cboArrow.Visible = False
        '
        'cboFuncX
        '
        Me.cboFuncX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboFuncX.Enabled = False
        Me.cboFuncX.Location = New System.Drawing.Point(96, 416)
        Me.cboFuncX.Name = "cboFuncX"
        Me.cboFuncX.Size = New System.Drawing.Size(120, 20)
        Me.cboFuncX.TabIndex = 77
        Me.cboFuncX.Tag = "1"
        Me.cboFuncX.Visible = False
        '
        'lblFuncX
        '
        Me.lblFuncX.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFuncX.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFuncX.Location = New System.Drawing.Point(8, 416)
        Me.lblFuncX.Name = "lblFuncX"
        Me.lblFuncX.Size = New System.Drawing.Size(80, 16)
        Me.lblFuncX.TabIndex = 76
        Me.lblFuncX.Tag = "1"
        Me.lblFuncX.Text = "tの式(&X): x ="
        Me.lblFuncX.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblFuncX.Visible = False
        '
        'cboFuncY
        '
        Me.cboFuncY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboFuncY.Enabled = False
        Me.cboFuncY.Location = New System.Drawing.Point(96, 440)
        Me.cboFuncY.Name = "cboFuncY"
        Me.cboFuncY.Size = New System.Drawing.Size(120, 20)
        Me.cboFuncY.TabIndex = 79
        Me.cboFuncY.Tag = "1"
        Me.cboFuncY.Visible = False
        '
        'lblFuncY
        '
        Me.lblFuncY.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFuncY.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFuncY.Location = New System.Drawing.Point(8, 440)
        Me.lblFuncY.Name = "lblFuncY"
        Me.lblFuncY.Size = New System.Drawing.Size(80, 16)
        Me.lblFuncY.TabIndex = 78
        Me.lblFuncY.Tag = "1"
        Me.lblFuncY.Text = "tの式(&Y): y ="
        Me.lblFuncY.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblFuncY.Visible = False
        '
        'cboTDomStart
        '
        Me.cboTDomStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboTDomStart.Enabled = False
        Me.cboTDomStart.Location = New System.Drawing.Point(96, 368)
        Me.cboTDomStart.Name = "cboTDomStart"
        Me.cboTDomStart.Size = New System.Drawing.Size(40, 20)
        Me.cboTDomStart.TabIndex = 71
        Me.cboTDomStart.Tag = "1"
        Me.cboTDomStart.Text = "0"
        Me.cboTDomStart.Visible = False
        '
        'lblTDom
        '
        Me.lblTDom.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblTDom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTDom.Location = New System.Drawing.Point(8, 368)
        Me.lblTDom.Name = "lblTDom"
        Me.lblTDom.Size = New System.Drawing.Size(80, 16)
        Me.lblTDom.TabIndex = 70
        Me.lblTDom.Tag = "1"
        Me.lblTDom.Text = "tの定義域(&T):"
        Me.lblTDom.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblTDom.Visible = False
        '
        'lblTDomTo
        '
        Me.lblTDomTo.Location = New System.Drawing.Point(136, 368)
        Me.lblTDomTo.Name = "lblTDomTo"
        Me.lblTDomTo.Size = New System.Drawing.Size(22, 16)
        Me.lblTDomTo.TabIndex = 72
        Me.lblTDomTo.Tag = "1"
        Me.lblTDomTo.Text = "～"
        Me.lblTDomTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTDomTo.Visible = False
        '
        'cboTDomEnd
        '
        Me.cboTDomEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboTDomEnd.Enabled = False
        Me.cboTDomEnd.Location = New System.Drawing.Point(152, 368)
        Me.cboTDomEnd.Name = "cboTDomEnd"
        Me.cboTDomEnd.Size = New System.Drawing.Size(40, 20)
        Me.cboTDomEnd.TabIndex = 73
        Me.cboTDomEnd.Tag = "1"
        Me.cboTDomEnd.Text = "1"
        Me.cboTDomEnd.Visible = False
        '
        'lblTInterval
        '
        Me.lblTInterval.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblTInterval.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTInterval.Location = New System.Drawing.Point(8, 392)
        Me.lblTInterval.Name = "lblTInterval"
        Me.lblTInterval.Size = New System.Drawing.Size(80, 16)
        Me.lblTInterval.TabIndex = 74
        Me.lblTInterval.Tag = "1"
        Me.lblTInterval.Text = "tの間隔(&I):"
        Me.lblTInterval.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblTInterval.Visible = False
        '
        'cboTInterval
        '
        Me.cboTInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboTInterval.Enabled = False
        Me.cboTInterval.Location = New System.Drawing.Point(96, 392)
        Me.cboTInterval.Name = "cboTInterval"
        Me.cboTInterval.Size = New System.Drawing.Size(40, 20)
        Me.cboTInterval.TabIndex = 75
        Me.cboTInterval.Tag = "1"
        Me.cboTInterval.Text = "0.1"
        Me.cboTInterval.Visible = False
        '
        'btnFunc
        '
        Me.btnFunc.Location = New System.Drawing.Point(224, 416)
        Me.btnFunc.Name = "btnFunc"
        Me.btnFunc.Size = New System.Drawing.Size(40, 44)
        Me.btnFunc.TabIndex = 80
        Me.btnFunc.Tag = "1"
        Me.btnFunc.Text = "演算一覧(&E)..."
        Me.btnFunc.Visible = False
        '
        'lblFuncZoom
        '
        Me.lblFuncZoom.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFuncZoom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFuncZoom.Location = New System.Drawing.Point(8, 464)
        Me.lblFuncZoom.Name = "lblFuncZoom"
        Me.lblFuncZoom.Size = New System.Drawing.Size(80, 16)
        Me.lblFuncZoom.TabIndex = 81
        Me.lblFuncZoom.Tag = "1"
        Me.lblFuncZoom.Text = "1の長さ(&M):"
        Me.lblFuncZoom.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblFuncZoom.Visible = False
        '
        'lblFuncZoomX
        '
        Me.lblFuncZoomX.Location = New System.Drawing.Point(96, 464)
        Me.lblFuncZoomX.Name = "lblFuncZoomX"
        Me.lblFuncZoomX.Size = New System.Drawing.Size(22, 16)
        Me.lblFuncZoomX.TabIndex = 82
        Me.lblFuncZoomX.Tag = "1"
        Me.lblFuncZoomX.Text = "X:"
        Me.lblFuncZoomX.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblFuncZoomX.Visible = False
        '
        'lblFuncZoomY
        '
        Me.lblFuncZoomY.Location = New System.Drawing.Point(160, 464)
        Me.lblFuncZoomY.Name = "lblFuncZoomY"
        Me.lblFuncZoomY.Size = New System.Drawing.Size(22, 16)
        Me.lblFuncZoomY.TabIndex = 84
        Me.lblFuncZoomY.Tag = "1"
        Me.lblFuncZoomY.Text = "Y:"
        Me.lblFuncZoomY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblFuncZoomY.Visible = False
        '
        'cboFuncZoomY
        '
        Me.cboFuncZoomY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboFuncZoomY.Enabled = False
        Me.cboFuncZoomY.Location = New System.Drawing.Point(176, 464)
        Me.cboFuncZoomY.Name = "cboFuncZoomY"
        Me.cboFuncZoomY.Size = New System.Drawing.Size(40, 20)
        Me.cboFuncZoomY.TabIndex = 85
        Me.cboFuncZoomY.Tag = "1"
        Me.cboFuncZoomY.Text = "10"
        Me.cboFuncZoomY.Visible = False
        '
        'cboFuncZoomX
        '
        Me.cboFuncZoomX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboFuncZoomX.Enabled = False
        Me.cboFuncZoomX.Location = New System.Drawing.Point(112, 464)
        Me.cboFuncZoomX.Name = "cboFuncZoomX"
        Me.cboFuncZoomX.Size = New System.Drawing.Size(40, 20)
        Me.cboFuncZoomX.TabIndex = 83
        Me.cboFuncZoomX.Tag = "1"
        Me.cboFuncZoomX.Text = "10"
        Me.cboFuncZoomX.Visible = False
        '
        'btnSym
        '
        Me.btnSym.Enabled = False
        Me.btnSym.Location = New System.Drawing.Point(184, 248)
        Me.btnSym.Name = "btnSym"
        Me.btnSym.Size = New System.Drawing.Size(80, 32)
        Me.btnSym.TabIndex = 47
        Me.btnSym.Tag = "1"
        Me.btnSym.Text = "コマンド一覧(&P)..."
        Me.btnSym.Visible = False
        '
        'lblFontSize
        '
        Me.lblFontSize.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblFontSize.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFontSize.Location = New System.Drawing.Point(8, 272)
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.Size = New System.Drawing.Size(80, 16)
        Me.lblFontSize.TabIndex = 48
        Me.lblFontSize.Tag = "1"
        Me.lblFontSize.Text = "サイズ(&O):"
        Me.lblFontSize.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblFontSize.Visible = False
        '
        'lblWordZoom
        '
        Me.lblWordZoom.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblWordZoom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblWordZoom.Location = New System.Drawing.Point(8, 296)
        Me.lblWordZoom.Name = "lblWordZoom"
        Me.lblWordZoom.Size = New System.Drawing.Size(80, 16)
        Me.lblWordZoom.TabIndex = 50
        Me.lblWordZoom.Tag = "1"
        Me.lblWordZoom.Text = "倍率(&Z):"
        Me.lblWordZoom.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblWordZoom.Visible = False
        '
        'cboWordZoomY
        '
        Me.cboWordZoomY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboWordZoomY.Enabled = False
        Me.cboWordZoomY.Location = New System.Drawing.Point(176, 296)
        Me.cboWordZoomY.Name = "cboWordZoomY"
        Me.cboWordZoomY.Size = New System.Drawing.Size(40, 20)
        Me.cboWordZoomY.TabIndex = 54
        Me.cboWordZoomY.Tag = "1"
        Me.cboWordZoomY.Text = "1"
        Me.cboWordZoomY.Visible = False
        '
        'cboWordZoomX
        '
        Me.cboWordZoomX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboWordZoomX.Enabled = False
        Me.cboWordZoomX.Location = New System.Drawing.Point(112, 296)
        Me.cboWordZoomX.Name = "cboWordZoomX"
        Me.cboWordZoomX.Size = New System.Drawing.Size(40, 20)
        Me.cboWordZoomX.TabIndex = 52
        Me.cboWordZoomX.Tag = "1"
        Me.cboWordZoomX.Text = "1"
        Me.cboWordZoomX.Visible = False
        '
        'lblWordZoomY
        '
        Me.lblWordZoomY.Location = New System.Drawing.Point(160, 296)
        Me.lblWordZoomY.Name = "lblWordZoomY"
        Me.lblWordZoomY.Size = New System.Drawing.Size(22, 16)
        Me.lblWordZoomY.TabIndex = 53
        Me.lblWordZoomY.Tag = "1"
        Me.lblWordZoomY.Text = "Y:"
        Me.lblWordZoomY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblWordZoomY.Visible = False
        '
        'lblWordZoomX
        '
        Me.lblWordZoomX.Location = New System.Drawing.Point(96, 296)
        Me.lblWordZoomX.Name = "lblWordZoomX"
        Me.lblWordZoomX.Size = New System.Drawing.Size(22, 16)
        Me.lblWordZoomX.TabIndex = 51
        Me.lblWordZoomX.Tag = "1"
        Me.lblWordZoomX.Text = "X:"
        Me.lblWordZoomX.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblWordZoomX.Visible = False
        '
        'lblLWidth
        '
        Me.lblLWidth.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLWidth.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLWidth.Location = New System.Drawing.Point(8, 104)
        Me.lblLWidth.Name = "lblLWidth"
        Me.lblLWidth.Size = New System.Drawing.Size(80, 16)
        Me.lblLWidth.TabIndex = 16
        Me.lblLWidth.Tag = "1"
        Me.lblLWidth.Text = "線幅(&W):"
        Me.lblLWidth.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblLWidth.Visible = False
        '
        'cboFontStyle
        '
        Me.cboFontStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontStyle.Enabled = False
        Me.cboFontStyle.Items.AddRange(New Object() {"普通", "太字", "斜体", "太字斜体"})
        Me.cboFontStyle.Location = New System.Drawing.Point(176, 224)
        Me.cboFontStyle.Name = "cboFontStyle"
        Me.cboFontStyle.Size = New System.Drawing.Size(48, 20)
        Me.cboFontStyle.TabIndex = 44
        Me.cboFontStyle.Tag = "1"
        Me.cboFontStyle.Visible = False
        '
        'lblRound
        '
        Me.lblRound.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblRound.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRound.Location = New System.Drawing.Point(8, 152)
        Me.lblRound.Name = "lblRound"
        Me.lblRound.Size = New System.Drawing.Size(80, 16)
        Me.lblRound.TabIndex = 25
        Me.lblRound.Tag = "1"
        Me.lblRound.Text = "角丸率(&R):"
        Me.lblRound.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblRound.Visible = False
        '
        'cboRoundY
        '
        Me.cboRoundY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboRoundY.Enabled = False
        Me.cboRoundY.Location = New System.Drawing.Point(176, 152)
        Me.cboRoundY.Name = "cboRoundY"
        Me.cboRoundY.Size = New System.Drawing.Size(40, 20)
        Me.cboRoundY.TabIndex = 29
        Me.cboRoundY.Tag = "1"
        Me.cboRoundY.Text = "0"
        Me.cboRoundY.Visible = False
        '
        'cboRoundX
        '
        Me.cboRoundX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboRoundX.Enabled = False
        Me.cboRoundX.Location = New System.Drawing.Point(112, 152)
        Me.cboRoundX.Name = "cboRoundX"
        Me.cboRoundX.Size = New System.Drawing.Size(40, 20)
        Me.cboRoundX.TabIndex = 27
        Me.cboRoundX.Tag = "1"
        Me.cboRoundX.Text = "0"
        Me.cboRoundX.Visible = False
        '
        'lblRoundY
        '
        Me.lblRoundY.Location = New System.Drawing.Point(160, 152)
        Me.lblRoundY.Name = "lblRoundY"
        Me.lblRoundY.Size = New System.Drawing.Size(22, 16)
        Me.lblRoundY.TabIndex = 28
        Me.lblRoundY.Tag = "1"
        Me.lblRoundY.Text = "Y:"
        Me.lblRoundY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRoundY.Visible = False
        '
        'lblRoundX
        '
        Me.lblRoundX.Location = New System.Drawing.Point(96, 152)
        Me.lblRoundX.Name = "lblRoundX"
        Me.lblRoundX.Size = New System.Drawing.Size(22, 16)
        Me.lblRoundX.TabIndex = 26
        Me.lblRoundX.Tag = "1"
        Me.lblRoundX.Text = "X:"
        Me.lblRoundX.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRoundX.Visible = False
        '
        'lblLTerminal
        '
        Me.lblLTerminal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLTerminal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLTerminal.Location = New System.Drawing.Point(8, 56)
        Me.lblLTerminal.Name = "lblLTerminal"
        Me.lblLTerminal.Size = New System.Drawing.Size(80, 16)
        Me.lblLTerminal.TabIndex = 12
        Me.lblLTerminal.Tag = "1"
        Me.lblLTerminal.Text = "端点(&C):"
        Me.lblLTerminal.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblLTerminal.Visible = False
        '
        'lblLShape
        '
        Me.lblLShape.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLShape.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLShape.Location = New System.Drawing.Point(8, 32)
        Me.lblLShape.Name = "lblLShape"
        Me.lblLShape.Size = New System.Drawing.Size(80, 16)
        Me.lblLShape.TabIndex = 56
        Me.lblLShape.Tag = "10"
        Me.lblLShape.Text = "線状(&B):"
        Me.lblLShape.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblLShape.Visible = False
        '
        'lblWordCommand
        '
        Me.lblWordCommand.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblWordCommand.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblWordCommand.Location = New System.Drawing.Point(8, 248)
        Me.lblWordCommand.Name = "lblWordCommand"
        Me.lblWordCommand.Size = New System.Drawing.Size(80, 16)
        Me.lblWordCommand.TabIndex = 45
        Me.lblWordCommand.Tag = "1"
        Me.lblWordCommand.Text = "コマンド(&U):"
        Me.lblWordCommand.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblWordCommand.Visible = False
        '
        'lblEdit
        '
        Me.lblEdit.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblEdit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblEdit.Location = New System.Drawing.Point(8, 8)
        Me.lblEdit.Name = "lblEdit"
        Me.lblEdit.Size = New System.Drawing.Size(80, 16)
        Me.lblEdit.TabIndex = 0
        Me.lblEdit.Tag = "1"
        Me.lblEdit.Text = "変形(&D):"
        Me.lblEdit.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblEdit.Visible = False
        '
        'cheUnlock
        '
        Me.cheUnlock.Enabled = False
        Me.cheUnlock.Location = New System.Drawing.Point(96, 8)
        Me.cheUnlock.Name = "cheUnlock"
        Me.cheUnlock.Size = New System.Drawing.Size(160, 16)
        Me.cheUnlock.TabIndex = 1
        Me.cheUnlock.Tag = "1"
        Me.cheUnlock.Text = "グループ化時変形可能"
        Me.cheUnlock.Visible = False
        '
        'cheWordCommand
        '
        Me.cheWordCommand.Enabled = False
        Me.cheWordCommand.Location = New System.Drawing.Point(96, 248)
        Me.cheWordCommand.Name = "cheWordCommand"
        Me.cheWordCommand.Size = New System.Drawing.Size(88, 16)
        Me.cheWordCommand.TabIndex = 46
        Me.cheWordCommand.Tag = "1"
        Me.cheWordCommand.Text = "コマンド使用"
        Me.cheWordCommand.Visible = False
        '
        'frmFig
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(352, 490)
        Me.Controls.Add(Me.cheWordCommand)
        Me.Controls.Add(Me.lblEdit)
        Me.Controls.Add(Me.lblWordCommand)
        Me.Controls.Add(Me.lblLShape)
        Me.Controls.Add(Me.lblLTerminal)
        Me.Controls.Add(Me.cboRoundY)
        Me.Controls.Add(Me.cboRoundX)
        Me.Controls.Add(Me.lblRoundY)
        Me.Controls.Add(Me.lblRoundX)
        Me.Controls.Add(Me.lblRound)
        Me.Controls.Add(Me.cboFontStyle)
        Me.Controls.Add(Me.lblLWidth)
        Me.Controls.Add(Me.cboWordZoomY)
        Me.Controls.Add(Me.cboWordZoomX)
        Me.Controls.Add(Me.cboFuncZoomY)
        Me.Controls.Add(Me.cboFuncZoomX)
        Me.Controls.Add(Me.cboTInterval)
        Me.Controls.Add(Me.cboTDomEnd)
        Me.Controls.Add(Me.cboTDomStart)
        Me.Controls.Add(Me.cboFuncY)
        Me.Controls.Add(Me.cboFuncX)
        Me.Controls.Add(Me.cboAngleEnd)
        Me.Controls.Add(Me.cboAngleStart)
        Me.Controls.Add(Me.cboWord)
        Me.Controls.Add(Me.cboFontSize)
        Me.Controls.Add(Me.cboLWidth)
        Me.Controls.Add(Me.lblWordZoomY)
        Me.Controls.Add(Me.lblWordZoomX)
        Me.Controls.Add(Me.lblWordZoom)
        Me.Controls.Add(Me.lblFontSize)
        Me.Controls.Add(Me.btnSym)
        Me.Controls.Add(Me.lblFuncZoomY)
        Me.Controls.Add(Me.lblFuncZoomX)
        Me.Controls.Add(Me.lblFuncZoom)
        Me.Controls.Add(Me.btnFunc)
        Me.Controls.Add(Me.lblTInterval)
        Me.Controls.Add(Me.lblTDomTo)
        Me.Controls.Add(Me.lblTDom)
        Me.Controls.Add(Me.lblFuncY)
        Me.Controls.Add(Me.lblFuncX)
        Me.Controls.Add(Me.cboArrow)
        Me.Controls.Add(Me.lblArrow)
        Me.Controls.Add(Me.cboLKind)
        Me.Controls.Add(Me.lblLKind)
        Me.Controls.Add(Me.lblFColor)
        Me.Controls.Add(Me.lblColor)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblFont)
        Me.Controls.Add(Me.cboFont)
        Me.Controls.Add(Me.lblWord)
        Me.Controls.Add(Me.cboFColor)
        Me.Controls.Add(Me.cboColor)
        Me.Controls.Add(Me.lblFCol)
        Me.Controls.Add(Me.lblCol)
        Me.Controls.Add(Me.lblAngleTo)
        Me.Controls.Add(Me.lblAngle)
        Me.Controls.Add(Me.cheUnlock)
        Me.Controls.Add(Me.cheClose)
        Me.Controls.Add(Me.cheCurve)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFig"
        Me.ShowInTaskbar = False
        Me.Text = "図形設定"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cheCurve As System.Windows.Forms.CheckBox
    Friend WithEvents cheClose As System.Windows.Forms.CheckBox
    Friend WithEvents lblAngle As System.Windows.Forms.Label
    Friend WithEvents cboColor As System.Windows.Forms.ComboBox
    Friend WithEvents cboFColor As System.Windows.Forms.ComboBox
    Friend WithEvents lblWord As System.Windows.Forms.Label
    Friend WithEvents cboFont As System.Windows.Forms.ComboBox
    Friend WithEvents lblFont As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblCol As System.Windows.Forms.Label
    Friend WithEvents lblFCol As System.Windows.Forms.Label
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents lblFColor As System.Windows.Forms.Label
    Friend WithEvents lblAngleTo As System.Windows.Forms.Label
    Friend WithEvents lblLKind As System.Windows.Forms.Label
    Friend WithEvents cboLKind As System.Windows.Forms.ComboBox
    Friend WithEvents cboLWidth As System.Windows.Forms.ComboBox
    Friend WithEvents cboFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents cboWord As System.Windows.Forms.ComboBox
    Friend WithEvents cboAngleStart As System.Windows.Forms.ComboBox
    Friend WithEvents cboAngleEnd As System.Windows.Forms.ComboBox
    Friend WithEvents lblArrow As System.Windows.Forms.Label
    Friend WithEvents cboArrow As System.Windows.Forms.ComboBox
    Friend WithEvents cboFuncX As System.Windows.Forms.ComboBox
    Friend WithEvents lblFuncX As System.Windows.Forms.Label
    Friend WithEvents cboFuncY As System.Windows.Forms.ComboBox
    Friend WithEvents lblFuncY As System.Windows.Forms.Label
    Friend WithEvents lblTInterval As System.Windows.Forms.Label
    Friend WithEvents cboTInterval As System.Windows.Forms.ComboBox
    Friend WithEvents btnFunc As System.Windows.Forms.Button
    Friend WithEvents lblFuncZoom As System.Windows.Forms.Label
    Friend WithEvents lblFuncZoomX As System.Windows.Forms.Label
    Friend WithEvents lblFuncZoomY As System.Windows.Forms.Label
    Friend WithEvents cboFuncZoomY As System.Windows.Forms.ComboBox
    Friend WithEvents cboFuncZoomX As System.Windows.Forms.ComboBox
    Friend WithEvents cboTDomStart As System.Windows.Forms.ComboBox
    Friend WithEvents cboTDomEnd As System.Windows.Forms.ComboBox
    Friend WithEvents lblTDom As System.Windows.Forms.Label
    Friend WithEvents lblTDomTo As System.Windows.Forms.Label
    Friend WithEvents btnSym As System.Windows.Forms.Button
    Friend WithEvents lblFontSize As System.Windows.Forms.Label
    Friend WithEvents lblWordZoom As System.Windows.Forms.Label
    Friend WithEvents cboWordZoomY As System.Windows.Forms.ComboBox
    Friend WithEvents cboWordZoomX As System.Windows.Forms.ComboBox
    Friend WithEvents lblWordZoomY As System.Windows.Forms.Label
    Friend WithEvents lblWordZoomX As System.Windows.Forms.Label
    Friend WithEvents lblLWidth As System.Windows.Forms.Label
    Friend WithEvents lblRound As System.Windows.Forms.Label
    Friend WithEvents cboRoundY As System.Windows.Forms.ComboBox
    Friend WithEvents cboRoundX As System.Windows.Forms.ComboBox
    Friend WithEvents lblRoundY As System.Windows.Forms.Label
    Friend WithEvents lblRoundX As System.Windows.Forms.Label
    Friend WithEvents lblLTerminal As System.Windows.Forms.Label
    Friend WithEvents lblLShape As System.Windows.Forms.Label
    Friend WithEvents lblWordCommand As System.Windows.Forms.Label
    Friend WithEvents lblEdit As System.Windows.Forms.Label
    Friend WithEvents cheUnlock As System.Windows.Forms.CheckBox
    Friend WithEvents cheWordCommand As System.Windows.Forms.CheckBox
    Friend WithEvents cboFontStyle As System.Windows.Forms.ComboBox
End Class
