' Keeps an index of the email files attached to one graph node, and keeps that index in step with
' the server. The index is an XML file in the node's managed email folder. GetEmailList loads it
' on first use, and the methods that change entries write it back through SaveEmailList. The
' AddEmail overloads copy or save a message file into the folder and register it through
' CreateEmail, which hands out negative ids. The network methods match local and server entries by
' EmailId and use each entry's status to choose what to do: upload NewEmail entries, send and drop
' Deleted ones, and download Shadowed ones.
Imports System.Xml
Imports Microsoft.Office.Interop.Outlook
Imports Aldenor.Email
Imports Aldenor.IO.SwFile
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Server
Imports Aldenor.Types
Imports Aldenor.Xml.SwXml

Namespace Node.Communications
Public Class VeltaLiaEmailManager
    Implements IVeltaLiaNodeDataManager

    ''' <summary>
    ''' Names of the folder and the index file inside the node's managed area. GetEmailFolder and
    ''' GetEmailXmlFile combine them into paths.
    ''' </summary>
    Private Class ManagedFiles
        Public Const EmailFolder As String = "_~Email"
        Public Const EmailXmlFile As String = "_~Emails.xml"
    End Class

    ''' <summary>
    ''' The index is read from disk once. Later calls to GetEmailList return the list in memory,
    ''' even if the file changes afterwards. An index that exists but cannot be read is read again on
    ''' the next call, and until then SaveEmailList leaves it as it is.
    ''' </summary>
    Private mvarIsLoaded As Boolean = False
    Private mvarLoadFailed As Boolean = False

    ''' <summary>
    ''' Id for the next locally created email. It counts down from -1, so local ids are -1, -2, -3
    ''' and so on. It is written as the root EmailId attribute of the index, so the count carries on
    ''' after a reload instead of starting again at -1.
    ''' </summary>
    Private mvarCurrentEmailId As Int32 = -1

    Private mvarQtn As VeltaLiaGraphNode
    ''' <summary>
    ''' Created once in the constructor. This one instance is what GetEmailList returns and what
    ''' LoadFromXmlFile clears and refills, so callers holding it see later loads.
    ''' </summary>
    Private mvarEmailList As VeltaLiaEmailList

    Public Sub New(ByVal qtn As VeltaLiaGraphNode)
        mvarQtn = qtn
        mvarEmailList = New VeltaLiaEmailList
    End Sub


    Public Property QtNode() As VeltaLiaGraphNode
        Get
            Return mvarQtn
        End Get
        Set(ByVal Value As VeltaLiaGraphNode)
            mvarQtn = Value
        End Set
    End Property


    Private Sub ImportContacts()
        Dim oApp As New Microsoft.Office.Interop.Outlook.Application
        Dim oExplorer As Microsoft.Office.Interop.Outlook.Explorer
        oExplorer = oApp.ActiveExplorer
    End Sub

    Public Function GetEmailList() As VeltaLiaEmailList
        If Not mvarIsLoaded Then
            Dim strEmailXmlFile As String
            strEmailXmlFile = GetEmailXmlFile()
            ' A missing index counts as a successful load of an empty list. LoadFromXmlFile
            ' reports an error for a missing file, but FileExists is false, so the AndAlso makes
            ' mvarLoadFailed False. Only a file that exists but fails to parse leaves the flags
            ' unset, so the next call tries again.
            mvarLoadFailed = LoadFromXmlFile(strEmailXmlFile) <> String.Empty AndAlso FileExists(strEmailXmlFile)
            mvarIsLoaded = Not mvarLoadFailed
        End If
        Return mvarEmailList
    End Function


    Public Sub SaveEmailList()
        Dim strEmailXmlFile As String
        Dim strError As String = String.Empty

        ' The argument True makes the email folder exist even when the method then exits at the
        ' load-failure check.
        strEmailXmlFile = GetEmailXmlFile(True)
        If mvarLoadFailed Then Exit Sub

        ' SaveToXml's error string is kept here but is not returned to callers.
        strError = SaveToXml(strEmailXmlFile)
    End Sub

    Private Function SaveToXml(ByVal strXmlFile As String) As String

        Dim strError As String = String.Empty

        Dim oDoc As XmlDocument
        Dim oEmailsNode As XmlElement
        Dim oEmailNode As XmlElement

        oDoc = New XmlDocument
        oEmailsNode = oDoc.CreateElement("Emails")
        ' The root attribute stores the id counter, so ids handed out by CreateEmail and
        ' AssigneNegativeEmailId are not repeated after the index is read back.
        SetAttributeValue(oEmailsNode, "EmailId", mvarCurrentEmailId.ToString(), True)
        oDoc.AppendChild(oEmailsNode)
        For Each qtEmail As VeltaLiaEmailNode In mvarEmailList
            oEmailNode = oDoc.CreateElement("Email")
            ' The id is written by this manager rather than by the email node. LoadFromXmlFile
            ' reads it back from the same attribute before calling LoadFromXml.
            SetAttributeValue(oEmailNode, "EmailId", qtEmail.EmailId.Value.ToString, True)
            qtEmail.SaveToXml(oEmailNode)
            oEmailsNode.AppendChild(oEmailNode)
        Next
        ' The index is kept hidden. The hidden flag is cleared only for the write and set again
        ' straight after, so the file is hidden after every save.
        FileSetHidden(strXmlFile, False)
        oDoc.Save(strXmlFile)
        FileSetHidden(strXmlFile, True)

        Return strError
    End Function

    Private Function LoadFromXmlFile(ByVal strXmlFile As String) As String
        Dim strError As String = String.Empty
        Dim oDoc As XmlDocument
        Dim oIdNode As XmlNode
        Dim oEmailNodes As XmlNodeList
        Dim oEmailNode As XmlElement
        If FileExists(strXmlFile) Then
            ' The list is cleared only when the file exists. A missing file leaves the in-memory
            ' list as it was.
            mvarEmailList.Clear()
            oDoc = Load(strXmlFile, strError)
            If strError = String.Empty Then
                oIdNode = oDoc.SelectSingleNode("/Emails/@EmailId")
                If oIdNode IsNot Nothing Then
                    ' The attribute text is converted implicitly to Int32. When the attribute is
                    ' absent, the counter keeps its current value.
                    mvarCurrentEmailId = oIdNode.InnerText
                End If
                oEmailNodes = oDoc.SelectNodes("/Emails/Email")
                For Each oEmailNode In oEmailNodes
                    Dim intEmailId As Integer
                    ' An Email element without an EmailId attribute gets id 0.
                    intEmailId = GetAttributeInteger(oEmailNode, "EmailId", 0)
                    Dim qtEmail As New VeltaLiaEmailNode(Me)
                    qtEmail.EmailId.Value = intEmailId
                    qtEmail.LoadFromXml(oEmailNode, True)
                    mvarEmailList.Add(qtEmail)

                Next
            End If
        Else
            strError = "The task file does not exist"
        End If
        Return strError
    End Function

    Public Function AddEmail(ByVal strSourceEmailFP As String) As String
        Dim manFiles As VeltaLiaFileManager = mvarQtn.FileManager
        Dim strEmailFolder As String
        strEmailFolder = GetEmailFolder(True, True)
        Dim qtMessage As SwEmailMessage
        Dim qtEmail As VeltaLiaEmailNode
        Dim strError As String = String.Empty
        Dim strFileName As String
        Dim strDestinationFp As String
        ' The name comes from the source file, not from the subject. Unlike the other overloads,
        ' nothing here adds a numbered suffix, so a clash in the folder is left to FileCopy's
        ' result.
        strFileName = FileSpecFilePrefix(strSourceEmailFP)
        ' A name longer than 20 characters becomes its first 18 characters, a tilde and its last
        ' character, which is 20 in all. For example, "QuarterlyBudgetReviewNotes" (26 characters)
        ' becomes "QuarterlyBudgetRev~s".
        If strFileName.Length > 20 Then
            strFileName = strFileName.Substring(0, 18) + "~" + strFileName(strFileName.Length - 1)
        End If
        strDestinationFp = strEmailFolder + strFileName + "." + FileSpecFileExt(strSourceEmailFP)
        strError = FileCopy(strSourceEmailFP, strDestinationFp, False)
        If strError = String.Empty Then
            ' The entry is created only after the copy succeeds. CreateEmail has already put it in
            ' the list with the next negative id, so the steps below only fill in its fields.
            qtEmail = CreateEmail()
            qtMessage = SwEmailMessage.LoadEmail(strDestinationFp)
            qtEmail.EmailMessage = qtMessage
            qtEmail.ToAddress.Value = qtMessage.ToAddress
            qtEmail.From.Value = qtMessage.FromName
            qtEmail.Subject.Value = qtMessage.Subject
            ' The received date is copied only when the parsed message has one, so the entry's own
            ' default stays in place otherwise.
            If Not SwDate.IsEmptyDate(qtMessage.ReceivedDate) Then qtEmail.ReceivedDate.Value = qtMessage.ReceivedDate
            qtEmail.EmailStatus.Value = VeltaLiaEmailStatus.NewEmail
            qtEmail.FileName.Value = FileSpecFileName(strDestinationFp)
            SaveEmailList()
            Return String.Empty
        Else
            Return strError
        End If
    End Function

    Public Function AddEmail(ByVal qtEmail As VeltaLiaEmailNode) As String
        Dim strEmailFolder As String
        Dim strError As String = String.Empty
        strEmailFolder = GetEmailFolder(True, True)
        Dim strTitle As String
        strTitle = qtEmail.Subject.Value
        strTitle = FileSpecSanitizeFileName(strTitle, Nothing)
        Dim strFileName As String
        ' Builds a name from the subject that is not taken in the email folder, keeping the
        ' extension of the existing email's file. The copy creates a second, independent file for
        ' the new entry.
        strFileName = GetFileNameFromSubject(qtEmail.Subject.Value, FileSpecFileExt(qtEmail.FileName.Value))
        strError = FileCopy(qtEmail.FullEmailPath, strFileName, True)
        If strError = String.Empty Then
            ' The file is checked again after a copy that reported no error, and an entry is
            ' created only when the file is really there.
            If FileExists(strFileName) Then
                Dim qtNewEmailNode As VeltaLiaEmailNode
                qtNewEmailNode = CreateEmail()
                qtNewEmailNode.FileName.Value = FileSpecFileName(strFileName)
                qtNewEmailNode.ToAddress.Value = qtEmail.ToAddress.Value
                qtNewEmailNode.From.Value = qtEmail.From.Value
                qtNewEmailNode.Subject.Value = qtEmail.Subject.Value
                qtNewEmailNode.ReceivedDate.Value = qtEmail.ReceivedDate.Value
                qtNewEmailNode.EmailStatus.Value = VeltaLiaEmailStatus.NewEmail
                qtNewEmailNode.EmailMessage = SwEmailMessage.LoadEmail(strFileName)
                qtNewEmailNode.EmailStatus.Value = VeltaLiaEmailStatus.NewEmail
                SaveEmailList()
            Else
                Return "Unable to create file name for email " + qtEmail.Subject.Value
                ' Unable to create file name
            End If
            Return String.Empty
        Else
            Return strError
        End If
    End Function

    ''' <summary>
    ''' Saves an Outlook mail item into the email folder and indexes it. An empty subject is
    ''' replaced by "(No Subject)", both in the file name and in the stored subject.
    ''' </summary>
    Public Function AddEmail(ByVal email As MailItem) As String
        Dim strSubject As String
        strSubject = email.Subject
        If strSubject = String.Empty Then
            strSubject = "(No Subject)"
        End If
        Dim strFileName As String
        strFileName = GetFileNameFromSubject(strSubject, "msg")
        ' Outlook's SaveAs writes the file. Its result is judged only by whether the file exists
        ' afterwards.
        email.SaveAs(strFileName)
        If FileExists(strFileName) Then
            Dim qtNewEmailNode As VeltaLiaEmailNode
            qtNewEmailNode = CreateEmail()
            qtNewEmailNode.FileName.Value = FileSpecFileName(strFileName)
            If email.To IsNot Nothing Then
                qtNewEmailNode.ToAddress.Value = email.To
            End If
            If email.SenderName IsNot Nothing Then
                qtNewEmailNode.From.Value = email.SenderName
            End If
            If email.Subject IsNot Nothing AndAlso email.Subject <> String.Empty Then
                qtNewEmailNode.Subject.Value = email.Subject
            ElseIf email.Subject = String.Empty Then
                qtNewEmailNode.Subject.Value = "(No Subject)"
            End If
            qtNewEmailNode.EmailMessage = SwEmailMessage.LoadEmail(strFileName)
            ' The sender's address from the parsed file is added to Outlook's display name in
            ' brackets, giving "Name [address]". When the file has no From address, only the name
            ' is stored.
            If qtNewEmailNode.EmailMessage.FromAddress <> String.Empty Then
                qtNewEmailNode.From.Value &= " [" + qtNewEmailNode.EmailMessage.FromAddress + "]"
            End If

            qtNewEmailNode.ReceivedDate.Value = email.ReceivedTime
            qtNewEmailNode.EmailStatus.Value = VeltaLiaEmailStatus.NewEmail
            SaveEmailList()
        Else
            Return "Unable to create file name for email " + email.Subject
            ' Unable to create file name
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns a full path in the email folder that does not exist yet. The subject is sanitized
    ''' and cut to 20 characters the same way as in AddEmail. If "Budget.msg" exists, the loop tries
    ''' "Budget(1).msg", then "Budget(2).msg", and stops at the first free name.
    ''' </summary>
    Private Function GetFileNameFromSubject(ByVal strSubject As String, ByVal strExtension As String) As String
        Dim strFileName As String = String.Empty
        Dim strFilePath As String
        Dim strEmailFolder As String = GetEmailFolder(True, True)

        strFileName = FileSpecSanitizeFileName(strSubject, Nothing)
        If strFileName.Length > 20 Then
            strFileName = strFileName.Substring(0, 18) + "~" + strFileName(strFileName.Length - 1)
        End If
        strFilePath = strEmailFolder + strFileName + "." + strExtension
        Dim intIteration As Integer = 1
        While FileExists(strFilePath)
            strFilePath = strEmailFolder + strFileName + "(" + intIteration.ToString + ")." + strExtension
            intIteration += 1
        End While
        Return strFilePath

    End Function

    ''' <summary>
    ''' Removes each of the eight listed characters, so "Re: Q3?" becomes "Re Q3".
    ''' </summary>
    Private Function SanitizeSubject(ByVal strSubject As String) As String
        Dim strChars() As String = {"\", "/", ":", """", "?", "<", ">", "|"}
        For Each strChar As String In strChars
            strSubject = strSubject.Replace(strChar, "")
        Next
        Return strSubject
    End Function

    ''' <summary>
    ''' GetEmailList is called so that the index is loaded before the entry is added. Otherwise a
    ''' later load would clear the list and lose the new entry. The entry takes the current counter
    ''' value, which then moves one further into the negatives.
    ''' </summary>
    Private Function CreateEmail() As VeltaLiaEmailNode
        Dim qtEmail As VeltaLiaEmailNode
        qtEmail = New VeltaLiaEmailNode(Me)
        GetEmailList.Add(qtEmail)
        qtEmail.EmailId.Value = mvarCurrentEmailId
        mvarCurrentEmailId -= 1
        Return qtEmail
    End Function

    Public Function DeleteEmail(ByVal qtEmail As VeltaLiaEmailNode) As String
        Dim strError As String = String.Empty
        Dim qtEmailList As VeltaLiaEmailList

        ' A Shadowed entry has no local file, so there is nothing to delete on disk.
        If qtEmail.EmailStatus.Value <> VeltaLiaEmailStatus.Shadowed Then
            FileDelete(qtEmail.FullEmailPath, False)
        End If
        ' An email still in NewEmail state is removed at once. Any other entry stays in the list,
        ' marked Deleted, so that UploadChangesToServer can send the deletion and drop it later.
        If qtEmail.EmailStatus.Value = VeltaLiaEmailStatus.NewEmail Then
            qtEmailList = GetEmailList()
            qtEmailList.Remove(qtEmail)
        Else
            qtEmail.EmailStatus.Value = VeltaLiaEmailStatus.Deleted
        End If
        SaveEmailList()

        Return strError
    End Function

    ''' <summary>
    ''' Gives an entry with a positive id the next negative id and sets it back to NewEmail, so the
    ''' next upload treats it as a new email. Entries with an id of zero or below are left
    ''' unchanged.
    ''' </summary>
    Public Sub AssigneNegativeEmailId(ByVal qtEmail As VeltaLiaEmailNode)
        If qtEmail.EmailId.Value > 0 Then
            qtEmail.EmailId.Value = mvarCurrentEmailId
            mvarCurrentEmailId -= 1
            qtEmail.EmailStatus.Value = VeltaLiaEmailStatus.NewEmail
        End If
    End Sub

    Public Function GetEmailFolder(Optional ByVal boolEnsureExists As Boolean = False, Optional boolTrailingSlash As Boolean = False, Optional ByRef strError As String = "") As String
        Dim manFiles As VeltaLiaFileManager = mvarQtn.FileManager
        ' The folder path comes from the node's file manager. The two flags are passed on to
        ' decide whether the folder is created and whether the path ends in a separator.
        Return manFiles.GetNodeManagedFolder(ManagedFiles.EmailFolder, boolEnsureExists, boolTrailingSlash)
    End Function

    Private Function GetEmailXmlFile(Optional ByVal boolEnsureFolderExists As Boolean = False) As String
        Return GetEmailFolder(boolEnsureFolderExists, True) + ManagedFiles.EmailXmlFile
    End Function
    ''' <summary>
    ''' Only Shadowed entries are acted on. For these, a disconnected project gets an error at once.
    ''' Otherwise the server list is fetched, the entry is matched by id and its file is downloaded,
    ''' and the entry becomes Normal with the downloaded name. Any other status returns an empty
    ''' string and changes nothing.
    ''' </summary>
    Public Function EnsureEmailExists(ByVal qtEmail As VeltaLiaEmailNode) As String
        Dim strError As String = String.Empty
        If qtEmail.EmailStatus.Value = VeltaLiaEmailStatus.Shadowed AndAlso Not QtNode.ParentProject.WorkConnected Then
            strError = "This email does not exist locally and with the project in disconnected mode, the email cannot be downloaded."
            Return strError
        ElseIf qtEmail.EmailStatus.Value = VeltaLiaEmailStatus.Shadowed Then
            Dim qtDataTransfer As VeltaLiaNetworkDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()
            Dim qtServerEmailList As VeltaLiaEmailList = qtDataTransfer.GetServerNodeEmailList(mvarQtn.QTNID.Value, mvarQtn.ParentProject.ProjectID, Me, strError)
            If strError <> String.Empty Then
                Return strError
            End If

            ' Find the email on the server
            Dim qtServerEmail As VeltaLiaEmailNode = qtServerEmailList.FindEmailById(qtEmail.EmailId.Value)

            If qtServerEmail IsNot Nothing Then
                Dim strNewFileName As String = qtDataTransfer.DownloadEmailFile(qtServerEmail.FileName.Value, mvarQtn.QTNID.Value, mvarQtn.ParentProject.ProjectID, Me.GetEmailFolder(True), strError)
                If strError <> String.Empty Then
                    Return strError
                End If
                qtEmail.FileName.Value = strNewFileName
                qtEmail.EmailStatus.Value = VeltaLiaEmailStatus.Normal
                SaveEmailList()
            Else
                strError = "Unable to find the email on the server."
            End If
        End If
        Return strError
    End Function

#Region "Network Operations"

    ''' <summary>
    ''' Makes the local index match the server list without downloading any files. Server emails
    ''' missing locally are added as Shadowed entries. Normal local entries that the server no
    ''' longer lists are deleted locally. The index is saved only if something changed.
    ''' </summary>
    Public Function UpdateIndexesFromServer(ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal boolFirstTime As Boolean) As String Implements IVeltaLiaNodeDataManager.UpdateIndexesFromServer
        Dim strError As String = String.Empty
        Dim boolAddedEmail As Boolean = False
        Dim qtLocalEmailList As VeltaLiaEmailList = GetEmailList()
        Dim qtServerEmailList As VeltaLiaEmailList = qtDataTransfer.GetServerNodeEmailList(mvarQtn.QTNID.Value, intProjectId, Me, strError)
        If strError <> String.Empty Then
            Return strError
        End If
        For Each qtServerEmail As VeltaLiaEmailNode In qtServerEmailList
            Dim qtLocalEmail As VeltaLiaEmailNode
            qtLocalEmail = qtLocalEmailList.FindEmailById(qtServerEmail.EmailId.Value)
            If qtLocalEmail Is Nothing Then
                qtLocalEmail = New VeltaLiaEmailNode(Me)
                CopyServerEmailProperties(qtServerEmail, qtLocalEmail)
                qtLocalEmail.EmailSize.Value = qtServerEmail.EmailSize.Value
                qtLocalEmail.EmailStatus.Value = VeltaLiaEmailStatus.Shadowed
                qtLocalEmailList.Add(qtLocalEmail)
                boolAddedEmail = True
            End If
        Next
        Dim qtDeletedEmailList As New VeltaLiaEmailList

        ' Only Normal entries are compared, so NewEmail entries that are not uploaded yet, and
        ' Deleted entries still waiting to be sent, are not treated as removed by the server.
        For Each qtLocalEmail As VeltaLiaEmailNode In qtLocalEmailList
            If qtLocalEmail.EmailStatus.Value = VeltaLiaEmailStatus.Normal Then
                Dim qtSendEmailNode As VeltaLiaEmailNode = qtServerEmailList.FindEmailById(qtLocalEmail.EmailId.Value)
                If qtSendEmailNode Is Nothing Then
                    qtDeletedEmailList.Add(qtLocalEmail)
                    boolAddedEmail = True
                End If
            End If
        Next
        ' Deletions are collected first and applied here, so the local list is not changed while
        ' the loop above is enumerating it. DeleteEmail marks a Normal entry Deleted and saves the
        ' index, and the entry is then taken out of the list.
        For Each qtLocalEmail As VeltaLiaEmailNode In qtDeletedEmailList
            DeleteEmail(qtLocalEmail)
            qtLocalEmailList.Remove(qtLocalEmail)
        Next
        If boolAddedEmail Then
            SaveEmailList()
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Adds up the file sizes of server emails that are missing locally or only Shadowed, which are
    ''' the ones DownloadDataFromServer would fetch. intItemCount is incremented, not reset, so a
    ''' caller can total it across managers. A heading message is added only when the total size is
    ''' above zero.
    ''' </summary>
    Public Function GetTotalDownloadSize(ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal messages As SwMessageCollection, ByRef intItemCount As Integer, Optional ByRef strError As String = "") As Long Implements IVeltaLiaNodeDataManager.GetTotalDownloadSize
        Dim lngDownloadSize As Long = 0
        Dim qtLocalEmailList As VeltaLiaEmailList = GetEmailList()
        Dim qtServerEmailList As VeltaLiaEmailList = qtDataTransfer.GetServerNodeEmailList(mvarQtn.QTNID.Value, intProjectId, Me, strError)
        Dim lstMessages As New List(Of SwMessage)
        For Each qtServerEmail As VeltaLiaEmailNode In qtServerEmailList
            Dim qtLocalEmail As VeltaLiaEmailNode = qtLocalEmailList.FindEmailById(qtServerEmail.EmailId.Value)
            If qtLocalEmail Is Nothing OrElse qtLocalEmail.EmailStatus.Value = VeltaLiaEmailStatus.Shadowed Then
                lngDownloadSize += qtServerEmail.GetEmailFileSize()
                intItemCount += 1
                lstMessages.Add(New SwMessage("New Email to Download: '" + qtServerEmail.FileName.Value + "'", Global.Aldenor.Types.SwMessageType.InformationMessage, 0))
            End If
        Next
        If lngDownloadSize > 0 Then
            messages.AddMessage("Email Updates for '" + mvarQtn.Name.Value + "'", Global.Aldenor.Types.SwMessageType.InformationMessage, 0, 0)
            For Each msg As SwMessage In lstMessages
                messages.Add(msg, 1)
            Next
        End If
        Return lngDownloadSize
    End Function
    ''' <summary>
    ''' Copies only the descriptive fields and the id. File name, size and status are set by each
    ''' caller.
    ''' </summary>
    Private Sub CopyServerEmailProperties(ByVal qtServerEmail As VeltaLiaEmailNode, ByVal qtLocalEmail As VeltaLiaEmailNode)
        qtLocalEmail.EmailId.Value = qtServerEmail.EmailId.Value
        qtLocalEmail.ToAddress.Value = qtServerEmail.ToAddress.Value
        qtLocalEmail.From.Value = qtServerEmail.From.Value
        qtLocalEmail.ReceivedDate.Value = qtServerEmail.ReceivedDate.Value
        qtLocalEmail.Subject.Value = qtServerEmail.Subject.Value
    End Sub

    Public Function DownloadDataFromServer(ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal statusMessages As SwMessageCollection, ByVal qtProgress As VeltaLiaProgressForm) As String Implements IVeltaLiaNodeDataManager.DownloadDataFromServer
        Dim strError As String = String.Empty
        Dim boolDataProcessed As Boolean = False
        Dim qtLocalEmailList As VeltaLiaEmailList = GetEmailList()
        Dim qtServerEmailList As VeltaLiaEmailList = qtDataTransfer.GetServerNodeEmailList(mvarQtn.QTNID.Value, intProjectId, Me, strError)
        If strError <> String.Empty Then
            Return strError
        End If
        For Each qtServerEmail As VeltaLiaEmailNode In qtServerEmailList
            Dim qtLocalEmail As VeltaLiaEmailNode = qtLocalEmailList.FindEmailById(qtServerEmail.EmailId.Value)
            ' This selects the same emails that GetTotalDownloadSize counted, so the progress
            ' steps match that count.
            If qtLocalEmail Is Nothing OrElse qtLocalEmail.EmailStatus.Value = VeltaLiaEmailStatus.Shadowed Then
                qtProgress.IncrementMainProgress()
                If qtLocalEmail Is Nothing Then
                    qtLocalEmail = New VeltaLiaEmailNode(Me)
                    CopyServerEmailProperties(qtServerEmail, qtLocalEmail)
                    qtLocalEmailList.Add(qtLocalEmail)
                End If
                Dim strNewFileName As String = qtDataTransfer.DownloadEmailFile(qtServerEmail.FileName.Value, mvarQtn.QTNID.Value, intProjectId, Me.GetEmailFolder(True), strError)
                ' A failed download is recorded in statusMessages, and the error is cleared so the
                ' other emails are still processed. As a result, the function returns an empty
                ' string after the loop.
                If strError <> String.Empty Then
                    statusMessages.AddMessage("Unable to download email '" + CType(qtLocalEmail.Subject, VeltaLiaDxPrimative(Of String)).ToString() + "': " + strError, Global.Aldenor.Types.SwMessageType.ErrorMessage, 1, 0)
                    strError = String.Empty
                End If
                qtLocalEmail.FileName.Value = strNewFileName

                qtLocalEmail.EmailStatus.Value = VeltaLiaEmailStatus.Normal
                boolDataProcessed = True
            End If
        Next
        If boolDataProcessed Then
            SaveEmailList()
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Sends local changes to the server. Each NewEmail entry is uploaded and becomes Normal. Each
    ''' Deleted entry is sent if its id is positive, and is then dropped from the list. On the first
    ''' upload error the method returns at once without saving, so status changes already made in
    ''' memory are written only by a later SaveEmailList.
    ''' </summary>
    Public Function UploadChangesToServer(ByVal messages As SwMessageCollection, ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal qtProgress As VeltaLiaProgressForm) As String Implements IVeltaLiaNodeDataManager.UploadChangesToServer
        Dim strError As String = String.Empty
        Dim qtDeletedEmails As New VeltaLiaEmailList
        Dim boolDataProcessed As Boolean = False
        Dim qtLocalEmailList As VeltaLiaEmailList = GetEmailList()
        For Each qtNewEmail As VeltaLiaEmailNode In qtLocalEmailList
            If qtNewEmail.EmailStatus.Value = VeltaLiaEmailStatus.NewEmail Then
                qtProgress.IncrementMainProgress()
                strError = qtDataTransfer.UploadEmail(qtNewEmail, mvarQtn.QTNID.Value, intProjectId)
                If strError <> String.Empty Then
                    Return strError
                End If
                qtNewEmail.EmailStatus.Value = VeltaLiaEmailStatus.Normal
                boolDataProcessed = True
                messages.AddMessage("New Email '" + qtNewEmail.Subject.Value + "' uploaded", Global.Aldenor.Types.SwMessageType.InformationMessage, 1, 0)
            ElseIf qtNewEmail.EmailStatus.Value = VeltaLiaEmailStatus.Deleted Then
                qtProgress.IncrementMainProgress()
                ' Deleted entries with a zero or negative id are removed from the list without any
                ' call to the server.
                If qtNewEmail.EmailId.Value > 0 Then
                    strError = qtDataTransfer.UploadEmail(qtNewEmail, mvarQtn.QTNID.Value, intProjectId)
                    If strError <> String.Empty Then
                        Return strError
                    End If
                End If
                messages.AddMessage("Email Deleted '" + qtNewEmail.Subject.Value + "'", Global.Aldenor.Types.SwMessageType.InformationMessage, 1, 0)
                qtDeletedEmails.Add(qtNewEmail)
                boolDataProcessed = True
            End If
        Next
        ' Let's clean up the deleted emails from list
        For Each qtEmail As VeltaLiaEmailNode In qtDeletedEmails
            qtLocalEmailList.Remove(qtEmail)
        Next

        If boolDataProcessed Then
            SaveEmailList()
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Counts each NewEmail entry by its file size and each Deleted entry as one byte. This means a
    ''' pending deletion alone makes the total above zero, so the heading and the item messages are
    ''' added. Like the download count, intItemCount is incremented rather than reset.
    ''' </summary>
    Public Function GetTotalUploadSize(ByVal messages As Global.Aldenor.Types.SwMessageCollection, ByRef intItemCount As Integer, Optional ByRef strError As String = "") As Long Implements IVeltaLiaNodeDataManager.GetTotalUploadSize
        Dim lngUploadSize As Long = 0
        Dim lstMessages As New List(Of SwMessage)

        For Each qtEmail As VeltaLiaEmailNode In GetEmailList()
            If qtEmail.EmailStatus.Value = VeltaLiaEmailStatus.NewEmail Then
                lngUploadSize += qtEmail.GetEmailFileSize()
                intItemCount += 1
                lstMessages.Add(New SwMessage("New Email to Upload: '" + qtEmail.FileName.Value + "'", Global.Aldenor.Types.SwMessageType.InformationMessage, 0))
            ElseIf qtEmail.EmailStatus.Value = VeltaLiaEmailStatus.Deleted Then
                lngUploadSize += 1
                intItemCount += 1
                lstMessages.Add(New SwMessage("New Email to Download: '" + qtEmail.FileName.Value + "'", Global.Aldenor.Types.SwMessageType.InformationMessage, 0))
            End If
        Next
        If lngUploadSize > 0 Then
            messages.AddMessage("Email Updates for '" + mvarQtn.Name.Value + "'", Global.Aldenor.Types.SwMessageType.InformationMessage, 0, 0)
            For Each msg As SwMessage In lstMessages
                messages.Add(msg, 1)
            Next
        End If
        Return lngUploadSize
    End Function
#End Region

End Class
End Namespace
