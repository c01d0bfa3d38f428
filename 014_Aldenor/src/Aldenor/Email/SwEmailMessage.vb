' Loads an email from a .msg compound file, an .eml MIME file or an XML element into one set of
' string properties, and writes part of it back to XML. LoadFromMsg pulls each field through the
' recursive FindValue, which matches storage element names against a code, fills Attachments as a
' side effect and turns raw stream bytes into text with FormatData. LoadFromEml maps a parsed MIME
' message instead, and SwEmailEmlEndOfLineStrategy tells the reader where input ends. Both loaders
' record the file path and set an initialized flag, which the HtmlBody getter checks before
' loading lazily.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports Aldenor.Data
Imports Aldenor.Email
Imports Aldenor.Email.MsgLib
Imports Aldenor.Types
Imports Aldenor.Xml

Namespace Aldenor.Email
Public Class SwEmailMessage
    Const ReceivedDateDataCode As String = "_007D"
    Const RecipientNode As String = "_recip"
    Const ToAddressCode As String = "_39FE"
    Const CcAddressCode As String = "_0E03"
    Const BccAddressCode As String = "_0E02"
    Const SenderNameCode As String = "_0042"
    Const SenderEmailCode As String = "_0065"
    Const SubjectCode As String = "_0037"
    Const BodyCode As String = "_1000"

    Const AttachmentNode As String = "_attach"
    Const AttachmentFileName As String = "_3707"
    Const AttachmentFileName2 As String = "_3704"
    Const AttachmentData As String = "_3701"
    Const AttachmentFileType As String = "_3703"

    Public Property ReceivedDate As DateTime
    Public Property ToAddress As String = String.Empty
    Public Property CC As String = String.Empty
    Public Property BCC As String = String.Empty
    Public Property XReceiver As String = String.Empty
    Public Property FromName As String = String.Empty
    Public Property FromAddress As String = String.Empty
    Public Property Subject As String = String.Empty
    Public Property TextBody As String = String.Empty
    ''' <summary>
    ''' Set only at the end of a completed load, so HtmlBody keeps trying to load from EmailFilePath
    ''' until one completes.
    ''' </summary>
    Dim mvarHtmlBody As String = String.Empty
    Dim mvarMessageInitialized As Boolean = False
    Public Property EmailFilePath As String = String.Empty
    Public Property Attachments As SwEmailAttachmentList = New SwEmailAttachmentList

    Public Property HtmlBody As String
        Get
            ' Lazy load on first access when only EmailFilePath was set. Extensions other than
            ' .msg and .eml are ignored, and .msg error text is discarded.
            If Not mvarMessageInitialized AndAlso EmailFilePath <> String.Empty Then
                Dim objFileInfo As FileInfo = New FileInfo(EmailFilePath)
                If objFileInfo.Extension.ToLower = ".msg" Then
                    LoadFromMsg(EmailFilePath, String.Empty)
                ElseIf objFileInfo.Extension.ToLower = ".eml" Then
                    LoadFromEml(EmailFilePath)
                End If
            End If
            ' LoadFromMsg never sets the HTML field, so .msg messages get the converted text body
            ' unless a caller assigns HtmlBody.
            If mvarHtmlBody = String.Empty Then Return FormatHtml(TextBody) Else Return mvarHtmlBody
        End Get
        Set(value As String)
            mvarHtmlBody = value
        End Set
    End Property

    ''' <summary>
    ''' Dispatches on the extension, ignoring case; any other extension returns an empty message and
    ''' leaves strError untouched.
    ''' </summary>
    Public Shared Function LoadEmail(ByVal strFile As String, Optional ByRef strError As String = "") As SwEmailMessage
        Dim objEmail As SwEmailMessage = New SwEmailMessage
        Dim objFileInfo As FileInfo = New FileInfo(strFile)
        If objFileInfo.Extension.ToLower = ".msg" Then
            objEmail.LoadFromMsg(strFile, strError)
        ElseIf objFileInfo.Extension.ToLower = ".eml" Then
            objEmail.LoadFromEml(strFile)
        End If
        Return objEmail
    End Function

    Public Shared Function LoadEmail(ByVal xmlEmailNode As XmlElement) As SwEmailMessage
        Dim objEmail As SwEmailMessage = New SwEmailMessage
        objEmail.LoadFromXml(xmlEmailNode)
        Return objEmail
    End Function

    ''' <summary>
    ''' Only CRLF pairs become &lt;br&gt;; e.g. "a" &amp; vbCrLf &amp; "b" gives "a&lt;br&gt;b",
    ''' while a lone LF stays as it is.
    ''' </summary>
    Public Function FormatHtml(ByVal strText As String) As String
        If strText Is Nothing OrElse strText = String.Empty Then Return String.Empty
        Dim strReplace As String = vbCrLf
        Return strText.Replace(strReplace, "<br>")
    End Function

    Public Function ToHtml() As String
        Return String.Empty
    End Function

    Public Function GetAllRecipents(ByVal boolUseXReceiver As Boolean) As IEnumerable(Of String)
        Dim objAddresses() As String = Nothing
        If boolUseXReceiver Then
            objAddresses = XReceiver.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        Else
            objAddresses = (ToAddress & SwIif(CC <> String.Empty, ";" & CC, String.Empty) & SwIif(BCC <> String.Empty, ";" & BCC, String.Empty)).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
        End If
        Return objAddresses.Select(Function(str) str.Trim).Distinct(StringComparer.CurrentCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' If the compound file cannot be opened, the message goes to strError and no field changes.
    ''' Errors while reading fields propagate, but the storage is still disposed.
    ''' </summary>
    Public Sub LoadFromMsg(ByVal strMsgFile As String, ByRef strError As String)
        EmailFilePath = strMsgFile
        Dim objFileInfo As FileInfo = New FileInfo(strMsgFile)
        If objFileInfo.Extension.ToLower = ".msg" Then
            Dim objStorage As MsgLib.Storage
            Try
                objStorage = New MsgLib.Storage(strMsgFile)
            Catch ex As Exception
                strError = ex.Message
                Exit Sub
            End Try
            Dim objElements As MsgLib.Storage.StorageElementsCollection = objStorage.Elements
            Try
                FromName = FindValue(objStorage, objElements, SenderNameCode)
                Dim strAddress As String = FindValue(objStorage, objElements, SenderEmailCode)
                If SwString.ValidateEmail(strAddress) Then FromAddress = strAddress Else FromAddress = ""
                Try
                    ' The date is taken from the text after "Date: " up to the next CRLF. Any
                    ' failure is swallowed and leaves ReceivedDate as it was.
                    Dim strTime As String = FindValue(objStorage, objElements, ReceivedDateDataCode)
                    Dim strDateTime As String = SwString.StrLeftBeforeString(SwString.StrRightAfterString(strTime, "Date: ", ""), vbCrLf, "")
                    ReceivedDate = SwDate.Parse(strDateTime, False)
                Catch ex As Exception

                End Try

                ' RecipientNode names a storage, so FindValue returns the _39FE value of the first
                ' recipient storage found; CC and BCC are read as plain streams.
                ToAddress = FindValue(objStorage, objElements, RecipientNode)
                CC = FindValue(objStorage, objElements, CcAddressCode)
                BCC = FindValue(objStorage, objElements, BccAddressCode)
                Subject = FindValue(objStorage, objElements, SubjectCode)
                TextBody = FindValue(objStorage, objElements, BodyCode)
                ' Called for its side effect: each matching attachment storage is added to
                ' Attachments.
                Dim strAttach As String = FindValue(objStorage, objElements, AttachmentNode)
                mvarMessageInitialized = True

            Finally
                objStorage.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scans every element whose name contains strCode, so a later stream match overwrites an
    ''' earlier one, and no match gives an empty string. Storage matches are handled only for the
    ''' attachment and recipient codes, which recurse into the sub-storage with child codes. When
    ''' byteData is passed non-Nothing, it receives the raw stream bytes.
    ''' </summary>
    Private Function FindValue(ByVal stgStorage As Storage, ByVal elements As MsgLib.Storage.StorageElementsCollection, ByVal strCode As String, Optional ByRef byteData As Byte() = Nothing) As String
        Dim objStat As StatStg
        Dim strReturn As String = String.Empty
        For Each objStat In elements
            If objStat.Name.Contains(strCode) Then
                If objStat.Type = StatStg.ElementType.Storage Then
                    If strCode = AttachmentNode Then
                        Dim objStorage As Storage = stgStorage.OpenStorage(objStat.Name)
                        Dim attachment As SwEmailAttachment = New SwEmailAttachment
                        Dim objEncoder As Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                        attachment.FileName = FindValue(objStorage, objStorage.Elements, AttachmentFileName)
                        If attachment.FileName = String.Empty Then attachment.FileName = FindValue(objStorage, objStorage.Elements, AttachmentFileName2)

                        ' An empty array rather than Nothing, so FindValue sees byteData as
                        ' requested and copies the raw attachment bytes back through the ByRef
                        ' parameter.
                        ReDim attachment.FileData(-1)
                        FindValue(objStorage, objStorage.Elements, AttachmentData, attachment.FileData)
                        attachment.FileType = FindValue(objStorage, objStorage.Elements, AttachmentFileType)

                        Attachments.Add(attachment)
                        objStorage.Dispose()
                    ElseIf strCode = RecipientNode Then
                        Dim objStorage As Storage = stgStorage.OpenStorage(objStat.Name)
                        Try
                            ' Returning inside the loop means only the first matching recipient
                            ' storage counts.
                            Return FindValue(objStorage, objStorage.Elements, ToAddressCode)
                        Finally
                            objStorage.Dispose()
                        End Try
                    End If

                End If
                If objStat.Type <> StatStg.ElementType.Storage Then
                    Dim ioStream As Stream = stgStorage.OpenStream(objStat.Name)
                    Try
                        Dim bytBuffer() As Byte
                        Using msData As MemoryStream = New MemoryStream
                            ioStream.CopyTo(msData)
                            bytBuffer = msData.ToArray()
                        End Using
                        If byteData IsNot Nothing Then byteData = bytBuffer
                        ' Grows the buffer by one zero byte, which FormatData skips.
                        ReDim Preserve bytBuffer(bytBuffer.Length)
                        strReturn = FormatData(bytBuffer)
                    Finally
                        ioStream.Close()
                    End Try

                End If
            End If
        Next
        Return strReturn
    End Function

    ''' <summary>
    ''' Treats each nonzero byte as one character, in rows of 16. UTF-16LE ASCII text therefore
    ''' collapses to its characters, e.g. 48 00 69 00 gives "Hi". Reading past the end in the last
    ''' row throws, is caught and ends that row, so lengths that are not a multiple of 16 still
    ''' convert.
    ''' </summary>
    Private Function FormatData(ByVal Data As Byte()) As String
        Dim intLine As Integer
        Dim intPos As Integer
        Dim sbReturn As StringBuilder = New StringBuilder

        For intLine = 0 To Data.Length - 1 Step 16
            Try
                For intPos = 0 To 15
                    If Data(intLine + intPos) = 0 Then Continue For
                    sbReturn.Append(Chr(Data(intLine + intPos)))
                Next
            Catch
            End Try
        Next
        Return sbReturn.ToString
    End Function

    Public Sub LoadFromEml(ByVal strEmailFile As String)
        EmailFilePath = strEmailFile
        Dim objFileInfo As FileInfo = New FileInfo(strEmailFile)
        If objFileInfo.Extension.ToLower = ".eml" Then
            ' The stream is closed in Finally as soon as parsing ends. A parse failure propagates
            ' after the close and leaves every field unchanged.
            Dim emlStream As Stream = New FileStream(strEmailFile, FileMode.Open, FileAccess.Read)
            Dim objMailReader As EmlLib.RFC2045.MailReader = New EmlLib.RFC2045.MailReader
            Dim MimeMessage As EmlLib.RFC2045.IMimeMailMessage = Nothing
            Try
                MimeMessage = objMailReader.ReadMimeMessage(emlStream, New SwEmailEmlEndOfLineStrategy)
            Finally
                emlStream.Close()
            End Try
            ToAddress = AddressCollectionToString(MimeMessage.To)
            CC = AddressCollectionToString(MimeMessage.CarbonCopy)
            BCC = AddressCollectionToString(MimeMessage.BlindCarbonCopy)
            XReceiver = AddressCollectionToString(MimeMessage.XReceivers)
            ' An empty display name falls back to the address.
            FromAddress = MimeMessage.From.Address
            FromName = MimeMessage.From.DisplayName
            If FromName = String.Empty Then FromName = FromAddress
            Subject = MimeMessage.Subject
            TextBody = MimeMessage.TextMessage
            ReceivedDate = MimeMessage.ReceivedDate
            ' Only the text/html part fills HtmlBody, with its CRLFs removed. Attachments copy
            ' just the name and the data.
            If MimeMessage.Body.ContainsKey("text/html") Then HtmlBody = MimeMessage.Body("text/html").Replace(vbCrLf, String.Empty)
            Dim objAttachment As SwEmailAttachment
            For Each attachment As EmlLib.RFC2045.IAttachment In MimeMessage.Attachments
                objAttachment = New SwEmailAttachment
                objAttachment.FileName = attachment.Name
                objAttachment.FileData = attachment.Data
                Attachments.Add(objAttachment)
            Next
            mvarMessageInitialized = True
        End If
    End Sub

    Private Function AddressCollectionToString(ByVal addresses As Global.System.Net.Mail.MailAddressCollection) As String
        If addresses Is Nothing Then Return String.Empty
        Dim strReturn As String = String.Empty
        For Each address As System.Net.Mail.MailAddress In addresses
            If strReturn <> String.Empty Then strReturn &= "; "
            strReturn &= address.Address
        Next
        Return strReturn
    End Function

    ''' <summary>
    ''' Reads back what SaveMessageToXml writes. The FromAddress element carries FromName in both
    ''' directions, so a round trip keeps the name.
    ''' </summary>
    Public Sub LoadFromXml(ByVal xmlEmailNode As XmlElement)
        ToAddress = SwXml.GetChildNodeText(xmlEmailNode, "ToAddress", "")
        FromName = SwXml.GetChildNodeText(xmlEmailNode, "FromAddress", "")
        Subject = SwXml.GetChildNodeText(xmlEmailNode, "Subject", "")
    End Sub


    ''' <summary>
    ''' Needs a root element named Emails and appends a new Email child on each call. Only the name,
    ''' recipients, sender name and subject are stored.
    ''' </summary>
    Public Sub SaveMessageToXml(ByVal xmlEmailsDoc As XmlDocument, ByVal strEmailName As String)
        Dim xmlEmailsNode As XmlElement = xmlEmailsDoc.SelectSingleNode("/Emails")
        Dim xmlCurrentEmail As XmlElement = SwXml.CreateChildElementNode(xmlEmailsNode, "Email")
        SwXml.SetAttributeValue(xmlCurrentEmail, "Name", strEmailName, True)
        SwXml.SetChildNodeText(xmlCurrentEmail, "ToAddress", ToAddress, True)
        SwXml.SetChildNodeText(xmlCurrentEmail, "FromAddress", FromName, True)
        SwXml.SetChildNodeText(xmlCurrentEmail, "Subject", Subject, True)
    End Sub

End Class

Public Class SwEmailEmlEndOfLineStrategy
    Implements EmlLib.IEndCriteriaStrategy
    '''<summary>
    ''' For text messages, the end of message is identified by CRLF.CRLF sequence.
    '''</summary>
    Public Function IsEndReached(ByVal data() As Char, ByVal size As Integer) As Boolean Implements EmlLib.IEndCriteriaStrategy.IsEndReached
        ' 13, 10 and 46 are CR, LF and '.'. This branch reads positions size-4 through size, so
        ' size must be below data.Length; it matches a buffer ending in CR LF . CR LF.
        If size >= 4 Then
            Dim int1 As Integer = Convert.ToInt32(data(size - 4))
            Dim int2 As Integer = Convert.ToInt32(data(size - 3))
            Dim int3 As Integer = Convert.ToInt32(data(size - 2))
            Dim int4 As Integer = Convert.ToInt32(data(size - 1))
            Dim int5 As Integer = Convert.ToInt32(data(size))
            If int1 = 13 AndAlso int2 = 10 AndAlso int3 = 46 AndAlso int4 = 13 AndAlso int5 = 10 Then Return True
        End If

        ' Also ends when the buffer begins with ". CR LF", i.e. a terminator line on its own;
        ' indices 0 to 2 are read.
        If size >= 2 Then
            Dim int2_1 As Integer = Convert.ToInt32(data(0))
            Dim int2_2 As Integer = Convert.ToInt32(data(1))
            Dim int2_3 As Integer = Convert.ToInt32(data(2))
            If int2_1 = 46 AndAlso int2_2 = 13 AndAlso int2_3 = 10 Then Return True
        End If

        Return False
    End Function
End Class
End Namespace
