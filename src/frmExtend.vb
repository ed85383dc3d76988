''' <summary>
''' Dialog where the user picks one transformation by radio button and only the inputs that fit it
''' are enabled. The constructor's flag sets the title and, when True, disables the move option;
''' every radio change re-runs one handler that enables or disables the scale, move and rotate
''' inputs; the text boxes select their whole content on focus or click.
''' </summary>
Public Class frmExtend

    Public Sub New(ByVal extmode As Boolean)
        MyBase.New()

        'この呼び出しはWindows フォーム デザイナで必要です。
        InitializeComponent()

        If extmode Then
            Me.Text = "全体の変形"
            radMove.Enabled = False
        Else
            Me.Text = "図形の変形"
        End If

    End Sub

    Private Sub rad_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radExtend.CheckedChanged, radExtendH.CheckedChanged, radExtendV.CheckedChanged, radMirrorL.CheckedChanged, radMirrorU.CheckedChanged, radMove.CheckedChanged, radRotateL.CheckedChanged, radRotateR.CheckedChanged

        ' The scale inputs are enabled for any of the three extend options.
        txtExtend.Enabled = radExtend.Checked Or radExtendH.Checked Or radExtendV.Checked
        cheExtendLW.Enabled = radExtend.Checked Or radExtendH.Checked Or radExtendV.Checked
        ' Each label copies its control's Enabled value, so the control must be set first.
        lblExtend.Enabled = txtExtend.Enabled

        txtMoveX.Enabled = radMove.Checked
        lblMoveX.Enabled = txtMoveX.Enabled
        txtMoveY.Enabled = radMove.Checked
        lblMoveY.Enabled = txtMoveY.Enabled

        cboRotate.Enabled = radRotateL.Checked Or radRotateR.Checked
        lblRotate.Enabled = cboRotate.Enabled

    End Sub

    Private Sub txt_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExtend.Enter, txtMoveX.Enter, txtMoveY.Enter
        ' The sender is typed Object, so SelectAll is a late-bound call.
        sender.SelectAll()
    End Sub

    Private Sub txt_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtExtend.MouseDown, txtMoveX.MouseDown, txtMoveY.MouseDown
        sender.SelectAll()
    End Sub

End Class
