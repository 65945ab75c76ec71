''' <summary>
''' Dialog that sets the qualified and expiration dates for one employee qualification, writing both
''' into the caller's UserQualification object when Done is clicked and closing the dialog with OK.
''' </summary>
Public Class frmEmployeeQualDates
    
    Public UserQual As UserQualification
    Public Sub New(ByVal EmpQual As UserQualification)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Try
            dtpQualDate.Value = Now()
            '-- the default is four years from now
            If EmpQual.QualDescription.ToUpper = "FIREARMS INSTRUCTOR" Then
                dtpExpiration.Value = Now.AddMonths(36)
            Else
                dtpExpiration.Value = dtpQualDate.Value.AddYears(4)
            End If
            lblQualDescription.Text = EmpQual.QualDescription
            UserQual = EmpQual
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Public Sub New()
        InitializeComponent()

    End Sub


    Private Sub frmEmployeeQualDates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Try
            ' This assigns into the caller's own object, so the caller reads the new dates from it
            ' after OK.
            UserQual.ExpirationDate = dtpExpiration.Value
            UserQual.DateQualified = dtpQualDate.Value
            DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub dtpQualDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpQualDate.ValueChanged
        ' Any edit to the qualified date resets expiration to four years later, even for firearms
        ' instructors.
        dtpExpiration.Value = dtpQualDate.Value.AddYears(4)

    End Sub

End Class
