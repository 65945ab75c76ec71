' Represents an employee who can check out assets, built from a Chr(3)-delimited tag string, an
' XML node or a database row. The DataRow constructor also loads the employee's qualifications
' with a second query keyed on DB_ID, and it uses a local SQL Compact file or SQL Server depending
' on WORKING_DISCONNECTED. TagString writes the four fields that the tag-string constructor reads,
' and FullName builds the display name from the first name, last name and shift.
Imports NapexCommon

Public Class EmployeeRecord
    Public EmployeeId As String = ""
    Public LastName As String = ""
    Public FirstName As String = ""
    Private _Fullname As String = ""
    Public TagID As String = ""
    Public DB_ID As Integer = 0
    Public HandGunSerialNumber As String = ""
    Public Qualifications As List(Of UserQualification)
    Public FirearmsInstructor As Boolean
    Public Shift As String = ""
    Public Supervisor As Boolean = False


    Public Sub New()
    End Sub

    Public Sub New(ByVal TagData As String)
        Dim TagFields(5) As String
        Dim TagFields2(20) As String
        Try
            ' TagString ends with a trailing Chr(3), so a string it produced splits into five
            ' parts, the last one empty. A shorter string throws on indexing, and the empty Catch
            ' keeps whatever fields were already set. Only the exact text TRUE makes
            ' FirearmsInstructor True.
            TagFields = TagData.Split(Chr(3))

            If TagFields(0) IsNot Nothing Then FullName = TagFields(0)
            If TagFields(1) IsNot Nothing Then EmployeeId = TagFields(1)
            If TagFields(2) IsNot Nothing Then DB_ID = CInt(TagFields(2))
            If TagFields(3) IsNot Nothing Then If TagFields(3) = "TRUE" Then FirearmsInstructor = True Else FirearmsInstructor = False

        Catch ex As Exception

        End Try
    End Sub

    Public Sub New(ByVal eNode As Xml.XmlNode)

        Dim Quals As New List(Of UserQualification)
        ' This constructor has no Try, so a non-numeric EMPLOYEEID reaches the caller as an
        ' exception.
        For Each CNode As Xml.XmlNode In eNode.ChildNodes
            Select Case CNode.Name.ToUpper
                ' EMPLOYEEID fills DB_ID, the database key, and not EmployeeId; FULLNAME is read
                ' but ignored.
                Case "EMPLOYEEID"
                    DB_ID = CInt(CNode.InnerText)
                Case "FULLNAME"

                Case "TAGID"
                    TagID = CNode.InnerText
                ' Qualifications is assigned only when this element is present; otherwise it stays
                ' Nothing.
                Case "QUALIFICATIONS"
                    For Each QNode As Xml.XmlNode In CNode.ChildNodes
                        Quals.Add(New UserQualification(QNode))
                    Next
                    Qualifications = Quals
                Case "INSTRUCTOR"
                    FirearmsInstructor = Utilities.anythingToBoolean(CNode.InnerText)
                Case "SHIFT"
                    Shift = CNode.InnerText
                Case "SUPERVISOR"
                    Supervisor = Utilities.anythingToBoolean(CNode.InnerText)
            End Select
        Next

    End Sub

    Public Sub New(ByVal DR As DataRow)
        ' WORKING_DISCONNECTED selects a local SQL Compact database file instead of the SQL Server
        ' connection, and the qualification query below runs against whichever one is chosen.
        Dim DB As DataAccess = If(WORKING_DISCONNECTED, New DataAccess(DataAccess.enumDBType.SQLCompact, "Data Source=" & My.Settings.SQLCEFileLocation & ";", True), New DataAccess(DataAccess.enumDBType.SQLServer, My.Settings.SQLConnectionString, False))

        Try
            ' A NULL column comes back as DBNull, which is not Nothing, so these checks pass and
            ' ToString gives an empty string; CInt on a NULL _ID throws instead.
            If DR("FirstName") IsNot Nothing Then FirstName = DR("FirstName").ToString
            If DR("LastName") IsNot Nothing Then LastName = DR("LastName").ToString
            If DR("TagID").ToString IsNot Nothing Then TagID = DR("TagID").ToString
            If DR("_ID") IsNot Nothing Then DB_ID = CInt(DR("_ID"))
            If DR("HandGunSerialNumber") IsNot Nothing Then HandGunSerialNumber = DR("HandGunSerialNumber").ToString
            If DR("EmployeeID") IsNot Nothing Then EmployeeId = DR("EmployeeID").ToString
            If DR("FireArmsInstructor") IsNot Nothing Then FirearmsInstructor = Utilities.anythingToBoolean(DR("FireArmsInstructor"))
            If DR("Shift") IsNot Nothing Then Shift = DR("Shift").ToString
            If DR("Supervisor") IsNot Nothing Then Supervisor = Utilities.anythingToBoolean(DR("Supervisor").ToString)


            Qualifications = New List(Of UserQualification)
            ' Joins the employee's qualification links to their descriptions. The query depends on
            ' DB_ID having been set from _ID above, and each result row becomes a
            ' UserQualification.
            Dim Sql As String = "SELECT EmployeeQualXREF.QualID, EmployeeQualXREF.DateQualified, " & _
            "EmployeeQualXREF.ExpirationDate, EmployeeQualXREF.SerialNumber, " & _
            "Qualifications.QualDescription, EmployeeQualXREF.EmployeeID" & _
                    " FROM EmployeeQualXREF INNER JOIN" & _
                            " Qualifications ON EmployeeQualXREF.QualID = Qualifications.QualID" & _
                    " WHERE(EmployeeQualXREF.EmployeeID = '" & DB_ID & "')"
            Dim DS As DataSet = DB.ExecuteQuery(Sql)
            For Each oDR As DataRow In DS.Tables(0).Rows
                Qualifications.Add(New UserQualification(oDR))
            Next

        Catch ex As Exception
            RenleTro.Logger.AppLogger.LogMsgUncond(RenleTro.Logger.LogLevel.MINIMAL, "Error creating new employee", NapexCommon.Utilities.getFullErrorMessage(ex))
            ' Failures are logged and rethrown wrapped, so a bad row or a failed query does not
            ' hand back a partly built employee.
            Throw New Exception("Error in " & New StackFrame().GetMethod().Name() & "().", ex)

        End Try

    End Sub

    ''' <summary>
    ''' Returns a Tag string suitable for writing to a tag.
    ''' </summary>
    ''' <value>The new TagString value</value>
    ''' <returns>Tag Formated String</returns>
    ''' <remarks>TAG format is FullName <char(3)> EmployeeID <char(3)> DB_ID <char(3)>FirearmsInstructor</remarks>
    Public Property TagString() As String
        Get
            Dim TagValue As String = ""
            Dim ReturnData As String
            ReturnData = ""
            ' Example: an instructor with FirstName F, LastName L, Shift 2, EmployeeId E1 and
            ' DB_ID 7 gives "F L - 2 (FAI)", E1, 7 and TRUE, each followed by Chr(3). The setter
            ' does nothing.
            ReturnData = FullName & Chr(3)
            ReturnData &= EmployeeId & Chr(3)
            ReturnData &= DB_ID & Chr(3)
            If FirearmsInstructor Then
                ReturnData &= "TRUE" & Chr(3)
            Else
                ReturnData &= "FALSE" & Chr(3)
            End If
            Return ReturnData

        End Get
        Set(value As String)

        End Set
    End Property


    Public Property FullName() As String
        Get
            ' The name is always rebuilt from FirstName, LastName and Shift, with (FAI) appended
            ' for firearms instructors.
            If FirearmsInstructor Then
                Return FirstName & " " & LastName & " - " & Shift & " (FAI)"
            Else
                Return FirstName & " " & LastName & " - " & Shift
            End If
        End Get
        Set(value As String)
            _Fullname = value
        End Set
    End Property

    Public ReadOnly Property Items() As String()
        Get
            ' Items feeds ToString, which produces, for example, { E1, L, F }.
            Return New String() {EmployeeId, LastName, FirstName}
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "{ " + String.Join(", ", Items) + " }"
    End Function

End Class
