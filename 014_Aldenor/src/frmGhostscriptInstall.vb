' Downloads a Ghostscript installer into a temp folder and runs it, from either of two download
' sources. Initialize must set TempPath before a source button is clicked. The click disables both
' buttons, sets Installing and clears Abort, then the public InstallGhostscript downloads the file
' with DownloadCallback as its progress hook and runs the setup. An empty string means success;
' any other string is the error shown to the user.
Imports System.Diagnostics
Imports Aldenor.IO
Imports Aldenor.Net
Imports Aldenor.Types
Imports Aldenor.Services

Public Class frmGhostscriptInstall

#Region "Constructors"
	Public Sub New()
		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.

	End Sub
#End Region

#Region "Shared Members"
#End Region

#Region "Public Methods"
	Public Sub Initialize(ByVal strTempPath As String)
		Me.TempPath = strTempPath
	End Sub

#End Region

#Region "Private Members"
	''' <summary>
	''' Enables or disables the install buttons
	''' </summary>
	''' <param name="boolEnable"></param>
	''' <remarks></remarks>
	Private Sub EnableDisableInstallButtons(ByVal boolEnable As Boolean)
		btnDownloadFromGsWebSite.Enabled = boolEnable
		btnDownloadFromSwWebSite.Enabled = boolEnable
	End Sub

	Private Sub btnDownloadFromSwWebSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownloadFromSwWebSite.Click
		InstallGhostscript(Aldenor.SwGhostscript.GhostScriptDownloadFromSwtUrl, "www.ralvinix.example", TempPath)
	End Sub

	Private Sub btnDownloadFromGsWebSite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownloadFromGsWebSite.Click
		InstallGhostscript(Aldenor.SwGhostscript.GhostScriptDownloadFromGsUrl, Aldenor.SwGhostscript.GhostScriptDownloadFromGsUrl, TempPath)
	End Sub

	''' <summary>
	''' Installs Ghostscript
	''' </summary>
	''' <param name="strUrl">Url to use</param>
	''' <param name="strUrlDisplay">Display of website</param>
	''' <returns>Empty on success, otherwise error message</returns>
	Private Function InstallGhostscript(ByVal strUrl As String, ByVal strUrlDisplay As String, ByVal strTempPath As String) As String
		EnableDisableInstallButtons(False)
		Me.Installing = True
		Me.Abort = False
		Me.txtOutput.Clear()
		Me.txtOutput.AppendText("Downloading Ghostscript 8.64 from " & strUrlDisplay & "..." & vbNewLine)

		Dim gs As New Aldenor.SwGhostscript

		Dim strError As String = InstallGhostscript(txtStatus, strUrl, strTempPath)
		If strError <> String.Empty Then
		End If

		EnableDisableInstallButtons(True)
		Me.Installing = False
		' On success the form closes; on failure the message goes to the output box and a dialog,
		' with the buttons already re-enabled for a retry.
		If strError <> String.Empty Then
			strError = "Unable to install Ghostscript: " & strError
			Me.txtOutput.AppendText(strError & vbNewLine)
			Windows.Forms.MessageBox.Show(strError, "Unable to Install Ghostscript", MessageBoxButtons.OK, MessageBoxIcon.Error)
		Else
			Windows.Forms.MessageBox.Show("Ghostscript has been installed", "Ghostscript Installed", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Me.Close()
		End If

		Return strError
	End Function

	Public Function InstallGhostscript(ByVal txtStatus As TextBox, ByVal strUrl As String, ByVal strTempPath As String) As String
		Dim strError As String = String.Empty

		' Download setup
		Dim strFilename As String = SwFile.FileSpecWithTrailingSlash(strTempPath) & "gs864w32.exe"
		strError = SwNet.DownloadBinaryFile(strUrl, strFilename, AddressOf DownloadCallback, Nothing)
		' The installer runs only when the download returns an empty string.
		If strError = String.Empty Then
			' Run setup
			Me.btnCancel.Enabled = False
			Try
				Using p As Process = Process.Start(strFilename)
					If p IsNot Nothing Then
						p.WaitForExit()
						' An exit code of 1 gives "Ghostscript installer exited with code 1"; a
						' Nothing result from Start leaves strError empty, which counts as
						' success.
						If p.ExitCode <> 0 Then
							strError = "Ghostscript installer exited with code " & p.ExitCode.ToString()
						End If
					End If
				End Using
			Catch ex As Exception
				strError = "Unable to run Ghostscript installer: " & ex.Message
				Exit Try
			End Try
			Me.btnCancel.Enabled = True
		End If

		Me.btnCancel.Enabled = True
		Return strError
	End Function

	Private Property Abort As Boolean
	Private Property Installing As Boolean
	Private Property TempPath As String = String.Empty

	Public Function DownloadCallback(ByVal intBytesRead As Integer) As String
		' Shows the bytes read against a fixed size estimate, and DoEvents lets a Cancel click be
		' handled between progress reports.
		Me.txtStatus.Text = "Downloaded " & SwString.StrFormatByteCount(intBytesRead) & " (of approximately 12.3 MB)"
		Application.DoEvents()
		If Me.Abort Then
			Return "Download Canceled by User"
		End If
		Return String.Empty
	End Function

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Abort = True
		' While an install runs, Cancel only sets Abort, which DownloadCallback turns into its
		' cancel message; otherwise the form closes at once.
		If Installing = False Then
			Me.Close()
		End If
	End Sub
#End Region

End Class
