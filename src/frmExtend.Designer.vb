Partial Class frmExtend
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents radExtend As System.Windows.Forms.RadioButton
    Friend WithEvents radExtendH As System.Windows.Forms.RadioButton
    Friend WithEvents radExtendV As System.Windows.Forms.RadioButton
    Friend WithEvents radMirrorL As System.Windows.Forms.RadioButton
    Friend WithEvents radMirrorU As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtExtend As System.Windows.Forms.TextBox
    Friend WithEvents lblExtend As System.Windows.Forms.Label
    Friend WithEvents radMove As System.Windows.Forms.RadioButton
    Friend WithEvents txtMoveX As System.Windows.Forms.TextBox
    Friend WithEvents txtMoveY As System.Windows.Forms.TextBox
    Friend WithEvents lblMoveX As System.Windows.Forms.Label
    Friend WithEvents lblMoveY As System.Windows.Forms.Label
    Friend WithEvents radRotateL As System.Windows.Forms.RadioButton
    Friend WithEvents radRotateR As System.Windows.Forms.RadioButton
    Friend WithEvents lblRotate As System.Windows.Forms.Label
    Friend WithEvents cboRotate As System.Windows.Forms.ComboBox
    Friend WithEvents cheExtendLW As System.Windows.Forms.CheckBox
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmExtend))
        Me.radExtend = New System.Windows.Forms.RadioButton()
        Me.radExtendH = New System.Windows.Forms.RadioButton()
        Me.radExtendV = New System.Windows.Forms.RadioButton()
        Me.radMirrorL = New System.Windows.Forms.RadioButton()
        Me.radMirrorU = New System.Windows.Forms.RadioButton()
        Me.radRotateL = New System.Windows.Forms.RadioButton()
        Me.txtExtend = New System.Windows.Forms.TextBox()
        Me.lblExtend = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.radMove = New System.Windows.Forms.RadioButton()
        Me.txtMoveX = New System.Windows.Forms.TextBox()
        Me.txtMoveY = New System.Windows.Forms.TextBox()
        Me.lblMoveX = New System.Windows.Forms.Label()
        Me.lblMoveY = New System.Windows.Forms.Label()
        Me.radRotateR = New System.Windows.Forms.RadioButton()
        Me.lblRotate = New System.Windows.Forms.Label()
        Me.cboRotate = New System.Windows.Forms.ComboBox()
        Me.cheExtendLW = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'radExtend
        '
        Me.radExtend.Checked = True
        Me.radExtend.Location = New System.Drawing.Point(8, 8)
        Me.radExtend.Name = "radExtend"
        Me.radExtend.Size = New System.Drawing.Size(104, 16)
        Me.radExtend.TabIndex = 0
        Me.radExtend.TabStop = True
        Me.radExtend.Text = "拡大・縮小(&E)"
        '
        'radExtendH
        '
        Me.radExtendH.Location = New System.Drawing.Point(8, 32)
        Me.radExtendH.Name = "radExtendH"
        Me.radExtendH.Size = New System.Drawing.Size(120, 16)
        Me.radExtendH.TabIndex = 3
        Me.radExtendH.TabStop = True
        Me.radExtendH.Text = "横に拡大・縮小(&H)"
        '
        'radExtendV
        '
        Me.radExtendV.Location = New System.Drawing.Point(128, 32)
        Me.radExtendV.Name = "radExtendV"
        Me.radExtendV.Size = New System.Drawing.Size(120, 16)
        Me.radExtendV.TabIndex = 4
        Me.radExtendV.TabStop = True
        Me.radExtendV.Text = "縦に拡大・縮小(&V)"
        '
        'radMirrorL
        '
        Me.radMirrorL.Location = New System.Drawing.Point(8, 80)
        Me.radMirrorL.Name = "radMirrorL"
        Me.radMirrorL.Size = New System.Drawing.Size(96, 16)
        Me.radMirrorL.TabIndex = 10
        Me.radMirrorL.TabStop = True
        Me.radMirrorL.Text = "左右反転(&S)"
        '
        'radMirrorU
        '
        Me.radMirrorU.Location = New System.Drawing.Point(104, 80)
        Me.radMirrorU.Name = "radMirrorU"
        Me.radMirrorU.Size = New System.Drawing.Size(96, 16)
        Me.radMirrorU.TabIndex = 11
        Me.radMirrorU.TabStop = True
        Me.radMirrorU.Text = "上下反転(&U)"
        '
        'radRotateL
        '
        Me.radRotateL.Location = New System.Drawing.Point(8, 104)
        Me.radRotateL.Name = "radRotateL"
        Me.radRotateL.Size = New System.Drawing.Size(80, 16)
        Me.radRotateL.TabIndex = 12
        Me.radRotateL.TabStop = True
        Me.radRotateL.Text = "左回転(&L)"
        '
        'txtExtend
        '
        Me.txtExtend.Location = New System.Drawing.Point(112, 8)
        Me.txtExtend.Name = "txtExtend"
        Me.txtExtend.Size = New System.Drawing.Size(48, 19)
        Me.txtExtend.TabIndex = 1
        Me.txtExtend.Text = "100"
        '
        'lblExtend
        '
        Me.lblExtend.Location = New System.Drawing.Point(160, 8)
        Me.lblExtend.Name = "lblExtend"
        Me.lblExtend.Size = New System.Drawing.Size(8, 16)
        Me.lblExtend.TabIndex = 2
        Me.lblExtend.Text = "%"
        Me.lblExtend.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(296, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 24)
        Me.btnOK.TabIndex = 16
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(296, 40)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "ｷｬﾝｾﾙ"
        '
        'radMove
        '
        Me.radMove.Location = New System.Drawing.Point(8, 56)
        Me.radMove.Name = "radMove"
        Me.radMove.Size = New System.Drawing.Size(72, 16)
        Me.radMove.TabIndex = 5
        Me.radMove.TabStop = True
        Me.radMove.Text = "移動(&M)"
        '
        'txtMoveX
        '
        Me.txtMoveX.Enabled = False
        Me.txtMoveX.Location = New System.Drawing.Point(96, 56)
        Me.txtMoveX.Name = "txtMoveX"
        Me.txtMoveX.Size = New System.Drawing.Size(48, 19)
        Me.txtMoveX.TabIndex = 7
        Me.txtMoveX.Text = "0.000"
        '
        'txtMoveY
        '
        Me.txtMoveY.Enabled = False
        Me.txtMoveY.Location = New System.Drawing.Point(168, 56)
        Me.txtMoveY.Name = "txtMoveY"
        Me.txtMoveY.Size = New System.Drawing.Size(48, 19)
        Me.txtMoveY.TabIndex = 9
        Me.txtMoveY.Text = "0.000"
        '
        'lblMoveX
        '
        Me.lblMoveX.Enabled = False
        Me.lblMoveX.Location = New System.Drawing.Point(80, 56)
        Me.lblMoveX.Name = "lblMoveX"
        Me.lblMoveX.Size = New System.Drawing.Size(16, 16)
        Me.lblMoveX.TabIndex = 6
        Me.lblMoveX.Text = "&X:"
        Me.lblMoveX.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMoveY
        '
        Me.lblMoveY.Enabled = False
        Me.lblMoveY.Location = New System.Drawing.Point(152, 56)
        Me.lblMoveY.Name = "lblMoveY"
        Me.lblMoveY.Size = New System.Drawing.Size(16, 16)
        Me.lblMoveY.TabIndex = 8
        Me.lblMoveY.Text = "&Y:"
        Me.lblMoveY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'radRotateR
        '
        Me.radRotateR.Location = New System.Drawing.Point(88, 104)
        Me.radRotateR.Name = "radRotateR"
        Me.radRotateR.Size = New System.Drawing.Size(80, 16)
        Me.radRotateR.TabIndex = 13
        Me.radRotateR.TabStop = True
        Me.radRotateR.Text = "右回転(&R)"
        '
        'lblRotate
        '
        Me.lblRotate.Enabled = False
        Me.lblRotate.Location = New System.Drawing.Point(216, 104)
        Me.lblRotate.Name = "lblRotate"
        Me.lblRotate.Size = New System.Drawing.Size(16, 16)
        Me.lblRotate.TabIndex = 15
        Me.lblRotate.Text = "°"
        Me.lblRotate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboRotate
        '
        Me.cboRotate.Items.AddRange(New Object() {"0", "15", "30", "45", "60", "75", "90", "105", "120", "135", "150", "165", "180"})
        Me.cboRotate.Location = New System.Drawing.Point(168, 104)
        Me.cboRotate.MaxDropDownItems = 20
        Me.cboRotate.Name = "cboRotate"
        Me.cboRotate.Size = New System.Drawing.Size(48, 20)
        Me.cboRotate.TabIndex = 14
        Me.cboRotate.Text = "0"
        '
        'cheExtendLW
        '
        Me.cheExtendLW.Checked = True
        Me.cheExtendLW.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cheExtendLW.Location = New System.Drawing.Point(184, 8)
        Me.cheExtendLW.Name = "cheExtendLW"
        Me.cheExtendLW.Size = New System.Drawing.Size(104, 16)
        Me.cheExtendLW.TabIndex = 18
        Me.cheExtendLW.Text = "線幅も変換(&W)"
        '
        'frmExtend
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(368, 125)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cheExtendLW, Me.cboRotate, Me.lblRotate, Me.lblMoveY, Me.lblMoveX, Me.txtMoveY, Me.txtMoveX, Me.radMove, Me.btnCancel, Me.btnOK, Me.lblExtend, Me.txtExtend, Me.radRotateR, Me.radRotateL, Me.radMirrorU, Me.radMirrorL, Me.radExtendV, Me.radExtendH, Me.radExtend})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExtend"
        Me.ShowInTaskbar = False
        Me.Text = "変形"
        Me.ResumeLayout(False)

    End Sub

End Class
