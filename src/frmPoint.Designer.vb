Partial Class frmPoint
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

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpPos As System.Windows.Forms.GroupBox
    Friend WithEvents lblPosX As System.Windows.Forms.Label
    Friend WithEvents lblPosY As System.Windows.Forms.Label
    Friend WithEvents cboPosX As System.Windows.Forms.ComboBox
    Friend WithEvents cboPosY As System.Windows.Forms.ComboBox
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPoint))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpPos = New System.Windows.Forms.GroupBox
        Me.cboPosY = New System.Windows.Forms.ComboBox
        Me.cboPosX = New System.Windows.Forms.ComboBox
        Me.lblPosY = New System.Windows.Forms.Label
        Me.lblPosX = New System.Windows.Forms.Label
        Me.grpPos.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(152, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(152, 40)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "ｷｬﾝｾﾙ"
        '
        'grpPos
        '
        Me.grpPos.Controls.AddRange(New System.Windows.Forms.Control() {Me.cboPosY, Me.cboPosX, Me.lblPosY, Me.lblPosX})
        Me.grpPos.Location = New System.Drawing.Point(8, 8)
        Me.grpPos.Name = "grpPos"
        Me.grpPos.Size = New System.Drawing.Size(136, 72)
        Me.grpPos.TabIndex = 2
        Me.grpPos.TabStop = False
        Me.grpPos.Text = "点の座標(&P)"
        '
        'cboPosY
        '
        Me.cboPosY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboPosY.Enabled = False
        Me.cboPosY.Location = New System.Drawing.Point(64, 40)
        Me.cboPosY.Name = "cboPosY"
        Me.cboPosY.Size = New System.Drawing.Size(64, 20)
        Me.cboPosY.TabIndex = 3
        '
        'cboPosX
        '
        Me.cboPosX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.Simple
        Me.cboPosX.Enabled = False
        Me.cboPosX.Location = New System.Drawing.Point(64, 16)
        Me.cboPosX.Name = "cboPosX"
        Me.cboPosX.Size = New System.Drawing.Size(64, 20)
        Me.cboPosX.TabIndex = 2
        '
        'lblPosY
        '
        Me.lblPosY.Enabled = False
        Me.lblPosY.Location = New System.Drawing.Point(8, 40)
        Me.lblPosY.Name = "lblPosY"
        Me.lblPosY.Size = New System.Drawing.Size(56, 16)
        Me.lblPosY.TabIndex = 1
        Me.lblPosY.Text = "Y座標(&Y):"
        '
        'lblPosX
        '
        Me.lblPosX.Enabled = False
        Me.lblPosX.Location = New System.Drawing.Point(8, 16)
        Me.lblPosX.Name = "lblPosX"
        Me.lblPosX.Size = New System.Drawing.Size(56, 16)
        Me.lblPosX.TabIndex = 0
        Me.lblPosX.Text = "X座標(&X):"
        '
        'frmPoint
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(232, 85)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpPos, Me.btnCancel, Me.btnOK})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPoint"
        Me.ShowInTaskbar = False
        Me.Text = "点の設定"
        Me.grpPos.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
