' Drives a license dialog. On load it resets Clapton, reads Clapton's reference and license
' status, fills two status labels, and records in each action button's Tag whether the status
' allows that action. The two connection radio handlers turn those Tags into Enabled states. The
' online buttons open a web page in a browser, while the offline controls call Clapton directly
' with a typed key or produce a give-back code. A give-back code is kept in a text file in the
' application's data folder, so the not-licensed view can show it on a later load; it is cleared
' whenever a licensed status is seen.
Imports swt = Aldenor.IO.SwFile

Public Class frmLicense

    ''' <summary>
    ''' Base address for the online actions; each auto button appends cmdGoto=login and a cmdAction
    ''' naming its action, and update and give back also append the reference as cmdRefNum.
    ''' </summary>
    Const STR_URLSWT As String = "http://www.vendor.example/clients/auto_login.asp"

    ''' <summary>
    ''' Used only by the web site link label, to open that label's text with the "open" verb.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The form is hidden rather than closed here, so frmLicense_Closed does not run and Clapton is
    ''' reset directly.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click

        Clapton.Reset()
        Me.Hide()

    End Sub

    Private Sub frmLicense_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed

        ' This closes the licensing opject
        Clapton.Reset()

    End Sub

    Private Sub frmLicense_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim lngDaysLeft As Long, lngReturn As Integer, lngStatus As Integer
        Dim strReference As String = String.Empty, strGiveBack As String

        ' Sets up the form
        lblSWT.Text = "100 Main Street" & vbNewLine & "Springfield, NY  00000" & vbNewLine & "555-555-0100" & vbNewLine & "techsupport@vendor.example"

        ' Tags hold whether the license status allows each action, and Enabled is set from them
        ' later by the radio handlers, so both the status and the connection choice decide what is
        ' clickable. Manual registration alone starts allowed, since a key can be typed in any
        ' status.
        cmdNewAuto.Tag = False
        cmdUpdateAuto.Tag = False
        cmdGiveBackAuto.Tag = False
        cmdGiveBackManual.Tag = False
        cmdRegisterManual.Tag = True

        ' Open the licensing object and inititialize the reference
        Clapton.Reset()
        Clapton.IsReusableRef = True

        ' QueryLicenseInfo is called before each read of Clapton, here before GetReference and
        ' again before RequestLicence.
        Clapton.QueryLicenseInfo()
        lngReturn = Clapton.GetReference(strReference)

        ' The form is hidden on this code but loading goes on, so the status switch below still
        ' runs.
        If lngReturn = -2147217390 Then
            ' This means that the object is not created or has not been instantiated
            MessageBox.Show("Designer Suite 2005 has not been properly installed.  Please reinstall and try again.", "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Hide()
        End If

        ' The manual reference box is filled here, but the auto update and give-back handlers
        ' fetch the reference from Clapton again rather than reading this box.
        txtRefNum.Text = strReference

        Clapton.QueryLicenseInfo()
        lngStatus = 0
        ' lngStatus goes in as 0; only the return value chooses the case below.
        lngReturn = Clapton.RequestLicence(lngStatus, 0)


        ' Gets the information that is needed

        Select Case lngReturn

            Case 0 ' Licensed and active

                cmdDemo.Visible = False

                ' Shows the amount of days left before expiration and enables the update
                If Clapton.EndDate > Today() Then
                    lngDaysLeft = DateDiff(DateInterval.Day, Today(), Clapton.EndDate)
                    lblStatus1.Text = "Your current license expires on " & Clapton.EndDate
                    lblStatus2.Text = "You have " & lngDaysLeft & " days left before you need to update the license."
                    If lngDaysLeft <= 15 Then lblStatus2.ForeColor = Color.Red
                    cmdUpdateAuto.Tag = True

                    cmdGiveBackAuto.Tag = True
                    cmdGiveBackManual.Tag = True
                Else
                    lblStatus1.Text = "Your current license is active."
                    lblStatus2.Text = ""
                End If
                ' Writing an empty code clears any give-back code stored earlier, once the machine
                ' is licensed again.
                SaveGiveBackCode("")

            Case -2147217389 ' Not licensed

                lblStatus1.Text = "Designer Suite 2005 is not currently licensed on this machine."
                lblStatus1.ForeColor = Color.Red

                ' This is the code stored by cmdGiveBackManual, shown so the user can still finish
                ' the give back on the web site; only New is allowed in this state.
                strGiveBack = LoadGiveBackCode()
                If strGiveBack <> "" Then
                    lblStatus2.Text = "Last Give Back Code: " & strGiveBack
                Else
                    lblStatus2.Text = ""
                End If

                cmdNewAuto.Tag = True

            Case -2147217386 ' Expired

                ' set the license information for expired
                MsgBox("Your license has expired.", MsgBoxStyle.Information, "Expired License")

                lblStatus1.Text = "Your license has expired."
                lblStatus1.ForeColor = Color.Red
                lblStatus2.Text = ""
                ' An expired license allows only an update; new and give back stay off.
                cmdUpdateAuto.Tag = True

            Case -2147217403 ' System clock altered

                ' Error occured and client clock has been altered.
                MsgBox("Your system date has changed.  Please reset your system clock before continuing.", MsgBoxStyle.Information, "Invalid System Date")

                lblStatus1.Text = "The system date has changed."
                lblStatus2.Text = "Please reset your system clock or remove your license before continuing."
                lblStatus1.ForeColor = Color.Red
                lblStatus2.ForeColor = Color.Red
                ' No auto or give-back Tag is set in this case, so only manual registration and
                ' cmdRemove are left to the user.
                cmdRemove.Visible = True

            Case Else

                MsgBox("License Error: " & lngReturn & vbLf & vbCr & "Please Contact Aldenor Technologies, Inc. immediatley", MsgBoxStyle.Information, "License Error")

                lblStatus1.Text = "License Error: " & lngReturn
                lblStatus2.Text = "Please contact Aldenor Technologies immediately."
                lblStatus1.ForeColor = Color.Red
                lblStatus2.ForeColor = Color.Red
                cmdDemo.Enabled = False
                cmdDemo.Visible = False

        End Select

        ' Called directly to apply the Tags in the online layout; the handler never reads its
        ' arguments, so Nothing is harmless.
        optConnectedToInternet_CheckedChanged(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Online mode: each auto button follows its Tag and every manual control is disabled.
    ''' </summary>
    Private Sub optConnectedToInternet_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optConnectedToInternet.CheckedChanged

        cmdNewAuto.Enabled = CBool(cmdNewAuto.Tag)
        cmdUpdateAuto.Enabled = CBool(cmdUpdateAuto.Tag)
        cmdGiveBackAuto.Enabled = CBool(cmdGiveBackAuto.Tag)

        txtRefNum.Enabled = False
        txtLicenseKey.Enabled = False
        cmdRegisterManual.Enabled = False
        cmdGiveBackManual.Enabled = False

    End Sub

    Private Sub optNotConnectedToInternet_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optNotConnectedToInternet.CheckedChanged

        cmdNewAuto.Enabled = False
        cmdUpdateAuto.Enabled = False
        cmdGiveBackAuto.Enabled = False

        txtRefNum.Enabled = True
        txtLicenseKey.Enabled = True
        ' Manual registration also needs the key to be exactly 99 characters, the same rule
        ' txtLicenseKey_TextChanged applies while typing.
        cmdRegisterManual.Enabled = CBool(cmdRegisterManual.Tag) And Len(txtLicenseKey.Text) = 99
        cmdGiveBackManual.Enabled = CBool(cmdGiveBackManual.Tag)

    End Sub

    Private Sub txtLicenseKey_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLicenseKey.TextChanged

        ' Only a length of exactly 99 can enable the button, and only if its Tag allows it; any
        ' other length disables it.
        If Len(txtLicenseKey.Text) = 99 Then
            If CBool(cmdRegisterManual.Tag) Then
                cmdRegisterManual.Enabled = True
            End If
        Else
            cmdRegisterManual.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Tries to start iexplore with the URL, then falls back to starting the URL itself. If both
    ''' fail the exception is swallowed, and an empty string is returned on every path; callers
    ''' ignore the result.
    ''' </summary>
    Private Function OpenIE(ByVal strUrl As String) As String

        Dim strData As String = String.Empty
        Try
            Dim LaunchProcess As Diagnostics.Process = System.Diagnostics.Process.Start("iexplore", strUrl)
            Return String.Empty
        Catch ex As Exception
            Try
                Dim LaunchProcess As Diagnostics.Process = System.Diagnostics.Process.Start(strUrl)
                Return String.Empty
            Catch ex2 As Exception
                Return strData
            End Try
        End Try

    End Function

    Private Sub cmdNewAuto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewAuto.Click

        OpenIE(STR_URLSWT & "?cmdGoto=login&cmdAction=licensenew")

    End Sub

    Private Sub cmdUpdateAuto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdateAuto.Click

        Dim strReference As String = String.Empty, lngReturn As Integer

        lngReturn = Clapton.GetReference(strReference)
        ' The reference is appended as it is, without URL encoding.
        OpenIE(STR_URLSWT & "?cmdGoto=login&cmdAction=licenseupdate&cmdRefNum=" & strReference)

    End Sub

    Private Sub cmdGivebackAuto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGiveBackAuto.Click

        Dim strReference As String = String.Empty, lngReturn As Integer

        ' Cancel leaves before any Clapton call is made.
        If MessageBox.Show("Are you sure you want to unlicense this computer?", "Designer Suite 2005", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then Exit Sub
        lngReturn = Clapton.GetReference(strReference)
        OpenIE(STR_URLSWT & "?cmdGoto=login&cmdAction=licensegiveback&cmdRefNum=" & strReference)

    End Sub

    Private Sub cmdRegisterManual_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRegisterManual.Click

        Dim lngReturn As Integer

        ' Reference and key are both read from the text boxes, so an edited reference is what
        ' SetLicence receives. Any nonzero return is reported as an invalid key, and the form
        ' stays open for another try.
        lngReturn = Clapton.SetLicence(txtRefNum.Text, txtLicenseKey.Text)
        Select Case lngReturn
            Case 0
                MsgBox("Thank you for using Designer Suite 2005.", MsgBoxStyle.Information, "Licensing Complete")
                Me.Close()

            Case Else
                MsgBox("The License Key you entered is not valid.  Please check for typing errors and try again.", MsgBoxStyle.Information, "License Key Invalid")
        End Select

    End Sub

    Private Sub cmdGiveBackManual_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGiveBackManual.Click

        Dim lngReturn As Integer
        Dim strGiveBack As String = String.Empty

        If MessageBox.Show("Are you sure you want to unlicense this computer?", "Designer Suite 2005", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then Exit Sub
        ' strGiveBack is filled by GivebackLicence through its argument.
        lngReturn = Clapton.GivebackLicence(strGiveBack)

        Select Case lngReturn
            Case 0
                MsgBox("Your Give Back code is: " & vbNewLine & strGiveBack & vbNewLine & "You will need to enter this number into the Aldenor Technologies, Inc. Licensing Web Site to complete the operation.", MsgBoxStyle.Information, "Computer Unlicensed")
                lblStatus1.Text = "Your Give Back Code is: " & strGiveBack
                lblStatus2.Text = "Go to the Aldenor Web Site to convert this to a new Pass Code"
                ' Saved so the not-licensed case of a later load can show it; on failure Exit Sub
                ' keeps the form open and saves nothing.
                SaveGiveBackCode(strGiveBack)
            Case Else
                MsgBox("There was an error giving back the license ", MsgBoxStyle.Information, "License Not Given Back")
                Exit Sub
        End Select

        Me.Close()

    End Sub

    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click

        Dim lngReturn As Integer

        ' The return value is not checked; Clapton is reset and the form hidden whatever the
        ' result.
        lngReturn = Clapton.RemoveLicence("", 0)
        Clapton.Reset()
        Me.Hide()

    End Sub

    Private Sub lblAldenorWebSite_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblAldenorWebSite.LinkClicked
        ' A show command of 1 opens the window in its normal state.
        ShellExecute(Me.Handle.ToInt32(), "open", lblAldenorWebSite.Text, Nothing, Nothing, 1)
    End Sub

    Private Sub SaveGiveBackCode(ByRef strGiveBackCode As String)
        ' DsGiveBack.txt in the data folder holds a single code, and writing an empty string
        ' clears it; the result of FileWriteAll is not used.
        Dim re As String = swt.FileWriteAll(swt.FileSpecWithTrailingSlash(swt.ApplicationPath(swt.Folder.Data)) & "DsGiveBack.txt", strGiveBackCode)
    End Sub

    Private Function LoadGiveBackCode() As String
        ' This path must be built the same way as in SaveGiveBackCode, or the saved code is never
        ' found.
        Dim strFile As String = swt.FileSpecWithTrailingSlash(swt.ApplicationPath(swt.Folder.Data)) & "DsGiveBack.txt"
        Return swt.FileReadAll(strFile, "")
    End Function
End Class
