''' <summary>
''' Picks the location that items checked out from now on are given (frmCheckInOut). OK hands back
''' the selected location; Cancel hands back "".
''' </summary>
Public Class frmCheckOutLocation

    Private mSelectedLocation As String = ""

    Public Sub New(ByVal Locations As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lbLocations.Items.AddRange(Locations.ToArray)
    End Sub

    Public ReadOnly Property SelectedLocation() As String
        Get
            Return mSelectedLocation
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        mSelectedLocation = lbLocations.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        mSelectedLocation = ""
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
