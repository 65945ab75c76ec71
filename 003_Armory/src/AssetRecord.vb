' Holds one armory asset and builds it from four sources: a DataRow, a database lookup by tag ID,
' a Chr(3)-delimited tag string, and an XML node. The DataRow and tag-ID constructors both go
' through SetValuesByDataRow, which maps columns to fields and fills in defaults for empty values.
' TagString writes the delimited form in the same field order that the tag-string constructor
' reads. AssetInspectionLog maps one inspection row the same way but rejects rows that lack
' required columns.
Imports NapexCommon.Utilities

Public Class AssetRecord
    Public Type As String = ""
    Public Description As String = ""
    Public SerialNumber As String = ""
    Public Disposition As String = ""
    Public TagID As String = ""
    Public AssetID As Integer
    Public DateCheckedIn As Date
    Public DateCHeckedOut As Date
    Public CheckedOutLocation As String = ""
    Public CurrentUserID As Integer
    ''' <summary>
    ''' Only the parameterless constructor and SetValuesByDataRow create these objects, so after the
    ''' tag-string constructor, the XML constructor or a zero-row tag-ID lookup they stay Nothing.
    ''' </summary>
    Public CurrentUser As EmployeeRecord
    Public LastUser As EmployeeRecord
    ''' <summary>
    ''' The XML constructor fills these three from CLEANDATE, TESTFIREDATE and INSPECIONDATE
    ''' respectively, while database rows use columns InspectionDate1 to InspectionDate3, where
    ''' 01/01/1900 stands for an empty value.
    ''' </summary>
    Public InspectionDate1 As Date
    Public InspectionDate2 As Date
    Public InspectionDate3 As Date
    Public Misc As String = ""
    Public CheckedOutFor As String = ""
    Public Shift As String = ""
    ''' <summary>
    ''' No code in this class assigns Qualifications, so it stays Nothing unless a caller sets it.
    ''' </summary>
    Public Qualifications As List(Of AssetQualification)
    Public AuthorizedBy As String = ""
    ''' <summary>
    ''' Read from the OutOfService column through anythingToBoolean; a failed conversion leaves it
    ''' False.
    ''' </summary>
    Public OOS As Boolean
    Public InserviceDate As Date

    Public Sub New()
        CurrentUser = New EmployeeRecord
        LastUser = New EmployeeRecord
    End Sub


    Public Sub New(ByVal DR As DataRow)

        ' SetValuesByDataRow reports failure by returning False rather than throwing, so this
        ' turns any mapping error, such as a missing column or an unparsable date, into an
        ' exception, and the original cause is not carried along.
        If Not (SetValuesByDataRow(DR)) Then
            Throw New Exception("Error creating new asset record:  Unknown Error")
        End If

    End Sub

    Public Sub New(ByVal TagData As String, ByVal TagID As String)
        Dim TagFields(4) As String
        Try
            ' Fields are positional in the order TagString writes them: serial, asset ID, three
            ' inspection dates, current user ID, in-service date and misc. For example, "S1" &
            ' Chr(3) & "42" splits into two parts, so SerialNumber becomes S1 and AssetID becomes
            ' 42. Reading index 2 is then out of range, the empty Catch swallows that, and every
            ' later field keeps its default.
            TagFields = TagData.Split(Chr(3))
            If TagFields(0) IsNot Nothing Then SerialNumber = TagFields(0)
            ' These assignments rely on implicit string conversion, so a non-numeric ID or an
            ' unparsable date throws at that point and the remaining fields are skipped.
            If TagFields(1) IsNot Nothing Then AssetID = TagFields(1)
            If TagFields(2) IsNot Nothing Then InspectionDate1 = TagFields(2)
            If TagFields(3) IsNot Nothing Then InspectionDate2 = TagFields(3)
            If TagFields(4) IsNot Nothing Then InspectionDate3 = TagFields(4)
            If TagFields(5) IsNot Nothing Then CurrentUserID = CInt(TagFields(5).ToString)
            If TagFields(6) IsNot Nothing Then InserviceDate = TagFields(6)
            If TagFields(7) IsNot Nothing Then Misc = TagFields(7)


        Catch ex As Exception

        End Try

    End Sub

    Public Sub New(ByVal TagID As String)


        Try

            ' This always queries SQL Server through the configured connection string, unlike
            ' EmployeeRecord, which can switch to a local SQL Compact file.
            Dim db As New NapexCommon.DataAccess(NapexCommon.DataAccess.enumDBType.SQLServer, My.Settings.SQLConnectionString, False)
            Dim foundRecord As DataSet
            ' Single quotes in the tag ID are doubled so that the value stays inside the SQL
            ' string literal.
            foundRecord = db.ExecuteQuery("Select * from Assets where tagid = '" & Replace(TagID, "'", "''") & "'")

            If Not foundRecord Is Nothing Then
                ' Exactly one match fills the record. Zero matches leave every field at its
                ' default, with CurrentUser and LastUser still Nothing, and raise no error. More
                ' than one match throws, and that exception is caught below, logged and rewrapped.
                Select Case foundRecord.Tables.Item(0).Rows.Count
                    Case 1
                        SetValuesByDataRow(foundRecord.Tables.Item(0).Rows.Item(0))
                    Case Is > 1
                        Throw New Exception("More than one record found for TagID " & TagID & ".  There shouldn't be more than one record.")
                    Case 0
                End Select
            End If

        Catch ex As Exception
            RenleTro.Logger.AppLogger.LogMsgUncond(RenleTro.Logger.LogLevel.NORMAL, "Error creating new asset record by tag id:  {0}", NapexCommon.Utilities.getFullErrorMessage(ex))
            ' The wrapping message names the current method, which inside a constructor is .ctor,
            ' and the original exception is kept as InnerException.
            Throw New Exception("Error in " & New StackFrame().GetMethod().Name() & "().", ex)
        End Try

    End Sub

    Public Sub New(ByVal xNode As Xml.XmlNode)
        Dim CNode As Xml.XmlNode = Nothing
        Try

            ' Element names are matched case-insensitively and unrecognized elements are ignored.
            ' The first failing conversion stops the loop and is logged, leaving the record partly
            ' filled with no exception reaching the caller.
            For Each CNode In xNode.ChildNodes
                Select Case CNode.Name.ToUpper
                    Case "ASSETID"
                        AssetID = CInt(CNode.InnerText)
                    Case "TAGID"
                        TagID = CNode.InnerText
                    Case "ASSETTYPE"
                        Type = CNode.InnerText
                    Case "SERIALNUMBER"
                        SerialNumber = CNode.InnerText
                    Case "CLEANDATE"
                        InspectionDate1 = CDate(CNode.InnerText)
                    Case "TESTFIREDATE"
                        InspectionDate2 = CDate(CNode.InnerText)
                    Case "INSPECIONDATE"
                        InspectionDate3 = CDate(CNode.InnerText)
                    Case "CURRENTUSERID"
                        CurrentUserID = CInt(CNode.InnerText)
                    Case "SHIFT"
                        Shift = CNode.InnerText
                    Case "CHECKEDOUTLOCATION"
                        CheckedOutLocation = CNode.InnerText
                    Case "INSERVICEDATE"
                        InserviceDate = CDate(CNode.InnerText)

                End Select
            Next

        Catch ex As Exception
            RenleTro.Logger.AppLogger.LogMsgUncond(RenleTro.Logger.LogLevel.MINIMAL, "Error creating new asset record from XML node:  {0}", getFullErrorMessage(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Maps one Assets row onto the fields and returns True, or returns False on any exception,
    ''' such as a missing column or a bad date. A database NULL becomes an empty string through
    ''' ToString, so NULL values take the same defaults as empty values.
    ''' </summary>
    Private Function SetValuesByDataRow(ByVal DR As DataRow) As Boolean
        Try

            ' _ID is the only column that must be non-empty; without it the whole row is rejected.
            If DR.Item("_ID").ToString = "" Then
                Throw New Exception("Error getting Asset ID")
            Else
                AssetID = DR.Item("_ID").ToString
            End If

            ' Empty serial numbers become 000000 and empty types become UnKnown, so neither field
            ' is blank after a successful load.
            If DR.Item("SerialNumber").ToString = "" Then
                SerialNumber = "000000"
            Else
                SerialNumber = DR.Item("SerialNumber").ToString
            End If

            If DR.Item("TagID").ToString = "" Then
                TagID = ""
            Else
                TagID = DR.Item("TagID").ToString
            End If

            If DR.Item("AssetType").ToString = "" Then
                Type = "UnKnown"
            Else
                Type = DR.Item("AssetType").ToString
            End If

            If DR.Item("Disposition").ToString = "" Then
                Disposition = ""
            Else
                Disposition = DR.Item("Disposition").ToString
            End If

            If DR.Item("DateIn").ToString = "" Then
                ' 01/01/1900 stands for a missing date in this column and in every date column
                ' below.
                DateCheckedIn = CDate("01/01/1900")
            Else
                DateCheckedIn = CDate(DR.Item("DateIn").ToString)
            End If

            If DR.Item("CurrentUserID").ToString = "" Then
                CurrentUserID = 0
            Else
                CurrentUserID = CInt(DR.Item("CurrentUserID"))
            End If

            If DR.Item("DateOut").ToString = "" Then
                DateCHeckedOut = CDate("01/01/1900")
            Else
                DateCHeckedOut = CDate(DR.Item("DateOut").ToString)
            End If

            If DR.Item("InspectionDate1").ToString = "" Then
                InspectionDate1 = CDate("01/01/1900")
            Else
                InspectionDate1 = CDate(DR.Item("InspectionDate1").ToString)
            End If

            If DR.Item("InspectionDate2").ToString = "" Then
                InspectionDate2 = CDate("01/01/1900")
            Else
                InspectionDate2 = CDate(DR.Item("InspectionDate2").ToString)
            End If

            If DR.Item("InspectionDate3").ToString = "" Then
                InspectionDate3 = CDate("01/01/1900")
            Else
                InspectionDate3 = CDate(DR.Item("InspectionDate3").ToString)
            End If

            If DR.Item("InServiceDate").ToString = "" Then
                InserviceDate = CDate("01/01/1900")
            Else
                InserviceDate = CDate(DR.Item("InServiceDate").ToString)
            End If

            ' These text columns are assigned only when non-empty; otherwise they keep their
            ' initial empty-string values.
            If DR.Item("Misc").ToString <> "" Then Misc = DR.Item("Misc").ToString

            If DR.Item("CheckedOutFor").ToString <> "" Then CheckedOutFor = DR.Item("CheckedOutfor").ToString

            If DR.Item("Shift").ToString <> "" Then Shift = DR.Item("Shift").ToString

            If DR.Item("CheckedOutLocation").ToString <> "" Then CheckedOutLocation = DR.Item("CheckedOutLocation").ToString

            If DR.Item("AuthorizedBy").ToString <> "" Then AuthorizedBy = DR.Item("AuthorizedBy").ToString

            ' The nested Try stops a bad or missing OutOfService value from failing the whole row;
            ' in that case OOS stays False.
            Try
                OOS = anythingToBoolean(DR.Item("OutOfService").ToString)
            Catch ex As Exception

            End Try

            ' Both employee objects are recreated, which replaces any earlier user details;
            ' LastUser is left as a blank EmployeeRecord.
            CurrentUser = New EmployeeRecord
            LastUser = New EmployeeRecord

            Dim oNames() As String
            ' The CurrentUser column is split on spaces. "F L" gives FirstName F and LastName L, a
            ' single word sets only FirstName, and any words after the second are dropped. Split
            ' always returns at least one element, even for an empty string, so the outer branch
            ' is always taken.
            oNames = (DR.Item("CurrentUser").ToString).Split(" ")
            If oNames.Length > 0 Then
                CurrentUser.FirstName = oNames(0)
                If oNames.Length > 1 Then
                    If oNames(1) IsNot Nothing Then
                        CurrentUser.LastName = oNames(1)
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns a Tag string suitable for writing to a tag.
    ''' </summary>
    ''' <value>Tag Formated String</value>
    ''' <returns>Tag Formated String</returns>
    ''' <remarks>Tag format is:<para/>
    ''' SerialNumber<chr(3)>AssetID<chr(3)>InspectionDate1<chr(3)>InspectionDate2<chr(3)>InspectionDate3<chr(3)><para/>
    ''' CurrentUserID<chr(3)>InServiceDate<chr(3)>Misc<chr(3)></remarks>
    Public ReadOnly Property TagString() As String
        Get
            Dim TagData As String = ""
            ' Fields are joined with Chr(3) in the positions the tag-string constructor reads, so
            ' a string written here can be parsed back into an AssetRecord. The first two
            ' inspection dates and the in-service date use the current culture's short date
            ' format, and TagID and Type are not included.
            TagData = SerialNumber & Chr(3) & AssetID & Chr(3) &
                InspectionDate1.ToShortDateString & Chr(3) & InspectionDate2.ToShortDateString & Chr(3) &
                InspectionDate3 & Chr(3) & CurrentUserID & Chr(3) & InserviceDate.ToShortDateString &
                Chr(3) & Misc

            Return TagData

        End Get
    End Property

End Class

''' <summary>
''' One entry in an asset's inspection history, built from a database row through
''' SetValuesByDataRow.
''' </summary>
Public Class AssetInspectionLog
    Public AssetID As Integer
    Public TagID As String = ""
    Public SerialNumber As String = ""
    Public InspectionType As String = ""
    Public InspectionDate As Date
    Public InspectedById As Integer = 0
    Public TimeStamp As Date

    Public Sub New()

    End Sub

    Public Sub New(ByVal DR As DataRow)

        If Not (SetValuesByDataRow(DR)) Then
            Throw New Exception("Error creating new asset record:  Unknown Error")
        End If

    End Sub

    ''' <summary>
    ''' Unlike the AssetRecord mapping, an empty _ID, TagID, SerialNumber, InspectionType or
    ''' InspectedById rejects the row; only the two dates are optional, each defaulting to
    ''' 01/01/1900. Any exception leaves IsGoodFlag False, and the DataRow constructor then throws.
    ''' </summary>
    Private Function SetValuesByDataRow(ByVal DR As DataRow) As Boolean
        Dim IsGoodFlag As Boolean = False
        Try

            If DR.Item("_ID").ToString = "" Then
                Throw New Exception("Error getting Asset ID")
            Else
                AssetID = DR.Item("_ID").ToString
            End If

            If DR.Item("TagID").ToString = "" Then
                Throw New Exception("Error getting TagID")
            Else
                TagID = DR.Item("TagID").ToString
            End If

            If DR.Item("SerialNumber").ToString = "" Then
                Throw New Exception("Error getting Serial Number ID")
            Else
                SerialNumber = DR.Item("SerialNumber").ToString
            End If

            If DR.Item("InspectionType").ToString = "" Then
                Throw New Exception("Error getting Inspection Type")
            Else
                InspectionType = DR.Item("InspectionType").ToString
            End If

            If DR.Item("InspectionDate").ToString = "" Then
                InspectionDate = CDate("01/01/1900")
            Else
                InspectionDate = CDate(DR.Item("InspectionDate").ToString)
            End If

            If DR.Item("InspectedById").ToString = "" Then
                Throw New Exception("Error getting Inspectoned By ID")
            Else
                InspectedById = CInt(DR.Item("InspectedById").ToString)
            End If

            If DR.Item("Timestamp").ToString = "" Then
                TimeStamp = CDate("01/01/1900")
            Else
                TimeStamp = CDate(DR.Item("Timestamp").ToString)
            End If

            IsGoodFlag = True

            Return IsGoodFlag
        Catch ex As Exception
            Return IsGoodFlag
        End Try
    End Function

End Class
