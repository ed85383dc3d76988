''' <summary>
''' Merges values from several sources into combo boxes: a disabled box takes the first value and is
''' enabled, and a later differing value appends and selects INDETERMINATESTRING; Enter presses
''' btnOK.
''' </summary>
Public Class frmPoint

    Public Sub New()
        MyBase.New()

        'Windows フォーム デザイナに必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Public Sub SetComboBox(ByRef cbo As ComboBox, ByVal istr As String)
        If cbo.Enabled Then
            If cbo.Text <> istr And cbo.Text <> INDETERMINATESTRING Then
                cbo.Items.Add(INDETERMINATESTRING)
                cbo.SelectedIndex = cbo.Items.Count - 1
            End If
        Else
            cbo.Text = istr
            cbo.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' This variant leaves the box disabled. An empty text or a matching value sets the value, and
    ''' a differing non-empty text becomes INDETERMINATESTRING.
    ''' </summary>
    Public Sub SetComboBoxN(ByRef cbo As ComboBox, ByVal istr As String)
        If cbo.Enabled = False Then
            If cbo.Text <> "" And cbo.Text <> istr Then
                cbo.Text = INDETERMINATESTRING
            Else
                cbo.Text = istr
            End If
        End If
    End Sub

    Private Sub frmPoint_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnOK.PerformClick()
        End If
    End Sub
End Class
