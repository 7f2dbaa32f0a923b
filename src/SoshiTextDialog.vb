Public Class SoshiTextDialog

    ''' <summary>
    ''' Pre-fills the box with t. OK is AcceptButton and Cancel is CancelButton, so Enter and Escape
    ''' close with OK and Cancel.
    ''' </summary>
    Sub New(ByVal t As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        TextBox1.Text = t
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Close this dialog, returning OK
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Close this dialog, returning Cancel
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
