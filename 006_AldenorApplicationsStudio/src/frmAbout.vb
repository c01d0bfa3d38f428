Imports Aldenor.Applications
Imports Aldenor.Qt

Partial Public Class frmAbout
	Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' The end year is read from the clock each time the box loads.
		Me.lblCopyright.Text = "Copyright © 2007-" & Now.Year & " Aldenor Technologies, Inc." & vbCrLf & "All Rights Reserved."
		Me.Text = "About " & VeltaLiaGlobals.Current.ApplicationTitle
		Me.lblApplicationName.Text = VeltaLiaGlobals.Current.ApplicationTitle
		Me.lblVersion.Text = "Version " & VeltaLiaGlobals.Current.VersionNumber
		' StudioForm must already exist and have an icon when this box opens.
		Me.pbStudioIcon.Image = VeltaLiaGlobals.Current.StudioForm.Icon.ToBitmap
		VeltaLiaGlobals.SetFormIconToStudioIcon(Me)
	End Sub

	Private Sub lnkAldenor_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAldenor.LinkClicked
		Try
			Process.Start("http://www.vendor.example")
		Catch
			'do nothing if an exception occurs.
		End Try
	End Sub

	'this allow the user to display ini file using key combination of ctrl-alt-shift-I
	Private Sub frmAbout_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		' These combinations reach the form only because KeyPreview is True in the designer;
		' otherwise the focused child control takes the keys.
		If e.KeyCode = Keys.I AndAlso (e.Alt AndAlso e.Shift AndAlso e.Control) Then
			Try
				Process.Start(VeltaLiaGlobals.Current.IniFileName)
			Catch
				'Catch any exception so the user don't get surprised by the error.
			End Try
		ElseIf e.KeyCode = Keys.B AndAlso (e.Alt AndAlso e.Shift AndAlso e.Control) Then
			Using mForm As New VeltaLiaFormServerBackdoor
				Call mForm.Initialize()
				mForm.ShowDialog()
			End Using
		ElseIf (e.KeyCode = Keys.D Or e.KeyCode = Keys.T) AndAlso (e.Alt AndAlso e.Shift AndAlso e.Control) Then
			' The file is written outside the Try, so a save failure propagates; only a failure to
			' open it is ignored.
			Dim mFileName As String = VeltaLiaGlobals.Current.TempFileGetName("DiagnosticMessages", ".txt")
			VeltaLiaGlobals.Current.DiagnosticMessagesSaveToFile(mFileName)
			Try
				Process.Start(mFileName)
			Catch
				'Do nothing if exception occurs when opening the list of diagnostic messages.
			End Try
		End If
	End Sub

	'This opens up the ini file on a right-button double click
	Private Sub frmAbout_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
		If e.Clicks = 2 AndAlso e.Button = System.Windows.Forms.MouseButtons.Right Then
			Try
				Process.Start(VeltaLiaGlobals.Current.IniFileName)
			Catch ex As Exception
				'do nothing if exception is raised.
			End Try
		End If
	End Sub
End Class
