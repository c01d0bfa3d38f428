' Shows a modal notice that the application hit an unexpected error and will shut down. The shared
' ShowForm builds and displays the notice, and the OK button closes it.
Imports Aldenor.Qt

Partial Public Class frmApplicationException
	Public Shared Sub ShowForm()
		' Exceptions raised while building or showing the form are caught here, so ShowForm does
		' not pass them to its caller.
		Try
			Dim mForm As New frmApplicationException
			VeltaLiaGlobals.InitializeQtForm(mForm)
			mForm.lblMessage.Text = "The application has encountered an unexpected error and will need to " & _
			 "shut down." & vbCrLf & vbCrLf & _
			 "If possible, your current data will be saved in a temporary file and be recovered " & _
			 "when you restart the application." & vbCrLf & vbCrLf & _
			 "Information about the error was saved to your system.  Please report this problem " & _
			 "to Aldenor Technologies."
			mForm.ShowDialog()
			mForm.Dispose()
		Catch ex As Exception
			'an exception was thrown when displaying this form.
			'end the application.
		End Try
	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Me.Close()
	End Sub
End Class
