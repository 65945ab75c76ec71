''' <summary>
''' Form for creating a new user or editing an existing one, backed by a UserSecurity object. Which
''' constructor runs sets the NewUser flag and the button caption, and the edit constructor also
''' fills the fields from the given User. On click, the fields are copied into a fresh User keyed by
''' the typed user ID. That User goes to SaveUser when creating or to UpdateUser when editing, and
''' the form closes only when that call returns True.
''' </summary>
Public Class UserAddEdit
    Dim NewUser As Boolean
    Dim CurrentUser As User
    Dim UserSec As UserSecurity

    Public Sub New(ByVal USec As UserSecurity)
        ' Set FORM options
        MyBase.New()
        InitializeComponent()
        NewUser = True
        btnUpdateUserInfo.Text = "Create User"
        UserSec = USec
    End Sub
    Public Sub New(ByVal UserInfo As User, ByVal USec As UserSecurity)
        ' Set FORM options
        MyBase.New()
        InitializeComponent()
        Try
            UserSec = USec
            NewUser = False
            CurrentUser = UserInfo
            btnUpdateUserInfo.Text = "Update User"
            'set up test box values for editing user
            txtUserID.Text = UserInfo.UserID
            txtFirstName.Text = UserInfo.FirstName
            txtLastName.Text = UserInfo.LastName
            ' The level is shown as text here and turned back into a number by CInt when saving.
            cboSecurityLevel.Text = UserInfo.SecurityLevel.ToString
            If UserInfo.IsAdmin Then
                chkAdmin.Checked = True
            Else
                chkAdmin.Checked = False
            End If
        Catch ex As Exception
            MsgBox("Error setting up user:  " & ex.Message)
        End Try
    End Sub


    Private Sub UserAddEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnUpdateUserInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateUserInfo.Click
        Try
            'check passwords match

            If txtPW.Text <> txtReEnterPW.Text Then
                ' Both boxes must hold the same text, and two blank boxes count as a match. On a
                ' mismatch the handler returns before any User is built or saved.
                MsgBox("Passwords do not match, please try again", , "Password")
                txtPW.Focus()
                Return
            End If

            ' The User is built only from the text boxes; CurrentUser is not read here.
            Dim tmpUser As New User(txtUserID.Text)
            'check to see if change password
            If txtPW.Text <> "" Then
                ' A blank password box leaves Password unset, so editing without typing a password
                ' sends no new password.
                tmpUser.Password = txtPW.Text
            End If
            tmpUser.FirstName = txtFirstName.Text
            tmpUser.LastName = txtLastName.Text
            tmpUser.IsAdmin = chkAdmin.Checked
            ' CInt throws on empty or non-numeric text, which ends up in the catch block below.
            tmpUser.SecurityLevel = CInt(cboSecurityLevel.Text)


            If NewUser Then
                If UserSec.SaveUser(tmpUser) Then
                    Me.Close()
                Else
                    If UserSec.Status = "" Then
                        MsgBox("Something didn't go right while creating new user - Unknown Error")
                    Else
                        MsgBox("Can't create User:  " & UserSec.Status)
                    End If
                End If
            Else
                If UserSec.UpdateUser(tmpUser) Then
                    Me.Close()
                Else
                    ' Unlike the create branch, a failed update does not show UserSec.Status.
                    MsgBox("Something didn't go right while updating user - Unknown Error")
                End If
            End If
        Catch ex As Exception
            MsgBox("Error creating or updating user:  " & ex.Message)
        End Try
    End Sub
End Class
