' Shows log messages in a Windows Forms ListView set up as a three-column details grid of
' timestamp, level and message, with rows tinted by level. LogMessage formats the text, and
' HandleLogMessage adds the row, moving itself onto the control's thread when called from another
' thread. Old rows are removed so the view stays close to MAX_LOG_ENTRIES rows.
Namespace Logger
    Public Class GUILogger
        Inherits Logger
        ''' <summary>
        ''' Trimming runs before each add, so the view holds up to 201 rows: at 200 rows none is
        ''' removed and the new one makes 201, and the next call drops one back to 200 before
        ''' adding.
        ''' </summary>
        Private Const MAX_LOG_ENTRIES As Int32 = 200
        Private mLogListView As System.Windows.Forms.ListView

        Private mAutoScroll As Boolean = True
        '---[ PUBLIC: CTOR ]----------------------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal LogLevel As LogLevel, ByVal LogListView As System.Windows.Forms.ListView)
            MyBase.New(LogLevel)

            Dim ColNames() As String = {"Timestamp", "Level", "Message"}
            Dim ColWidths() As Integer = {100, 100, 1000}

            mLogListView = LogListView
            mLogListView.Columns.Clear()
            For Col As Int32 = 0 To ColNames.Length - 1
                mLogListView.Columns.Add(ColNames(Col), ColWidths(Col), System.Windows.Forms.HorizontalAlignment.Left)
            Next
            mLogListView.FullRowSelect = True
            mLogListView.GridLines = True
            mLogListView.View = System.Windows.Forms.View.Details
        End Sub

        '---[ PUBLIC: METHODS ]-------------------------------------------------------------------------------------------------------------------
        Public Sub Clear()
            mLogListView.Items.Clear()
        End Sub

        '---[ PUBLIC: PROPERTIES ]------------------------------------------------------------------------------------------------------------
        Public Property AutoScroll() As Boolean
            Get
                Return mAutoScroll
            End Get
            Set(ByVal value As Boolean)
                mAutoScroll = value
            End Set
        End Property

        '---[ PROTECTED: METHODS ]----------------------------------------------------------------------------------------------------------------
        Protected Friend Overrides Function LogMessage(ByVal Timestamp As Date, ByVal Level As LogLevel, ByVal Fmt As String, ByVal ParamArray Params() As Object) As Boolean
            Try
                ' A format error throws here and returns False, so the base class can try its
                ' alternate logger. Errors while adding the row are swallowed inside
                ' HandleLogMessage and still count as logged.
                Dim Msg As String = String.Format(Fmt, Params)
                HandleLogMessage(Timestamp, Level, Msg)
                Return True
            Catch ex As Exception

            End Try
            Return False
        End Function

        Protected Delegate Sub LogMessageDelegate(ByVal Timestamp As Date, ByVal Level As LogLevel, ByVal Message As String)
        Protected Friend Sub HandleLogMessage(ByVal Timestamp As Date, ByVal Level As LogLevel, ByVal Message As String)
            Try
                ' BeginInvoke queues this same method on the control's thread and returns at once,
                ' so the caller never waits on the UI; the queued call finds InvokeRequired False
                ' and adds the row.
                If mLogListView.InvokeRequired Then
                    ' Make a delegate and invoke ourself on the GUI thread.. */
                    mLogListView.BeginInvoke(New LogMessageDelegate(AddressOf HandleLogMessage), Timestamp, Level, Message)
                    Return
                End If

                ' A disposed view, for example after its form closes, is skipped silently.
                If mLogListView.IsDisposed = False Then
                    mLogListView.SuspendLayout()

                    While mLogListView.Items.Count > MAX_LOG_ENTRIES
                        mLogListView.Items.RemoveAt(0)
                    End While

                    Dim Color As Drawing.Color
                    ' Critical and Error share pink, and Information and any unlisted level fall
                    ' back to white.
                    Select Case Level
                        Case LogLevel.Critical
                            Color = Drawing.Color.LightPink

                        Case LogLevel.Error
                            Color = Drawing.Color.LightPink

                        Case LogLevel.Warning
                            Color = Drawing.Color.LightGoldenrodYellow

                        Case LogLevel.Information
                            Color = Drawing.Color.White

                        Case LogLevel.Configuration
                            Color = Drawing.Color.Gainsboro

                        Case Else
                            Color = Drawing.Color.White
                    End Select

                    Dim SubItems() As String = {Timestamp.ToString("MM/dd HH:mm:ss"), Level.ToString(), Message}
                    Dim lvi As New System.Windows.Forms.ListViewItem(SubItems)
                    lvi.BackColor = Color
                    mLogListView.Items.Add(lvi)

                    ' Setting TopItem scrolls the view so the new row sits at the top of the
                    ' visible area.
                    If mAutoScroll Then mLogListView.TopItem = lvi

                    mLogListView.ResumeLayout()
                End If

            Catch ex As Exception

            End Try
        End Sub

    End Class
End Namespace
