Partial Class frmParts
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
    Friend WithEvents grpSize As System.Windows.Forms.GroupBox
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSizeCross As System.Windows.Forms.Label
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents lblSizeOld As System.Windows.Forms.Label
    Friend WithEvents lblSizeOldText As System.Windows.Forms.Label
    Friend WithEvents lblAnchor As System.Windows.Forms.Label
    Friend WithEvents radATL As System.Windows.Forms.RadioButton
    Friend WithEvents radATC As System.Windows.Forms.RadioButton
    Friend WithEvents radATR As System.Windows.Forms.RadioButton
    Friend WithEvents radAMR As System.Windows.Forms.RadioButton
    Friend WithEvents radAMC As System.Windows.Forms.RadioButton
    Friend WithEvents radAML As System.Windows.Forms.RadioButton
    Friend WithEvents radABR As System.Windows.Forms.RadioButton
    Friend WithEvents radABC As System.Windows.Forms.RadioButton
    Friend WithEvents radABL As System.Windows.Forms.RadioButton
<System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmParts))
        Me.grpSize = New System.Windows.Forms.GroupBox()
        Me.radABR = New System.Windows.Forms.RadioButton()
        Me.radABC = New System.Windows.Forms.RadioButton()
        Me.radABL = New System.Windows.Forms.RadioButton()
        Me.radAMR = New System.Windows.Forms.RadioButton()
        Me.radAMC = New System.Windows.Forms.RadioButton()
        Me.radAML = New System.Windows.Forms.RadioButton()
        Me.radATR = New System.Windows.Forms.RadioButton()
        Me.radATC = New System.Windows.Forms.RadioButton()
        Me.radATL = New System.Windows.Forms.RadioButton()
        Me.lblAnchor = New System.Windows.Forms.Label()
        Me.lblSizeOldText = New System.Windows.Forms.Label()
        Me.lblSizeOld = New System.Windows.Forms.Label()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.txtWidth = New System.Windows.Forms.TextBox()
        Me.lblSizeCross = New System.Windows.Forms.Label()
        Me.lblSize = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpSize.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSize
        '
        Me.grpSize.Controls.AddRange(New System.Windows.Forms.Control() {Me.radABR, Me.radABC, Me.radABL, Me.radAMR, Me.radAMC, Me.radAML, Me.radATR, Me.radATC, Me.radATL, Me.lblAnchor, Me.lblSizeOldText, Me.lblSizeOld, Me.txtHeight, Me.txtWidth, Me.lblSizeCross, Me.lblSize})
        Me.grpSize.Location = New System.Drawing.Point(8, 8)
        Me.grpSize.Name = "grpSize"
        Me.grpSize.Size = New System.Drawing.Size(200, 192)
        Me.grpSize.TabIndex = 0
        Me.grpSize.TabStop = False
        Me.grpSize.Text = "サイズ設定(&S)"
        '
        'radABR
        '
        Me.radABR.Appearance = System.Windows.Forms.Appearance.Button
        Me.radABR.Location = New System.Drawing.Point(152, 144)
        Me.radABR.Name = "radABR"
        Me.radABR.Size = New System.Drawing.Size(40, 40)
        Me.radABR.TabIndex = 24
        Me.radABR.Tag = "8"
        Me.radABR.Text = "右下"
        Me.radABR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'radABC
        '
        Me.radABC.Appearance = System.Windows.Forms.Appearance.Button
        Me.radABC.Location = New System.Drawing.Point(112, 144)
        Me.radABC.Name = "radABC"
        Me.radABC.Size = New System.Drawing.Size(40, 40)
        Me.radABC.TabIndex = 23
        Me.radABC.Tag = "7"
        Me.radABC.Text = "下"
        Me.radABC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'radABL
        '
        Me.radABL.Appearance = System.Windows.Forms.Appearance.Button
        Me.radABL.Location = New System.Drawing.Point(72, 144)
        Me.radABL.Name = "radABL"
        Me.radABL.Size = New System.Drawing.Size(40, 40)
        Me.radABL.TabIndex = 22
        Me.radABL.Tag = "6"
        Me.radABL.Text = "左下"
        Me.radABL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'radAMR
        '
        Me.radAMR.Appearance = System.Windows.Forms.Appearance.Button
        Me.radAMR.Location = New System.Drawing.Point(152, 104)
        Me.radAMR.Name = "radAMR"
        Me.radAMR.Size = New System.Drawing.Size(40, 40)
        Me.radAMR.TabIndex = 21
        Me.radAMR.Tag = "5"
        Me.radAMR.Text = "右"
        Me.radAMR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'radAMC
        '
        Me.radAMC.Appearance = System.Windows.Forms.Appearance.Button
        Me.radAMC.Location = New System.Drawing.Point(112, 104)
        Me.radAMC.Name = "radAMC"
        Me.radAMC.Size = New System.Drawing.Size(40, 40)
        Me.radAMC.TabIndex = 20
        Me.radAMC.Tag = "4"
        Me.radAMC.Text = "中央"
        Me.radAMC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'radAML
        '
        Me.radAML.Appearance = System.Windows.Forms.Appearance.Button
        Me.radAML.Location = New System.Drawing.Point(72, 104)
        Me.radAML.Name = "radAML"
        Me.radAML.Size = New System.Drawing.Size(40, 40)
        Me.radAML.TabIndex = 19
        Me.radAML.Tag = "3"
        Me.radAML.Text = "左"
        Me.radAML.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'radATR
        '
        Me.radATR.Appearance = System.Windows.Forms.Appearance.Button
        Me.radATR.Location = New System.Drawing.Point(152, 64)
        Me.radATR.Name = "radATR"
        Me.radATR.Size = New System.Drawing.Size(40, 40)
        Me.radATR.TabIndex = 18
        Me.radATR.Tag = "2"
        Me.radATR.Text = "右上"
        Me.radATR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'radATC
        '
        Me.radATC.Appearance = System.Windows.Forms.Appearance.Button
        Me.radATC.Location = New System.Drawing.Point(112, 64)
        Me.radATC.Name = "radATC"
        Me.radATC.Size = New System.Drawing.Size(40, 40)
        Me.radATC.TabIndex = 17
        Me.radATC.Tag = "1"
        Me.radATC.Text = "上"
        Me.radATC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'radATL
        '
        Me.radATL.Appearance = System.Windows.Forms.Appearance.Button
        Me.radATL.Checked = True
        Me.radATL.Location = New System.Drawing.Point(72, 64)
        Me.radATL.Name = "radATL"
        Me.radATL.Size = New System.Drawing.Size(40, 40)
        Me.radATL.TabIndex = 16
        Me.radATL.TabStop = True
        Me.radATL.Tag = "0"
        Me.radATL.Text = "左上"
        Me.radATL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAnchor
        '
        Me.lblAnchor.Location = New System.Drawing.Point(8, 64)
        Me.lblAnchor.Name = "lblAnchor"
        Me.lblAnchor.Size = New System.Drawing.Size(104, 16)
        Me.lblAnchor.TabIndex = 15
        Me.lblAnchor.Text = "アンカー(&A):"
        '
        'lblSizeOldText
        '
        Me.lblSizeOldText.Location = New System.Drawing.Point(104, 16)
        Me.lblSizeOldText.Name = "lblSizeOldText"
        Me.lblSizeOldText.Size = New System.Drawing.Size(80, 16)
        Me.lblSizeOldText.TabIndex = 14
        Me.lblSizeOldText.Text = "200×200"
        '
        'lblSizeOld
        '
        Me.lblSizeOld.Location = New System.Drawing.Point(8, 16)
        Me.lblSizeOld.Name = "lblSizeOld"
        Me.lblSizeOld.Size = New System.Drawing.Size(88, 16)
        Me.lblSizeOld.TabIndex = 13
        Me.lblSizeOld.Text = "変更前のサイズ:"
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(160, 40)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(32, 19)
        Me.txtHeight.TabIndex = 3
        Me.txtHeight.Text = "200"
        '
        'txtWidth
        '
        Me.txtWidth.Location = New System.Drawing.Point(112, 40)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(32, 19)
        Me.txtWidth.TabIndex = 2
        Me.txtWidth.Text = "200"
        '
        'lblSizeCross
        '
        Me.lblSizeCross.Location = New System.Drawing.Point(144, 40)
        Me.lblSizeCross.Name = "lblSizeCross"
        Me.lblSizeCross.Size = New System.Drawing.Size(16, 16)
        Me.lblSizeCross.TabIndex = 1
        Me.lblSizeCross.Text = "×"
        '
        'lblSize
        '
        Me.lblSize.Location = New System.Drawing.Point(8, 40)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(104, 16)
        Me.lblSize.TabIndex = 0
        Me.lblSize.Text = "変更後のサイズ(&S):"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(216, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(216, 40)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "ｷｬﾝｾﾙ"
        '
        'frmParts
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(288, 205)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnCancel, Me.btnOK, Me.grpSize})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmParts"
        Me.ShowInTaskbar = False
        Me.Text = "サイズ設定"
        Me.grpSize.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
