''' <summary>
''' Shows a caller-supplied prompt in a label and collects a typed password. Clicking OK or pressing
''' Enter copies the text box into PW, sets DialogResult to OK and closes the form, so PW is set
''' only on that path.
''' </summary>
Public Class frmPWEntry
    Public PW As String

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        PW = txtPW.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Public Sub New(ByRef PWtext As String)
        InitializeComponent()
        lblPWText.Text = PWtext
    End Sub

    Private Sub frmPWEntry_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub txtPW_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPW.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            ' Enter reuses the OK handler, which reads neither argument, so Nothing suffices.
            btnOK_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub txtPW_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPW.TextChanged

    End Sub
End Class
