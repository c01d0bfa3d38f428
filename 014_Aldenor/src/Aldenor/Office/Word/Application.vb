' Automates Microsoft Word through Office interop: it starts or reuses a Word instance, opens
' documents, changes visibility, reads the version and shuts Word down without saving. Failures go
' into a ByRef strError string instead of raising, and strError is left unchanged on success.
' OpenDocument may create the application and hands it back through its ByRef wordApp, which the
' caller later passes to Shutdown.
Imports Microsoft.Office.Interop



Namespace Aldenor.Office.Word

Public Class Application

#Region "Fields"

#End Region

#Region "Methods"

	Public Shared Sub KillAllDeadWordInstances()
		Dim aWord() As Diagnostics.Process

		Try
			' If the process list cannot be read, the method returns quietly and kills nothing.
			aWord = Diagnostics.Process.GetProcessesByName("WINWORD")
		Catch ex As Exception
			Return
		End Try

		If aWord IsNot Nothing Then
			For Each wrd In aWord
				Try
					' A WINWORD process with no main window handle counts as dead; each kill has
					' its own Try, so one failure does not stop the loop.
					If wrd.MainWindowHandle.ToInt32 = 0 Then
						wrd.Kill()
					End If
				Catch ex As Exception

				End Try
			Next
		End If

	End Sub

	Public Shared Function OpenDocument(strFileName As String, boolReadOnly As Boolean, boolDocVisible As Boolean, 
									 boolAddToRecentFiles As Boolean, ByRef strError As String, Optional ByRef wordApp As Microsoft.Office.Interop.Word.Application = Nothing, 
									  Optional boolAppInvisible As Boolean = False) As Microsoft.Office.Interop.Word.Document

		Dim wordDoc As Microsoft.Office.Interop.Word.Document = Nothing

		' A caller's instance is reused; a new one is written back through ByRef, so the caller
		' owns it and must shut it down.
		If wordApp Is Nothing Then
			Try
				wordApp = New Microsoft.Office.Interop.Word.Application
			Catch ex As Exception
				strError = "Unable to start Word: " & ex.Message
				GoTo EndFunc
			End Try
		End If

		' This can only hide Word; False leaves the current visibility alone.
		If boolAppInvisible Then
			wordApp.Visible = False
		End If


		Try
			wordDoc = wordApp.Documents.Open(strFileName, ReadOnly:=boolReadOnly, AddToRecentFiles:=boolAddToRecentFiles, Visible:=boolDocVisible)
		Catch ex As Exception
			strError = "Unable to open '" & strFileName & "': " & ex.Message
			GoTo EndFunc
		End Try


		' Reached only after a successful open, because both failures jump to EndFunc and return
		' Nothing with strError set.
		SwLateBinding.WordTurnReadingLayoutOff(wordDoc)

EndFunc:
		Return wordDoc
	End Function

	Public Shared Function StartApplication(ByRef strError As String) As Microsoft.Office.Interop.Word.Application

		Dim appWord As Microsoft.Office.Interop.Word.Application

		Try
			appWord = New Microsoft.Office.Interop.Word.Application
		Catch ex As Exception
			strError = ex.Message
			appWord = Nothing
		End Try

		Return appWord

	End Function

	Public Shared Sub Shutdown(ByRef wordApp As Microsoft.Office.Interop.Word.Application)
		If wordApp Is Nothing Then Exit Sub

		Try
			' Alerts are turned off so that closing and quitting never prompt.
			wordApp.DisplayAlerts = Microsoft.Office.Interop.Word.WdAlertLevel.wdAlertsNone
			For Each tmpDoc As Microsoft.Office.Interop.Word.Document In wordApp.Documents
				tmpDoc.Close(SaveChanges:=Microsoft.Office.Interop.Word.WdSaveOptions.wdDoNotSaveChanges)
			Next
			wordApp.Quit(SaveChanges:=Microsoft.Office.Interop.Word.WdSaveOptions.wdDoNotSaveChanges)
			System.Runtime.InteropServices.Marshal.FinalReleaseComObject(wordApp)
		Catch ex As Exception

		End Try

		' Runs even when a step above throws, so the caller's reference is always cleared.
		wordApp = Nothing

	End Sub

	Public Shared Sub Shutdown(ByRef wordDoc As Microsoft.Office.Interop.Word.Document)
		If wordDoc Is Nothing Then Exit Sub
		Dim wordApp As Microsoft.Office.Interop.Word.Application
		Try
			' This closes every document of the owning application, not just wordDoc.
			wordApp = wordDoc.Application
			Shutdown(wordApp)
		Catch ex As Exception

		End Try


		wordDoc = Nothing
	End Sub

	Public Shared Sub SetVisible(ByRef wordApp As Microsoft.Office.Interop.Word.Application, boolVisible As Boolean, ByRef strError As String)

		If wordApp Is Nothing Then
			Exit Sub
		End If

		Try
			wordApp.Visible = boolVisible
		Catch ex As Exception
			strError = ex.Message
		End Try

	End Sub

#End Region

#Region "Public Functions"

	Public Shared Function DetermineInstalledVersion(appWord As Microsoft.Office.Interop.Word.Application) As Double

		Try
			' Zero means no application or an unreadable version.
			If appWord Is Nothing Then Return 0

			Dim strVersion As String
			strVersion = appWord.Version
			Return Aldenor.Types.SwDouble.Parse(strVersion, 0, False)
		Catch ex As Exception
			Return 0
		End Try

	End Function

#End Region

End Class

End Namespace
