' Collects a user ID and password, signs in through the UserSecurity object passed to the
' constructor, and closes with DialogResult OK when sign-in succeeds. LogIn performs one attempt
' and handles an expired password by asking for the new one twice and changing it before trying
' again. btnLogin_Click counts failed attempts per user ID and locks that account on the click
' after three failures, and pressing Enter in the password box runs the same click handler.
Imports NapexCommon

Public Class frmLogin
    Private UserSec As UserSecurity
    Private U As User
    ''' <summary>
    ''' Failures in a row for FailedUserID; the count resets when a different user ID fails.
    ''' </summary>
    Private Attempts As Integer
    Private FailedUserID As String

    Public Sub New(ByRef US As UserSecurity)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UserSec = US

    End Sub

    Private Sub txtPassWord_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassWord.KeyUp
        If e.KeyCode = Keys.Enter Then
            btnLogin.Focus()
            ' Runs the sign-in directly; sender and e are passed as Nothing, and the handler does
            ' not read them.
            btnLogin_Click(Nothing, Nothing)
        End If
    End Sub
    Private Function LogIn() As User
        Dim UserID As String = Me.txtUserID.Text
        Dim PassWord As String = Me.txtPassWord.Text
        Try
            U = UserSec.LogIn(UserID, PassWord)
            If Not U Is Nothing Then
                If U.PassWordExpired Then
                    Dim NewPW As String
                    Dim msg As String = "Password has Expired.  Enter New Password"
                    Dim frm As New frmPWEntry(msg)
                    Using frm
                        frm.StartPosition = FormStartPosition.CenterParent
                        frm.ShowDialog()
                    End Using
                    PassWord = frm.PW
                    frm.Close()
                    msg = "Re-Enter Password"
                    frm = New frmPWEntry(msg)
                    Using frm
                        frm.StartPosition = FormStartPosition.CenterParent
                        frm.ShowDialog()
                    End Using
                    NewPW = frm.PW
                    frm.Close()
                    ' Both entries must match. On a match, the new password goes into the text box
                    ' so the recursive LogIn signs in with it. On a mismatch, LogIn retries with
                    ' the old text still in the boxes.
                    If PassWord = NewPW Then
                        If UserSec.ChangePassWord(U, PassWord) Then
                            Me.txtPassWord.Text = PassWord
                            Return LogIn()
                        End If
                    Else
                        MsgBox("Your passwords don't match")
                        Return LogIn()
                    End If
                End If
                ' Also reached when ChangePassWord returns False. Any path that does not return U
                ' ends the function returning Nothing, which the caller counts as a failure.
                If U.LoggedIn Then
                    Return U
                Else
                    MsgBox("There was a problem during log in ." & vbCrLf & UserSec.Status)
                End If
            Else
                MsgBox("There was a problem during log in.  " & vbCrLf & UserSec.Status)
            End If
        Catch ex As Exception
            MsgBox("Error during Log In.  " & Utilities.getFullErrorMessage(ex))
        Finally
        End Try
    End Function

    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Try

            ' This check runs before any sign-in. After three failed tries, the next click locks
            ' the account whose sign-in failed and closes the form.
            If Attempts > 2 Then
                UserSec.LockAccount(FailedUserID)
                MsgBox("Account " & FailedUserID & " has been locked after 3 unsuccessful attempts")
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
            Else
                U = LogIn()
                If Not U Is Nothing Then
                    If Not U.LoggedIn Then
                        Attempts += 1
                    End If
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    ' Three failures for user A give Attempts 1, 2 and 3, and the fourth click
                    ' locks A; a failure for user B in between resets the count to 0 and then 1.
                    If Me.txtUserID.Text <> FailedUserID Then Attempts = 0
                    FailedUserID = Me.txtUserID.Text
                    Attempts += 1
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
