Imports System.IO
Imports SqlServer

''' <summary>
''' What the Armory tests share: the SQL Server stand-in, started once in-process on a free loopback
''' port with the main schema script, and a way to answer the program's message boxes.
''' </summary>
Friend Module MainDatabase

    Friend ReadOnly Server As TdsServer = TdsServer.Start(0, Path.Combine(Path.GetTempPath(), "ArmorySql" & Guid.NewGuid.ToString("N")), SchemaScript())

    Friend Function SchemaScript() As String
        Dim Dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(Dir.FullName, "003_Armory", "src", "Schema", "Armory.sql"))
            Dir = Dir.Parent
        Loop
        Return Path.Combine(Dir.FullName, "003_Armory", "src", "Schema", "Armory.sql")
    End Function

    ''' <summary>The connection string the program would hold for a new database, which the server creates from the script at its first login.</summary>
    Friend Function NewDB(Optional ByRef DBName As String = Nothing, Optional ByVal Port As Integer = 0) As String
        DBName = "Armory" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Return "Data Source=127.0.0.1," & If(Port = 0, Server.Port, Port) & ";Initial Catalog=" & DBName & ";Persist Security Info=True;User ID=sa;Password=x"
    End Function

    ''' <summary>Runs Work while each message box it opens (a modal dialog not of Armory's own) is answered OK or Answer, as a user would; returns how many there were.</summary>
    Friend Function AnsweringDialogs(ByVal Work As Action, Optional ByVal Answer As DialogResult = DialogResult.OK) As Integer
        Dim Answered As New HashSet(Of Form)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso x.GetType.Assembly IsNot GetType(SystemManager).Assembly).ToList
                                   f.DialogResult = Answer
                                   Answered.Add(f)
                               Next
                           End Sub
        t.Start()
        Try
            Work()
        Finally
            t.Stop()
        End Try
        Return Answered.Count
    End Function

    ''' <summary>Runs Open, and once Ready holds for the dialog of type T that it opens, Act works it, as a user would; message boxes are answered OK.</summary>
    Friend Sub InDialog(Of T As Form)(ByVal Open As Action, ByVal Ready As Func(Of T, Boolean), ByVal Act As Action(Of T))
        Dim Acted As Boolean = False
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim d As T = Application.OpenForms.OfType(Of T).FirstOrDefault
                                 If d IsNot Nothing AndAlso Not Acted AndAlso Ready(d) Then
                                     Acted = True
                                     Act(d)
                                     d.Close()
                                 End If
                             End Sub
        tmr.Start()
        AnsweringDialogs(Open)
        tmr.Stop()
    End Sub
End Module
