' Stand-in for NapexCommon.UserSecurity and NapexCommon.User, from the maker's common library,
' which is not available here. Written from Armory's calls (frmStartUp, frmLogin, UserAddEdit):
' users live in the Users table; the password is kept as given (the maker's scheme is not known);
' PasswordExpires is a date on the row (NULL or the empty date 1900-01-01 = never); Locked is a
' flag on the row, and a locked user cannot log in.

''' <summary>
''' Signs users in against the Users table of one database and keeps the last one signed in.
''' </summary>
Public Class UserSecurity
    Private DA As DataAccess

    ''' <summary>
    ''' The user of the last LogIn that matched an unlocked user and password, expired or not;
    ''' Nothing after a failed one.
    ''' </summary>
    Public CurrentUser As User

    ''' <summary>
    ''' Why the last call failed, or what it found; "" when it went through.
    ''' </summary>
    Public Status As String = ""

    Public Sub New(ByVal ConnectionString As String, ByVal DBType As DataAccess.enumDBType)
        DA = New DataAccess(DBType, ConnectionString)
    End Sub

    Public ReadOnly Property UserCount As Integer
        Get
            Return CInt(DA.ExecuteScalar("Select Count(*) From Users"))
        End Get
    End Property

    ''' <summary>
    ''' Returns the user when the ID and password match an unlocked account. The user is LoggedIn
    ''' unless the password has expired, when PassWordExpired is set instead. Returns Nothing, with
    ''' Status saying why, for an unknown ID, a wrong password or a locked account.
    ''' </summary>
    Public Function LogIn(ByVal UserID As String, ByVal PassWord As String) As User
        CurrentUser = Nothing
        Status = ""
        Dim rows As DataRowCollection = DA.ExecuteQuery("Select * From Users Where UserID = @p0", UserID).Tables(0).Rows
        If rows.Count = 0 OrElse rows(0)("Password").ToString <> PassWord Then
            Status = "Unknown user ID or wrong password"
            Return Nothing
        End If
        If Utilities.anythingToBoolean(rows(0)("Locked")) Then
            Status = "Account " & UserID & " is locked"
            Return Nothing
        End If
        CurrentUser = New User(rows(0))
        CurrentUser.LoggedIn = Not CurrentUser.PassWordExpired
        If CurrentUser.PassWordExpired Then Status = "Password has expired"
        Return CurrentUser
    End Function

    ''' <summary>
    ''' Adds the user; False, with Status set, when the user ID is taken.
    ''' </summary>
    Public Function SaveUser(ByVal U As User) As Boolean
        Status = ""
        If CInt(DA.ExecuteScalar("Select Count(*) From Users Where UserID = @p0", U.UserID)) > 0 Then
            Status = "User ID " & U.UserID & " already exists"
            Return False
        End If
        Return DA.ExecuteNonQuery("Insert Into Users (UserID, Password, FirstName, LastName, IsAdmin, SecurityLevel, Locked, RowTransferred) Values (@p0, @p1, @p2, @p3, @p4, @p5, 0, 0)",
                                  U.UserID, If(U.Password, ""), U.FirstName, U.LastName, U.IsAdmin, U.SecurityLevel) = 1
    End Function

    ''' <summary>
    ''' Writes names, admin flag and level of the user with U's UserID. A password left Nothing
    ''' keeps the stored one; a new one is stored and clears the expiry.
    ''' </summary>
    Public Function UpdateUser(ByVal U As User) As Boolean
        Status = ""
        If DA.ExecuteNonQuery("Update Users Set FirstName = @p1, LastName = @p2, IsAdmin = @p3, SecurityLevel = @p4, RowTransferred = 0 Where UserID = @p0",
                              U.UserID, U.FirstName, U.LastName, U.IsAdmin, U.SecurityLevel) = 0 Then
            Status = "User ID " & U.UserID & " not found"
            Return False
        End If
        Return U.Password Is Nothing OrElse ChangePassWord(U, U.Password)
    End Function

    ''' <summary>
    ''' Stores a new password for U and clears its expiry.
    ''' </summary>
    Public Function ChangePassWord(ByVal U As User, ByVal NewPassWord As String) As Boolean
        Status = ""
        If DA.ExecuteNonQuery("Update Users Set Password = @p1, PasswordExpires = NULL, RowTransferred = 0 Where UserID = @p0", U.UserID, If(NewPassWord, "")) = 0 Then
            Status = "User ID " & U.UserID & " not found"
            Return False
        End If
        U.Password = NewPassWord
        U.PassWordExpired = False
        Return True
    End Function

    ''' <summary>
    ''' Locks the account so it can no longer log in.
    ''' </summary>
    Public Function LockAccount(ByVal UserID As String) As Boolean
        Status = "Account " & UserID & " is locked"
        Return DA.ExecuteNonQuery("Update Users Set Locked = 1, RowTransferred = 0 Where UserID = @p0", UserID) > 0
    End Function

End Class

''' <summary>
''' One application user, a row of the Users table.
''' </summary>
Public Class User
    Public Property _ID As Integer
    Public Property UserID As String = ""
    ''' <summary>
    ''' Nothing means not set: UpdateUser then keeps the stored password.
    ''' </summary>
    Public Property Password As String
    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property IsAdmin As Boolean
    Public Property SecurityLevel As Integer
    Public Property PassWordExpired As Boolean
    Public Property LoggedIn As Boolean

    Public Sub New(ByVal UserID As String, ByVal Password As String)
        Me.UserID = UserID
        Me.Password = Password
    End Sub

    Public Sub New(ByVal UserID As String)
        Me.UserID = UserID
    End Sub

    Public Sub New(ByVal DR As DataRow)
        _ID = CInt(DR("_ID"))
        UserID = DR("UserID").ToString
        Password = DR("Password").ToString
        FirstName = DR("FirstName").ToString
        LastName = DR("LastName").ToString
        IsAdmin = Utilities.anythingToBoolean(DR("IsAdmin"))
        If Not IsDBNull(DR("SecurityLevel")) Then SecurityLevel = CInt(DR("SecurityLevel"))
        If Not IsDBNull(DR("PasswordExpires")) Then
            Dim Expires As Date = CDate(DR("PasswordExpires"))
            PassWordExpired = Expires > #1/1/1900# AndAlso Expires <= Now
        End If
    End Sub

End Class
