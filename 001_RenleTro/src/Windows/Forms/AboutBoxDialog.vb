Imports System.Windows.Forms

Namespace Windows.Forms
    ''' <summary>
    ''' The about dialog shown by AboutBox: the application's title, version, copyright and
    ''' description from My.Application.Info, and an OK button.
    ''' </summary>
    Public Class AboutBoxDialog
        Inherits Form

        Public Sub New()
            Dim Info = My.Application.Info
            ' When the Title attribute is empty, the assembly name is used instead, both in the
            ' caption and on the first label.
            Dim Title As String = If(Info.Title <> "", Info.Title, Info.AssemblyName)
            Text = "About " & Title
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(360, 170)

            Dim Lines() As String = {Title, "Version " & Info.Version.ToString(), Info.Copyright, Info.Description}
            Dim Top As Integer = 12
            For Each Line In Lines
                Controls.Add(New Label() With {.Text = Line, .AutoSize = False, .Left = 12, .Top = Top, .Width = 336, .Height = 22})
                ' The labels are 22 pixels high and 26 pixels apart, so the last one ends at 12 +
                ' 3·26 + 22 = 112, above the OK button at 135.
                Top += 26
            Next

            Dim OkButton As New Button() With {.Text = "OK", .DialogResult = DialogResult.OK, .Left = 273, .Top = 135, .Width = 75}
            Controls.Add(OkButton)
            ' The same button is both the accept and the cancel button, so Enter and Escape both
            ' close the dialog with DialogResult.OK.
            AcceptButton = OkButton
            CancelButton = OkButton
        End Sub
    End Class
End Namespace
