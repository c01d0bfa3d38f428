' Opens a draft email on screen for the user to review instead of sending it. The public methods
' start Outlook through COM interop, fill in recipients, subject, body and attachments, then call
' Display. If any Outlook step throws, the five-argument CreateEmailMessage falls back to
' launching a mailto URI through the shell. Errors are not thrown to callers: each method clears
' strError on entry and puts exception messages there, so callers test it for an empty string.
' Attachment paths that SwFile.FileExists rejects are skipped without any error.
Imports System.Text.RegularExpressions
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Aldenor.IO

Public Class SwEmail

	''' <summary>
	''' Passes an empty recipient, subject and body, so only the attachments get filled in.
	''' </summary>
	Public Shared Sub CreateEmailMessage(listFiles As List(Of String), ByRef strError As String)
		CreateEmailMessage(String.Empty, String.Empty, String.Empty, listFiles, strError)
	End Sub
	Public Shared Sub CreateEmailMessage(strToEmailAddress As String, strSubject As String, strBody As String, listFiles As List(Of String), ByRef strError As String)
		strError = String.Empty
		Try
			Dim objApplication As New Outlook.Application
			Dim objMailItem As Outlook.MailItem
			objMailItem = objApplication.CreateItem(Outlook.OlItemType.olMailItem)
			objMailItem.To = strToEmailAddress
			objMailItem.Subject = strSubject
			objMailItem.Body = strBody
			For Each strAttachment In listFiles
				If Not SwFile.FileExists(strAttachment) Then
					Continue For
				End If
				objMailItem.Attachments.Add(strAttachment)
			Next
			objMailItem.Display()
			Exit Sub
		Catch exOutlook As Exception
			' Builds mailto:address?subject=..&body=..&attachment=.. and adds each & only after an
			' earlier part exists. The ? is added only when at least one part exists. For example,
			' a subject of "Hi there" alone gives mailto:x?subject=Hi%20there.
			Try
				Dim strParams As String = String.Empty
				If strSubject <> String.Empty Then
					If strParams <> String.Empty Then strParams &= "&"
					strParams &= "subject=" & Uri.EscapeDataString(strSubject)
				End If
				If strBody <> String.Empty Then
					If strParams <> String.Empty Then strParams &= "&"
					strParams &= "body=" & Uri.EscapeDataString(strBody)
				End If
				Dim strAttachments As String = String.Empty
				For Each strAttachment In listFiles
					If Not SwFile.FileExists(strAttachment) Then
						Continue For
					End If
					If strAttachments <> String.Empty Then strAttachments &= ","
					' Each path is wrapped in double quotes and the paths are separated by commas.
					' Unlike the subject and body, the paths are not percent-escaped.
					strAttachments &= """" & strAttachment & """"
				Next
				If strAttachments <> String.Empty Then
					If strParams <> String.Empty Then strParams &= "&"
					strParams &= "attachment=" & strAttachments
				End If
				If strParams <> String.Empty Then strParams = "?" & strParams
				Process.Start("mailto:" & strToEmailAddress & strParams)
			Catch exMailTo As Exception
				' Both messages are kept, so the caller sees why the Outlook attempt and the
				' mailto launch each failed.
				strError = exOutlook.Message & vbNewLine & exMailTo.Message
				Exit Sub
			End Try
		End Try
	End Sub
	Private Shared Sub CreateEmailOutlook(strToEmailAddress As String, strSubject As String, strBody As String, listFiles As List(Of String), ByRef strError As String)
		strError = String.Empty
		Try
			Dim objApplication As New Outlook.Application
			Dim objMailItem As Outlook.MailItem
			objMailItem = objApplication.CreateItem(Outlook.OlItemType.olMailItem)
			objMailItem.To = strToEmailAddress
			objMailItem.Subject = strSubject
			objMailItem.Body = strBody
			For Each strAttachment In listFiles
				If Not SwFile.FileExists(strAttachment) Then
					Continue For
				End If
				objMailItem.Attachments.Add(strAttachment)
			Next
			objMailItem.Display()
			Exit Sub
		Catch ex As Exception
			strError = ex.Message
			Exit Sub
		End Try
	End Sub
	Private Shared Sub CreateEmailLotusNotes(strToEmailAddress As String, strSubject As String, strBody As String, listFiles As List(Of String), ByRef strError As String)

	End Sub
	Private Shared Sub CreateEmailMailTo(strToEmailAddress As String, strSubject As String, strBody As String, listFiles As List(Of String), ByRef strError As String)
		strError = String.Empty
		Try
			Dim strParams As String = String.Empty
			If strSubject <> String.Empty Then
				If strParams <> String.Empty Then strParams &= "&"
				' Unlike the fallback in CreateEmailMessage, the subject and body are appended
				' here without Uri.EscapeDataString.
				strParams &= "subject=" & strSubject
			End If
			If strBody <> String.Empty Then
				If strParams <> String.Empty Then strParams &= "&"
				strParams &= "body=" & strBody
			End If
			Dim strAttachments As String = String.Empty
			For Each strAttachment In listFiles
				If Not SwFile.FileExists(strAttachment) Then
					Continue For
				End If
				If strAttachments <> String.Empty Then strAttachments &= ","
				strAttachments &= """" & strAttachment & """"
			Next
			If strAttachments <> String.Empty Then
				If strParams <> String.Empty Then strParams &= "&"
				strParams &= "attachment=" & strAttachments
			End If
			If strParams <> String.Empty Then strParams = "?" & strParams
			Process.Start("mailto:" & strToEmailAddress & strParams)
		Catch ex As Exception
			strError = ex.Message
			Exit Sub
		End Try
	End Sub
	Public Shared Sub CreateEmail(
		enumTo As IEnumerable(Of String),
		strSubject As String,
		strBody As String,
		enumAttachments As IEnumerable(Of String),
		ByRef strError As String,
		Optional enumCC As IEnumerable(Of String) = Nothing,
		Optional boolHtml As Boolean = False,
		Optional dictTemplate As Dictionary(Of String, Object) = Nothing
	)
		strError = String.Empty
		Try
			Dim objApplication As New Outlook.Application
			Dim objMailItem As Outlook.MailItem = objApplication.CreateItem(Outlook.OlItemType.olMailItem)
			' Recipients are joined with semicolons. A null enumTo makes String.Join throw, and
			' that message ends up in strError. A null enumCC becomes an empty array, so CC is set
			' to an empty string.
			objMailItem.To = $"{String.Join(";", enumTo)}"
			objMailItem.CC = $"{String.Join(";", If(enumCC, New String() {}))}"
			objMailItem.Subject = strSubject

			' For each key K, every literal {{K}} in the body is replaced with the value's
			' ToString, or with an empty string when the value is Nothing. Regex.Escape lets keys
			' contain regex characters. For example, key "Name" with value "Ann" turns "Hi
			' {{Name}}" into "Hi Ann". Keys are applied one after another, so a value that
			' contains {{Other}} can still be replaced by a key handled later.
			If dictTemplate IsNot Nothing Then
				For Each strTemplate In dictTemplate.Keys
					Dim regexTemplate As New Regex(
						$"\{{\{{{Regex.Escape(strTemplate)}\}}\}}",
						RegexOptions.Multiline
					)
					strBody = regexTemplate.Replace(strBody, Function(m As Match) If(dictTemplate(strTemplate)?.ToString(), String.Empty))
				Next
			End If

			' boolHtml decides whether the text goes to the plain Body or to HTMLBody.
			If Not boolHtml Then
				objMailItem.Body = strBody
			Else
				objMailItem.HTMLBody = strBody
			End If

			For Each strAttachment In enumAttachments.Where(Function(s) SwFile.FileExists(s))
				objMailItem.Attachments.Add(strAttachment)
			Next
			objMailItem.Display()
		Catch ex As Exception
			strError = ex.Message
		End Try
	End Sub
End Class
