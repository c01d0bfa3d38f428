' Builds System.Net.Mail messages from semicolon-separated address strings plus either attachment
' file paths or in-memory attachment data, sends them through SmtpClient and checks address
' syntax. Failures come back as strings instead of exceptions. The string form of SendMail calls
' CreateMailMessage, passes the result to the message form of SendMail, and then disposes it.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Net.Mail

Imports Aldenor.IO

Namespace Aldenor.Net
Public Class SwMail

    Public Shared Function CreateMailMessage(strFrom As String, strTo As String, strCc As String, strSubject As String, strBody As String, boolIsBodyHtml As Boolean, strAttachmentFiles As String(), Optional ByRef strError As String = "") As MailMessage
        Dim objMailMessage As MailMessage = Nothing
        Try
            objMailMessage = New MailMessage
            objMailMessage.From = New MailAddress(strFrom)

            For Each strEmailAddress As String In strTo.Split(";"c)
                If strEmailAddress <> String.Empty Then
                    objMailMessage.[To].Add(strEmailAddress.Trim)
                End If
            Next

            ' Only Cc is checked for blank text; an empty To string yields a message with no To
            ' recipients.
            If strCc.Trim <> String.Empty Then
                For Each strEmailAddress As String In strCc.Split(";"c)
                    If strEmailAddress <> String.Empty Then
                        objMailMessage.CC.Add(strEmailAddress.Trim)
                    End If
                Next
            End If

            objMailMessage.Subject = strSubject
            objMailMessage.Body = strBody
            objMailMessage.IsBodyHtml = boolIsBodyHtml

            'Attachments
            If strAttachmentFiles IsNot Nothing Then
                For Each strFilePath As String In strAttachmentFiles
                    If SwFile.FileExists(strFilePath) Then
                        objMailMessage.Attachments.Add(New System.Net.Mail.Attachment(strFilePath))
                    End If
                Next
            End If

            Return objMailMessage

        Catch ex As Exception
            strError = ex.Message
            If objMailMessage IsNot Nothing Then objMailMessage.Dispose()
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds a Bcc list, which may be Nothing or blank, and takes in-memory attachments. Entries
    ''' with empty FileData are skipped, and each other entry is attached from a MemoryStream over
    ''' its bytes under its FileName.
    ''' </summary>
    Public Shared Function CreateMailMessage(strFrom As String, strTo As String, strCc As String, strBcc As String, strSubject As String, strBody As String, boolIsBodyHtml As Boolean, listAttachments As SwEmailAttachmentList, Optional ByRef strError As String = "") As MailMessage
        Try
            Dim objMailMessage As New MailMessage
            objMailMessage.From = New MailAddress(strFrom)

            For Each strEmailAddress As String In strTo.Split(";"c)
                If strEmailAddress <> String.Empty Then objMailMessage.[To].Add(strEmailAddress.Trim)
            Next

            If strCc.Trim <> String.Empty Then
                For Each strEmailAddress As String In strCc.Split(";"c)
                    If strEmailAddress <> String.Empty Then objMailMessage.CC.Add(strEmailAddress.Trim)
                Next
            End If

            If strBcc IsNot Nothing AndAlso strBcc.Trim <> String.Empty Then
                For Each strEmailAddress As String In strBcc.Split(";"c)
                    If strEmailAddress <> String.Empty Then objMailMessage.Bcc.Add(strEmailAddress.Trim)
                Next
            End If

            objMailMessage.Subject = strSubject
            objMailMessage.Body = strBody
            objMailMessage.IsBodyHtml = boolIsBodyHtml

            'Attachments
            If listAttachments.Count > 0 Then
                For Each Attachment As SwEmailAttachment In listAttachments.Where(Function(att) att.FileData.Length > 0)
                    objMailMessage.Attachments.Add(New System.Net.Mail.Attachment(New System.IO.MemoryStream(Attachment.FileData), Attachment.FileName))
                Next
            End If

            Return objMailMessage

        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds, sends and then disposes the message. Returns the creation error or the send result,
    ''' where an empty string means sent or nothing to send.
    ''' </summary>
    Public Shared Function SendMail(strFrom As String, strTo As String, strCc As String, strSubject As String, strBody As String, boolIsBodyHtml As Boolean, strAttachmentFiles As String(), Optional strSmtpHostUrl As String = "") As String
        Dim strError As String = String.Empty
        Dim msg As MailMessage = CreateMailMessage(strFrom, strTo, strCc, strSubject, strBody, boolIsBodyHtml, strAttachmentFiles, strError)
        If msg Is Nothing Then Return strError

        Dim strResult = SendMail(msg, strSmtpHostUrl)
        msg.Dispose()
        Return strResult
    End Function

    ''' <summary>
    ''' Sends a message the caller owns and does not dispose it. A message with no To recipients is
    ''' not sent and returns an empty string. With no host given, SmtpClient uses its default
    ''' settings, such as the application's mail configuration.
    ''' </summary>
    Public Shared Function SendMail(msg As MailMessage, Optional strSmtpHostUrl As String = "") As String
        Dim strError As String = String.Empty

        Try
            If msg Is Nothing Then Return "Mail Message is nothing"
            If msg.[To].Count = 0 Then Return String.Empty

            Using objSmtpClient As New SmtpClient
                If strSmtpHostUrl <> String.Empty Then
                    objSmtpClient.Host = strSmtpHostUrl
                End If
                objSmtpClient.Send(msg)
            End Using

        Catch ex As Exception
            strError = ex.Message
        End Try

        Return strError
    End Function

    Public Shared Function IsEmailAddressValid(strEmailAddress As String, boolIsSemiColonSeparatedList As Boolean) As Boolean
        Dim emailAddresses As New List(Of String)

        If boolIsSemiColonSeparatedList = True Then
            Dim arrAdd As String() = strEmailAddress.Split(";"c)
            emailAddresses.AddRange(arrAdd)
        Else
            emailAddresses.Add(strEmailAddress)
        End If

        For Each email As String In emailAddresses
            Try
                Dim emailChecked = New System.Net.Mail.MailAddress(email)
            Catch
                Return False
            End Try
        Next
        Return True
    End Function

End Class
End Namespace
