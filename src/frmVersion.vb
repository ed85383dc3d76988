Public Class frmVersion

    ''' <summary>
    ''' All shown text, the version included, is set in the designer.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化後の処理を InitializeComponent() 呼び出しの後に追加します。

    End Sub

End Class
