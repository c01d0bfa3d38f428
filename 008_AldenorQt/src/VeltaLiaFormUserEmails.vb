' Emails a chosen form letter to checked users of one customer account, filling in per-user
' values. Initialize stores the account number and creates the server client, then fills the user,
' form letter and attachment lists. The user list comes from the server client, and each user's
' password is looked up through membership by email address. The send button reads the selected
' template, fills placeholders for each checked user and sends one message per user over the SMTP
' host typed on the form. The select buttons only change which users are checked.
Imports Aldenor.Windows.Forms
Imports Aldenor.Components

Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.SwtServer

Public Class VeltaLiaFormUserEmails

#Region " Members "

    ''' <summary>
    ''' Created in Initialize and used only by PopulateUserList, so it must exist before that call.
    ''' </summary>
    Private mvarSwtClient As VeltaLiaClientSwt
    Private mvarPmUserList As VeltaLiaUserList
    ''' <summary>
    ''' Passed to the server client as the account whose users are listed.
    ''' </summary>
    Private mvarCustomerAccountNumber As Integer

#End Region

#Region " Constructors "
#End Region

#Region " Properties "

    Private Property SwtClient() As VeltaLiaClientSwt
        Get
            Return mvarSwtClient
        End Get
        Set(ByVal value As VeltaLiaClientSwt)
            mvarSwtClient = value
        End Set
    End Property

    Private Property PmUserList() As VeltaLiaUserList
        Get
            Return mvarPmUserList
        End Get
        Set(ByVal value As VeltaLiaUserList)
            mvarPmUserList = value
        End Set
    End Property

    Public Property CustomerAccountNumber() As Integer
        Get
            Return mvarCustomerAccountNumber
        End Get
        Set(ByVal value As Integer)
            mvarCustomerAccountNumber = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Order matters: the account number and client are set before PopulateUserList, which needs
    ''' both.
    ''' </summary>
    Public Sub Initialize(ByVal intCustomerAccountNumber As Integer)

        ' Initialize form elements.
        CustomerAccountNumber = intCustomerAccountNumber
        If Not VeltaLiaGlobals.Current.StudioForm Is Nothing Then Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        ' Create connection to server.
        SwtClient = New VeltaLiaClientSwt

        ' Populate form elements.
        Me.PopulateUserList()
        Me.PopulateFormLetters()
        Me.PopulateAttachments()

    End Sub

    ''' <summary>
    ''' Adds active users to the checked list box, each with the password from its membership record
    ''' when one exists.
    ''' </summary>
    Private Sub PopulateUserList()

        Dim pmUser As VeltaLiaUserNode
        Dim pStrErrMsg As String = String.Empty

        'Call the Attendance Web Service to get the user listing and another web service to get their passwords and emails.
        PmUserList = SwtClient.GetUsers(CustomerAccountNumber, pStrErrMsg)
        ' Any error text from GetUsers is shown and the list stays empty.
        If pStrErrMsg <> String.Empty Then
            VeltaLiaMessageBox.ShowError(pStrErrMsg)
        Else
            For Each pmUser In PmUserList
                ' Inactive users are skipped, so they can never be checked or emailed.
                If pmUser.IsActive.Value = False Then
                    Continue For
                End If
                Dim pmUserMembershipData As System.Web.Security.MembershipUser = _
                    Aldenor.Security.SwMembership.GetUserByEmail(pmUser.EmailAddress.Value)
                ' When no membership user matches the email, Password keeps whatever the server
                ' returned, and that value still replaces the Password placeholder.
                If Not pmUserMembershipData Is Nothing Then
                    pmUser.Password.Value = pmUserMembershipData.GetPassword
                End If
                Me.lbxUsers.Items.Add(pmUser)
            Next
        End If

    End Sub

    Private Sub PopulateFormLetters()

        ' Only .txt templates are listed; the send handler rebuilds the path from the folder, the
        ' item text and ".txt".
        Dim strFiles() As String = Aldenor.IO.SwDirectory.DirectoryGetFiles(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\Form Letters", "*.txt")
        If strFiles Is Nothing Then
            Exit Sub
        End If

        For Each strFileName As String In strFiles
            ' The item text is the bare file name with no folder or extension, so the path rebuilt
            ' on send points back at this file.
            Me.cbxFormLetter.Items.Add(Aldenor.IO.SwFile.FileSpecFileName(Aldenor.IO.SwFile.FileSpecWithoutExt(strFileName)))
        Next
        Me.cbxFormLetter.SelectedIndex = 0

    End Sub

    Private Sub PopulateAttachments()

        ' Attachments are listed by file name only and are joined to the same folder again when
        ' sending.
        Dim strFiles() As String = Aldenor.IO.SwDirectory.DirectoryGetFiles(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\Form Letters\Attachments")
        If strFiles Is Nothing Then
            Exit Sub
        End If
        For Each strFileName As String In strFiles
            Me.lbxAttachments.Items.Add(Aldenor.IO.SwFile.FileSpecFileName(strFileName))
        Next

    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click

        Aldenor.Windows.Forms.SwCheckedListBox.SetAllCheckState(Me.lbxUsers, CheckState.Checked)

    End Sub

    Private Sub btnUnselectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnselectAll.Click

        Aldenor.Windows.Forms.SwCheckedListBox.SetAllCheckState(Me.lbxUsers, CheckState.Unchecked)

    End Sub

    Private Sub btnSendEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSendEmail.Click

        ' Configure variables.
        Dim intSentEmails As Integer = 0
        Dim strError As String = String.Empty
        ' With no letter selected the handler returns before the hourglass is turned on, so
        ' nothing is sent and no message is shown.
        If Me.cbxFormLetter.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Aldenor.Windows.Forms.SwForm.HourglassOn(Me)

        ' Read the E-Mail template file.
        Dim strTemplateFileName As String = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\Form Letters\" & Me.cbxFormLetter.SelectedItem.ToString & ".txt"
        Dim strTemplateBody As String = Aldenor.IO.SwFile.FileReadAll(strTemplateFileName, strError)
        ' If the template cannot be read, no email is sent and the read error is shown below.
        If strError = String.Empty Then

            ' Build the attachments collection.
            Dim strAttachments() As String
            ' With no checked attachments this is New String(-1) {}, an empty array, so messages
            ' go without attachments.
            strAttachments = New String(Me.lbxAttachments.CheckedItems.Count - 1) {}
            For intIndex As Integer = 0 To Me.lbxAttachments.CheckedItems.Count - 1
                Dim strAttachment As String = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\Form Letters\Attachments\" & Me.lbxAttachments.CheckedItems(intIndex).ToString
                strAttachments(intIndex) = strAttachment
            Next

            ' Determine the global values before sending the E-Mails.
            Dim strEmailSubject As String = Aldenor.Types.SwString.StrLeftBeforeString(strTemplateBody, vbCrLf, "")
            Dim strEmailBodyFormat As String = Aldenor.Types.SwString.StrRightAfterString(strTemplateBody, vbCrLf)
            Dim strEmailFrom As String = Me.txtEmailFrom.Text

            ' Send the E-Mails.
            For Each pmUser As VeltaLiaUserNode In Me.lbxUsers.CheckedItems
                ' Determine the user specific values to send the E-Mail.
                Dim strEmailBody As String = strEmailBodyFormat
                ' String.Replace is case-sensitive and replaces every occurrence, so "<firstname>"
                ' in a template is left as typed.
                strEmailBody = strEmailBody.Replace("<FirstName>", pmUser.FirstName.Value)
                strEmailBody = strEmailBody.Replace("<LastName>", pmUser.LastName.Value)
                strEmailBody = strEmailBody.Replace("<EmailAddress>", pmUser.EmailAddress.Value)
                strEmailBody = strEmailBody.Replace("<Password>", pmUser.Password.Value)
                strEmailBody = strEmailBody.Replace("<HelpContact>", Me.txtHelpContact.Text)
                Dim strEmailTo As String = pmUser.EmailAddress.Value
                Dim strEmailCc As String = Me.txtEmailCc.Text
                ' In test mode the intended To and CC are written at the top of the body, the mail
                ' goes to the reroute address, and no CC is sent.
                If Me.chkTestOnly.Checked = True Then
                    strEmailBody = "INTENDED FOR: " & strEmailTo & vbCrLf & "INTENDED CC: " & strEmailCc & vbCrLf & vbCrLf & strEmailBody
                    strEmailTo = Me.txtEmailRerouteTo.Text
                    strEmailCc = String.Empty
                End If

                ' Build the mail message and send it.
                Dim mailMessage As System.Net.Mail.MailMessage = Aldenor.Net.SwMail.CreateMailMessage(strEmailFrom, strEmailTo, strEmailCc, strEmailSubject, strEmailBody, False, strAttachments)
                strError = Aldenor.Net.SwMail.SendMail(mailMessage, Me.txtSmtpHostUrl.Text)
                ' Sending stops at the first failure; messages already sent stay sent, but only
                ' the error is reported.
                If strError <> String.Empty Then
                    Exit For
                End If
                intSentEmails += 1
            Next
        End If
        Aldenor.Windows.Forms.SwForm.HourglassOff(Me)

        ' Display the results.
        If strError <> String.Empty Then
            MessageBox.Show(strError)
        Else
            ' Reports how many messages were sent, counting only the ones SendMail returned no
            ' error for.
            MessageBox.Show("Sent " & Aldenor.Types.SwString.StrPlural("email", intSentEmails, "s") & " successfully.")
        End If

    End Sub

#End Region


End Class
