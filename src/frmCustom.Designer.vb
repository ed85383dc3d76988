<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustom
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpGrid As System.Windows.Forms.GroupBox
    Friend WithEvents cheGridShow As System.Windows.Forms.CheckBox
    Friend WithEvents cheGridFit As System.Windows.Forms.CheckBox
    Friend WithEvents lblGridWidth As System.Windows.Forms.Label
    Friend WithEvents txtGridWidth As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpManage As System.Windows.Forms.GroupBox
    Friend WithEvents cheAutoSave As System.Windows.Forms.CheckBox

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCustom))
        Me.grpGrid = New System.Windows.Forms.GroupBox
        Me.txtGridWidth = New System.Windows.Forms.TextBox
        Me.lblGridWidth = New System.Windows.Forms.Label
        Me.cheGridFit = New System.Windows.Forms.CheckBox
        Me.cheGridShow = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpManage = New System.Windows.Forms.GroupBox
        Me.cheAutoSave = New System.Windows.Forms.CheckBox
        Me.grpGrid.SuspendLayout()
        Me.grpManage.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpGrid
        '
        Me.grpGrid.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtGridWidth, Me.lblGridWidth, Me.cheGridFit, Me.cheGridShow})
        Me.grpGrid.Location = New System.Drawing.Point(8, 8)
        Me.grpGrid.Name = "grpGrid"
        Me.grpGrid.Size = New System.Drawing.Size(144, 96)
        Me.grpGrid.TabIndex = 0
        Me.grpGrid.TabStop = False
        Me.grpGrid.Text = "グリッド(&G)"
        '
        'txtGridWidth
        '
        Me.txtGridWidth.Location = New System.Drawing.Point(104, 64)
        Me.txtGridWidth.Name = "txtGridWidth"
        Me.txtGridWidth.Size = New System.Drawing.Size(32, 19)
        Me.txtGridWidth.TabIndex = 3
        Me.txtGridWidth.Text = "10"
        '
        'lblGridWidth
        '
        Me.lblGridWidth.Location = New System.Drawing.Point(8, 64)
        Me.lblGridWidth.Name = "lblGridWidth"
        Me.lblGridWidth.Size = New System.Drawing.Size(88, 16)
        Me.lblGridWidth.TabIndex = 2
        Me.lblGridWidth.Text = "グリッドの間隔(&I):"
        '
        'cheGridFit
        '
        Me.cheGridFit.Location = New System.Drawing.Point(8, 40)
        Me.cheGridFit.Name = "cheGridFit"
        Me.cheGridFit.Size = New System.Drawing.Size(112, 16)
        Me.cheGridFit.TabIndex = 1
        Me.cheGridFit.Text = "グリッドに吸着(&F)"
        '
        'cheGridShow
        '
        Me.cheGridShow.Location = New System.Drawing.Point(8, 16)
        Me.cheGridShow.Name = "cheGridShow"
        Me.cheGridShow.Size = New System.Drawing.Size(112, 16)
        Me.cheGridShow.TabIndex = 0
        Me.cheGridShow.Text = "グリッドを表示(&S)"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(160, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(64, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(160, 40)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "ｷｬﾝｾﾙ"
        '
        'grpManage
        '
        Me.grpManage.Controls.AddRange(New System.Windows.Forms.Control() {Me.cheAutoSave})
        Me.grpManage.Location = New System.Drawing.Point(8, 112)
        Me.grpManage.Name = "grpManage"
        Me.grpManage.Size = New System.Drawing.Size(144, 40)
        Me.grpManage.TabIndex = 1
        Me.grpManage.TabStop = False
        Me.grpManage.Text = "ファイル管理(&M)"
        '
        'cheAutoSave
        '
        Me.cheAutoSave.Location = New System.Drawing.Point(8, 16)
        Me.cheAutoSave.Name = "cheAutoSave"
        Me.cheAutoSave.Size = New System.Drawing.Size(128, 16)
        Me.cheAutoSave.TabIndex = 0
        Me.cheAutoSave.Text = "自動バックアップ(&B)"
        '
        'frmCustom
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(232, 157)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpManage, Me.btnCancel, Me.btnOK, Me.grpGrid})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustom"
        Me.ShowInTaskbar = False
        Me.Text = "環境設定"
        Me.grpGrid.ResumeLayout(False)
        Me.grpManage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
