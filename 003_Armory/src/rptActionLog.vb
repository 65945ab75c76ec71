''' <summary>
''' Lays out the ActionLog table of the ActionLog data set in four equal columns of 184.5 units (738
''' / 4): time stamp, user, asset and action.
''' </summary>
Public Class rptActionLog
    Inherits DevExpress.XtraReports.UI.XtraReport

    Friend WithEvents ActionLog1 As New Armory.ActionLog
    Friend WithEvents ActionLogAdapter2 As New Armory.ActionLogTableAdapters.ActionLogAdapter

    Public Sub New()
        LayoutReport(Me, "Action Log", ActionLog1, "ActionLog", "TimeStamp|Time Stamp", "UserID|User", "AssetID|Asset", "Action|Action")
        Me.DataAdapter = Me.ActionLogAdapter2
    End Sub
End Class
