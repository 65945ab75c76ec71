' Lets the user preview the action log report for one chosen day or for all dates, and delete one
' day's action log rows after a confirmation. The day comes from the date picker and becomes a
' range from its midnight to the next midnight. Each handler catches failures and shows them in a
' message box.
Option Explicit On
Option Strict On

Imports NapexCommon

Public Class frmActionLogRpt

    Private Sub btnActionLogByDate_Click(sender As Object, e As EventArgs) Handles btnActionLogByDate.Click
        Try
            Using rptAL As New rptActionLog
                ' ToShortDateString followed by CDate drops the time of day, so a picker value of
                ' 14:35 on a day gives that day's midnight, and EndDate becomes the following
                ' midnight; FillByDate therefore covers one calendar day.
                Dim StartDate As DateTime = CDate(dtpActionLog.Value.ToShortDateString)

                Dim EndDate As DateTime = CDate(dtpActionLog.Value.ToShortDateString)
                EndDate = CDate(EndDate.AddDays(1).ToShortDateString)

                ' The connection string has to be set before FillByDate opens the connection.
                rptAL.ActionLogAdapter2.Connection.ConnectionString = My.Settings.SQLConnectionString
                rptAL.ActionLogAdapter2.FillByDate(rptAL.ActionLog1._ActionLog, StartDate, EndDate)
                ' Without its adapter the preview keeps these rows instead of refilling all dates.
                rptAL.DataAdapter = Nothing
                rptAL.ShowPreviewDialog()
                rptAL.ActionLogAdapter2.Dispose()
            End Using

        Catch ex As Exception
            MsgBox("Error in Action Log by Date: " & Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

    Private Sub btnActionLogRptAllDates_Click(sender As Object, e As EventArgs) Handles btnActionLogRptAllDates.Click
        Try

            Using RPT As New rptActionLog
                RPT.ActionLogAdapter2.Connection.ConnectionString = My.Settings.SQLConnectionString
                ' Nothing is filled here and the report keeps its data adapter, so the preview
                ' loads the rows itself; the by-date handler clears DataAdapter to stop exactly
                ' this.
                RPT.ShowPreviewDialog()
                RPT.ActionLogAdapter2.Dispose()
            End Using

        Catch ex As Exception
            MsgBox("Error in Action Log All Dates" & Utilities.getFullErrorMessage(ex))
        End Try

    End Sub

    Private Sub btnDeleteRows_Click(sender As Object, e As EventArgs) Handles btnDeleteRows.Click
        Try
            Dim alDT As New ActionLog.ActionLogDataTable
            Dim adapt As New ActionLogTableAdapters.ActionLogAdapter
            Dim msgData As String = ""
            Dim msg_Ret As MsgBoxResult
            Dim deleted As Integer
            Dim StartDate As DateTime = CDate(dtpActionLog.Value.ToShortDateString)

            Dim EndDate As DateTime = CDate(dtpActionLog.Value.ToShortDateString)
            EndDate = CDate(EndDate.AddDays(1).ToShortDateString)

            alDT.Clear()
            ' This count only feeds the confirmation text. The delete itself passes StartDate
            ' alone, and the figure reported afterwards is what RemoveActionLog returns. Both, like
            ' the reports here, work on the main database.
            adapt.FillByDate(alDT, StartDate, EndDate)
            ' When the day has no rows, nothing is deleted and the user is only told so.
            If alDT.Count > 0 Then
                msgData = "You are about to delete " & alDT.Count.ToString & " rows; dated " & StartDate.ToShortDateString & " from the Action Log table." _
                       & vbCrLf & vbCrLf & "Click OK to proceed; Cancel to Abort this command."
                msg_Ret = MsgBox(msgData, MsgBoxStyle.OkCancel, "Delete Action Log Rows")
                If msg_Ret = MsgBoxResult.Ok Then

                    ' A new DBManager is built on the configured connection string just for this
                    ' one call.
                    deleted = New DBManager(My.Settings.SQLConnectionString).RemoveActionLog(StartDate)
                    MsgBox(deleted.ToString & " Rows Deleted.", MsgBoxStyle.OkOnly, "Delete Complete")
                Else
                    alDT.Clear()
                    MsgBox("Delete Cancelled.", MsgBoxStyle.OkOnly, "Delete Cancelled")
                    Exit Sub
                End If

            Else

                MsgBox("There were no Action Log entries found for " & StartDate.ToShortDateString, MsgBoxStyle.OkOnly, "Delete Action Logs")
            End If

        Catch ex As Exception
            ' Unlike the other handlers, this shows ex.ToString, which includes the exception type
            ' and stack trace.
            MsgBox("Delete Error: " & vbCrLf & ex.ToString)
        End Try
    End Sub


End Class
