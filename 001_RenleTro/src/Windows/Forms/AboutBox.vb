Imports System.Windows.Forms

Namespace Windows.Forms
	''' <summary>
	''' A class to display an application information dialog that displays the standard
	''' contents you see on the "Help -> About" menu screen
	''' </summary>
	Public NotInheritable Class AboutBox
		Public Sub New()
		End Sub

		''' <summary>
		''' Display the dialog
		''' </summary>
		Public Shared Sub Show()
			' Modal forms are not disposed when closed, so Using releases the dialog after
			' ShowDialog returns.
			Using AboutDialog = New AboutBoxDialog()
				AboutDialog.ShowDialog()
			End Using
		End Sub
	End Class
End Namespace
