' Stand-in for the EML reader's RFC2045.MailReader: parses a MIME message (.eml) with MimeKit.
Imports System.IO
Imports System.Net.Mail
Imports MimeKit

Namespace RFC2045

    Public Interface IAttachment
        ReadOnly Property Name As String
        ReadOnly Property Data As Byte()
    End Interface

    Public Interface IMimeMailMessage
        ReadOnly Property From As MailAddress
        ReadOnly Property [To] As MailAddressCollection
        ReadOnly Property CarbonCopy As MailAddressCollection
        ReadOnly Property BlindCarbonCopy As MailAddressCollection
        ReadOnly Property XReceivers As MailAddressCollection
        ReadOnly Property Subject As String
        ReadOnly Property TextMessage As String
        ReadOnly Property ReceivedDate As DateTime
        ''' <summary>Text of each text part, by its content type ("text/plain", "text/html").</summary>
        ReadOnly Property Body As Dictionary(Of String, String)
        ReadOnly Property Attachments As List(Of IAttachment)
    End Interface

    Public Class MailReader
        ''' <summary>Reads the message up to the end of the stream, or up to where endCriteria says it ends.</summary>
        Public Function ReadMimeMessage(ByVal stream As Stream, ByVal endCriteria As IEndCriteriaStrategy) As IMimeMailMessage
            Dim latin1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)
            Dim reader As New StreamReader(stream, latin1)
            Dim data(4095) As Char
            Dim intCount As Integer = 0
            Dim intChar As Integer = reader.Read()
            While intChar >= 0
                If intCount = data.Length Then ReDim Preserve data(data.Length * 2 - 1)
                data(intCount) = ChrW(intChar)
                intCount += 1
                If endCriteria IsNot Nothing AndAlso endCriteria.IsEndReached(data, intCount - 1) Then Exit While
                intChar = reader.Read()
            End While
            Dim bytes As Byte() = latin1.GetBytes(data, 0, intCount)
            Return New MimeMailMessage(MimeMessage.Load(New MemoryStream(bytes)))
        End Function
    End Class

    Friend Class MimeMailMessage
        Implements IMimeMailMessage

        Private ReadOnly mvarMessage As MimeMessage

        Friend Sub New(ByVal message As MimeMessage)
            mvarMessage = message
            For Each part As TextPart In message.BodyParts.OfType(Of TextPart)()
                If Not part.IsAttachment AndAlso Not Body.ContainsKey(part.ContentType.MimeType.ToLower) Then Body.Add(part.ContentType.MimeType.ToLower, part.Text)
            Next
            For Each part As MimePart In message.Attachments.OfType(Of MimePart)()
                Attachments.Add(New Attachment(part))
            Next
        End Sub

        Private Shared Function ToCollection(ByVal list As InternetAddressList) As MailAddressCollection
            Dim result As New MailAddressCollection()
            For Each mailbox As MailboxAddress In list.Mailboxes
                result.Add(New MailAddress(mailbox.Address, mailbox.Name))
            Next
            Return result
        End Function

        Public ReadOnly Property From As MailAddress Implements IMimeMailMessage.From
            Get
                Dim mailbox As MailboxAddress = mvarMessage.From.Mailboxes.FirstOrDefault()
                Return If(mailbox Is Nothing, Nothing, New MailAddress(mailbox.Address, mailbox.Name))
            End Get
        End Property

        Public ReadOnly Property [To] As MailAddressCollection Implements IMimeMailMessage.To
            Get
                Return ToCollection(mvarMessage.To)
            End Get
        End Property

        Public ReadOnly Property CarbonCopy As MailAddressCollection Implements IMimeMailMessage.CarbonCopy
            Get
                Return ToCollection(mvarMessage.Cc)
            End Get
        End Property

        Public ReadOnly Property BlindCarbonCopy As MailAddressCollection Implements IMimeMailMessage.BlindCarbonCopy
            Get
                Return ToCollection(mvarMessage.Bcc)
            End Get
        End Property

        Public ReadOnly Property XReceivers As MailAddressCollection Implements IMimeMailMessage.XReceivers
            Get
                Dim list As New InternetAddressList()
                For Each header As Header In mvarMessage.Headers.Where(Function(h) String.Equals(h.Field, "X-Receiver", StringComparison.OrdinalIgnoreCase))
                    list.AddRange(InternetAddressList.Parse(header.Value))
                Next
                Return ToCollection(list)
            End Get
        End Property

        Public ReadOnly Property Subject As String Implements IMimeMailMessage.Subject
            Get
                Return If(mvarMessage.Subject, String.Empty)
            End Get
        End Property

        Public ReadOnly Property TextMessage As String Implements IMimeMailMessage.TextMessage
            Get
                Return If(mvarMessage.TextBody, String.Empty)
            End Get
        End Property

        Public ReadOnly Property ReceivedDate As DateTime Implements IMimeMailMessage.ReceivedDate
            Get
                Return mvarMessage.Date.LocalDateTime
            End Get
        End Property

        Public ReadOnly Property Body As New Dictionary(Of String, String) Implements IMimeMailMessage.Body

        Public ReadOnly Property Attachments As New List(Of IAttachment) Implements IMimeMailMessage.Attachments
    End Class

    Friend Class Attachment
        Implements IAttachment

        Friend Sub New(ByVal part As MimePart)
            Name = If(part.FileName, String.Empty)
            Using ms As New MemoryStream()
                part.Content.DecodeTo(ms)
                Data = ms.ToArray()
            End Using
        End Sub

        Public ReadOnly Property Name As String Implements IAttachment.Name
        Public ReadOnly Property Data As Byte() Implements IAttachment.Data
    End Class
End Namespace
