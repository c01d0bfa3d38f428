' Drives a license status dialog that checks the license stored on this computer, shows the result
' on three status labels and lets the user register, update or give back a license through a
' server client. CheckLocalLicense is the core routine. It runs on load, from CheckLicense and
' after each button action, and it sets ClaptonStatus as the shared outcome. The server-side steps
' follow one order: ValidateCurrentLicenseWithServer compares the local file with the server copy
' and may save a disable message locally, then RefreshLicense pulls a fresh copy, and a local
' recheck turns any saved disable message into an error status.
Imports Aldenor.Qt.UI.Clapton
Imports Aldenor.Qt.SwtServer
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Windows.Forms
Imports Microsoft.Win32

Namespace UI.Clapton
Partial Public Class VeltaLiaFormClapton
    ''' <summary>
    ''' Reset to Unknown at the start of every CheckLocalLicense run, so it always reflects the most
    ''' recent local check.
    ''' </summary>
    Private mvarClaptonStatus As VeltaLiaClaptonStatus = VeltaLiaClaptonStatus.Unknown
    Private mvarClaptonAccount As New VeltaLiaClaptonAccount
    ''' <summary>
    ''' Shared server client used for validation, registration, refresh and give-back;
    ''' CheckStartPath creates its own client instead.
    ''' </summary>
    Private mvarSwtClient As New VeltaLiaClientSwt
    ''' <summary>
    ''' Stays Nothing until a registration succeeds, when the logged-in user from the login dialog
    ''' is stored here.
    ''' </summary>
    Private mvarUser As VeltaLiaUserNode
#Region " Public Properties "
    ''' <summary>
    ''' Read back by CheckLicense as its return value after the local and optional server checks
    ''' have run.
    ''' </summary>
    Public Property ClaptonStatus() As VeltaLiaClaptonStatus
        Get
            Return mvarClaptonStatus
        End Get
        Set(ByVal value As VeltaLiaClaptonStatus)
            mvarClaptonStatus = value
        End Set
    End Property
    Public Property ClaptonAccount() As VeltaLiaClaptonAccount
        Get
            Return mvarClaptonAccount
        End Get
        Set(ByVal value As VeltaLiaClaptonAccount)
            mvarClaptonAccount = value
        End Set
    End Property
    Public Property SwtClient() As VeltaLiaClientSwt
        Get
            Return mvarSwtClient
        End Get
        Set(ByVal value As VeltaLiaClientSwt)
            mvarSwtClient = value
        End Set
    End Property
    Public Property User() As VeltaLiaUserNode
        Get
            Return mvarUser
        End Get
        Set(ByVal value As VeltaLiaUserNode)
            mvarUser = value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Fills the contact label and then runs the local check, so the status lines and enabled
    ''' buttons are set before the form is shown.
    ''' </summary>
    Private Sub VeltaLiaFormLicense_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblSWT.Text = "100 Sample Street" + vbCrLf + "Anytown, ST  00000" + vbCrLf + "555-0100" + vbCrLf + "support@vendor.example"
        CheckLocalLicense()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' intLine is 1-based and must be 1 to 3, because it picks one of the three status labels; any
    ''' other value is outside the array and throws.
    ''' </summary>
    Private Sub SetStatusLine(ByVal intLine As Int32, ByVal strMessage As String, ByVal colorText As Color)
        Dim lblStatus As Label() = {lblStatus1, lblStatus2, lblStatus3}
        With lblStatus(intLine - 1)
            .Text = strMessage
            .ForeColor = colorText
        End With
    End Sub
    ''' <summary>
    ''' Unlike SetStatusDisabled, this also writes the message to the error log through RecordError;
    ''' both mark the status Invalid.
    ''' </summary>
    Private Sub SetStatusError(ByVal strMessage As String)
        SetStatusLine(1, "There is a problem with your license:", Color.Red)
        SetStatusLine(2, strMessage, Color.Red)
        SetStatusLine(3, "Please contact Aldenor Technologies", Color.Red)
        VeltaLiaClaptonAccount.RecordError("License Status Error: " + strMessage)
        Me.ClaptonStatus = VeltaLiaClaptonStatus.Invalid
    End Sub
    Private Sub SetStatusDisabled(ByVal strMessage2 As String, Optional ByVal strMessage3 As String = "You must update your license to resolve the problem")
        SetStatusLine(1, "There is a problem with your license:", Color.Red)
        SetStatusLine(2, strMessage2, Color.Red)
        SetStatusLine(3, strMessage3, Color.Red)
        Me.ClaptonStatus = VeltaLiaClaptonStatus.Invalid
    End Sub
    ''' <summary>
    ''' With boolCheckWithServer False, or when the local check is not Valid, only the local check
    ''' runs. Otherwise the server result decides the next step. A missing connection or a refresh
    ''' error jumps straight to logging. Every other result falls through to a second local check,
    ''' which reloads the file and reports any disable message that validation saved.
    ''' </summary>
    Public Function CheckLicense(ByVal boolCheckWithServer As Boolean) As VeltaLiaClaptonStatus
        Dim strError As String = String.Empty
        Me.CheckLocalLicense()
        If Me.ClaptonStatus = VeltaLiaClaptonStatus.Valid AndAlso boolCheckWithServer Then
            Select Case Me.ValidateCurrentLicenseWithServer(strError)
                ' The current status is kept, so a Valid local license stays Valid while offline;
                ' any error text from the client is still logged at Check_Exit.
                Case ValidateResults.NoConnectionAvailable
                    VeltaLiaClaptonAccount.RecordError("Unable to complete license validation: Server Unavailable")
                    GoTo Check_Exit
                Case ValidateResults.ValidatedOK
                    VeltaLiaClaptonAccount.RecordError("License Validated With Server")
                    ' A successful validation is followed by a refresh, so the local file receives
                    ' the server's latest expiration and features before the second local check
                    ' reads it.
                    strError = Me.RefreshLicense("Validated")
                    If strError <> String.Empty Then GoTo Check_Exit
                Case ValidateResults.Unknown
                Case ValidateResults.ValidationFailedLocal
                Case ValidateResults.ValidationFailedDisable
            End Select
            ' This rereads the file that validation or the refresh may have changed. For example,
            ' after ValidationFailedDisable the saved DisableMessage makes this check report the
            ' license as disabled.
            Me.CheckLocalLicense()
        End If
Check_Exit:
        If strError <> String.Empty Then
            strError = "Error checking license: " + strError
            VeltaLiaClaptonAccount.RecordError(strError)
        End If
        Return Me.ClaptonStatus
    End Function
    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure. The buttons are enabled
    ''' step by step as checks pass: Update once the file loads and the clock is plausible, Give
    ''' Back once the machine code matches. A failure therefore leaves later buttons in whatever
    ''' state they already had.
    ''' </summary>
    Private Sub CheckLocalLicense()
        Dim objClaptonAccount As VeltaLiaClaptonAccount
        Dim intDays As Int32
        Dim strError As String = String.Empty
        Dim dateExpires As Date
        Me.ClaptonStatus = VeltaLiaClaptonStatus.Unknown
        Me.lblStatus1.Text = String.Empty
        Me.lblStatus2.Text = String.Empty
        Me.lblStatus3.Text = String.Empty
        Me.txtMachineID.Text = VeltaLiaClaptonAccount.GetMachineCode

        'First, test to see that a license file exists
        If Not VeltaLiaClaptonAccount.LicenseExists Then
            Me.SetStatusLine(1, "This computer is not currently licensed.", Color.Red)
            Me.btnRegisterLicense.Enabled = True
            Me.ClaptonStatus = VeltaLiaClaptonStatus.Unlicensed
            ' When no license file exists, a passcode stored by an earlier give-back is read from
            ' the INI file and shown. The entry is cleared again by a successful registration.
            strError = VeltaLiaGlobals.Current.IniFile.ReadEntry("Application", "GiveBackPasscode", "", False)
            If strError <> String.Empty Then
                Me.SetStatusLine(2, "The license was given back.  The passcode returned was: " + strError, Color.Purple)
                Me.SetStatusLine(3, "That passcode may have been used on another computer and so may no longer be valid.", Color.Purple)
            End If
            Exit Sub
        End If

        'Second, load the local license
        objClaptonAccount = New VeltaLiaClaptonAccount
        ' The loaded account is exposed through ClaptonAccount even if a later check fails.
        Me.ClaptonAccount = objClaptonAccount
        VeltaLiaClaptonAccount.RecordError("Checking Local License...")
        strError = objClaptonAccount.LoadLocally()
        If strError <> String.Empty Then
            Me.SetStatusError("Unable to validate the license file: " + strError)
            Exit Sub
        End If

        Me.txtNextExpires.Text = SwDate.Format(objClaptonAccount.NextExpirationDate, "mm/dd/yyyy")
        Me.txtLicenseAcctNumber.Text = CStr(objClaptonAccount.CustomerAccountNumber) + "-" + objClaptonAccount.LicenseAccountNumber.ToString
        txtFeatures.Text = objClaptonAccount.FeatureDisplayString

        'Third, make sure that the system clock hasn't been set back since the last time 
        If Now < objClaptonAccount.LocalTimestamp.AddHours(-2) Then
            Me.SetStatusDisabled("Your system clock has been set back", "Please reset your clock or reintstall your license")
            Exit Sub
        End If

        'Now that the license is valid, enable the update button
        Me.btnUpdateLicense.Enabled = True

        'Fourth: Make sure the license is not disabled
        If objClaptonAccount.DisableMessage <> String.Empty Then
            Me.SetStatusError("The license was disabled: " + objClaptonAccount.DisableMessage)
            Exit Sub
        End If

        'Fifth:  Make sure the machine code matches the local code
        If VeltaLiaClaptonAccount.GetMachineCode.Length <> 9 Then
            Me.SetStatusError("The Machine Code is Invalid")
            Exit Sub
        End If

        If VeltaLiaClaptonAccount.GetMachineCode <> objClaptonAccount.MachineCode Then
            Me.SetStatusError("Machine Code Mismatch")
            Exit Sub
        End If

        'We can now enable the giveback license
        Me.btnGiveBackLicense.Enabled = True
        'Sixth: check the expire date
        If Now > objClaptonAccount.NextExpirationDate AndAlso Not objClaptonAccount.HasFeatureDeveloperMode Then
            Me.SetStatusLine(1, "Your license has expired.", Color.Red)
            Me.SetStatusLine(2, "Please update your license.", Color.Red)
            Me.ClaptonStatus = VeltaLiaClaptonStatus.Expired
            Exit Sub
        End If

        'The license is valid!
        dateExpires = objClaptonAccount.NextExpirationDate
        ' Days truncates toward zero. An expiration 15 days and 23 hours away shows 15 days and
        ' turns the line red, because 15 is within the threshold of 15 or fewer.
        intDays = dateExpires.Subtract(Now).Days
        Me.SetStatusLine(1, "Your current license expires on " + SwDate.Format(objClaptonAccount.NextExpirationDate, "mm/dd/yyyy"), Color.Black)
        Me.SetStatusLine(2, "You have " + CStr(intDays) + " days left before you need to update the license.", Color.Black)
        If intDays <= 15 Then Me.lblStatus2.ForeColor = Color.Red
        Me.ClaptonStatus = VeltaLiaClaptonStatus.Valid
    End Sub
    ''' <summary>
    ''' Only ValidatedOK counts as success for the update and give-back buttons. Only
    ''' ValidationFailedDisable writes a disable message into the local file.
    ''' </summary>
    Private Enum ValidateResults
        Unknown
        NoConnectionAvailable
        ValidatedOK
        ValidationFailedLocal
        ValidationFailedDisable
    End Enum
    ''' <summary>
    ''' Returns the outcome and passes error text back through strError, prefixed at the end
    ''' whenever it is non-empty. A Nothing server license is always read as no connection, whatever
    ''' error text the client set.
    ''' </summary>
    Private Function ValidateCurrentLicenseWithServer(ByRef strError As String) As ValidateResults
        Dim objLocalLicense As VeltaLiaClaptonAccount
        Dim objServerLicense As VeltaLiaClaptonAccount
        Dim eResult As ValidateResults = ValidateResults.Unknown
        strError = String.Empty
        VeltaLiaClaptonAccount.RecordError("Validate Current License With Server...")
        'First, get the local license
        objLocalLicense = New VeltaLiaClaptonAccount
        strError = objLocalLicense.LoadLocally
        If strError <> String.Empty Then
            eResult = ValidateResults.ValidationFailedLocal
            GoTo Validate_Exit
        End If

        'Second, get the server license
        objServerLicense = Me.SwtClient.GetLicenseAccount(objLocalLicense.LicenseAccountNumber, strError)
        If objServerLicense Is Nothing Then
            eResult = ValidateResults.NoConnectionAvailable
            GoTo Validate_Exit
        End If

        'Third, test the account numbers
        If objLocalLicense.CustomerAccountNumber <> objServerLicense.CustomerAccountNumber Then
            strError = "Invalid Customer Account Number"
            eResult = ValidateResults.ValidationFailedLocal
            GoTo Validate_Exit
        End If
        'Fourth, test the unique code
        'if the code does not match, count the failure and save locally
        If objLocalLicense.SynchGuid <> objServerLicense.SynchGuid AndAlso Not objLocalLicense.HasFeatureDeveloperMode Then
            VeltaLiaClaptonAccount.RecordError("Invalid Synch Code. Local: '" + objLocalLicense.SynchGuid.ToString + "', Server: '" + objServerLicense.SynchGuid.ToString + "'")
            If objLocalLicense.NumSynchFails >= 2 Then
                strError = "Invalid Synch Code"
                eResult = ValidateResults.ValidationFailedDisable
                GoTo Validate_Exit
            End If
            objLocalLicense.NumSynchFails += 1
        Else
            objLocalLicense.NumSynchFails = 0
        End If
        ' The counter is saved before the machine code check, so it persists even when that check
        ' fails. The disable path instead jumps past this save and is saved at Validate_Exit along
        ' with the disable message.
        objLocalLicense.SaveLocally()
        'Fifth:  Make sure the machine code matches
        If objLocalLicense.MachineCode = objServerLicense.MachineCode Then
            If Not objServerLicense.LicenseIsActive Then
                strError = "Inactive License Account"
                eResult = ValidateResults.ValidationFailedDisable
            Else
                eResult = ValidateResults.ValidatedOK
            End If
        Else
            strError = "Invalid Machine Code"
            eResult = ValidateResults.ValidationFailedDisable
        End If

Validate_Exit:
        ' Stores the failure text as the local DisableMessage so the next local check reports it;
        ' other failure results leave the file unchanged.
        If eResult = ValidateResults.ValidationFailedDisable Then
            objLocalLicense.DisableMessage = strError
            objLocalLicense.SaveLocally()
            VeltaLiaClaptonAccount.RecordError("License Validation Failed: " + strError)
        End If
        If strError <> String.Empty Then strError = "Unable to validate license on server: " + strError
        Return eResult
    End Function
    ''' <summary>
    ''' The user logs in through a login dialog, the server registers this machine and returns a
    ''' registration index, and the license fetched by that index is saved locally. An index of 0
    ''' means registration failed. Cancelling the login leaves everything unchanged.
    ''' </summary>
    Private Sub btnRegisterLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegisterLicense.Click
        Dim objLicense As VeltaLiaClaptonAccount
        Dim intRegistrationIndex As Int32
        Dim strError As String = String.Empty
        Dim frmSwtLogin As New VeltaLiaFormSwtLogin
        Dim objUser As VeltaLiaUserNode

        frmSwtLogin.Initialize(True, "~~~", "~~~")
        If frmSwtLogin.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

        SwForm.HourglassOn(Me)
        objUser = frmSwtLogin.User
        intRegistrationIndex = Me.SwtClient.RegisterLicense(objUser, frmSwtLogin.Password, frmSwtLogin.PassCode, VeltaLiaClaptonAccount.GetMachineCode, My.Computer.Name, strError)
        If intRegistrationIndex = 0 Then GoTo Command_Error

        objLicense = Me.SwtClient.GetLicenseAccount(intRegistrationIndex, strError)
        strError = objLicense.SaveLocally
        If strError <> String.Empty Then GoTo Command_Error

        SwForm.HourglassOff(Me)
        VeltaLiaMessageBox.ShowMessage("Thank you for using our product.  Your license has been registered successfully.")
        ' Clears the stored give-back passcode, so the unlicensed notice from an earlier give-back
        ' no longer appears.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Application", "GiveBackPasscode", String.Empty)
        Me.User = objUser
        ' This may switch the network root and restart the application before the form closes.
        Me.CheckStartPath()
        Me.Close()
        Exit Sub

Command_Error:
        SwForm.HourglassOff(Me)
        If strError <> String.Empty Then
            strError = "Unable to register license: " + strError
            VeltaLiaMessageBox.ShowError(strError)
        End If
    End Sub
    ''' <summary>
    ''' Validation must return ValidatedOK before the refresh runs. Any other result goes to
    ''' Command_Error, where the local recheck shows any disable message that validation saved.
    ''' Failures to sync the user tables are shown only in developer mode.
    ''' </summary>
    Private Sub btnUpdateLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateLicense.Click
        Dim strError As String = String.Empty
        SwForm.HourglassOn(Me)

        If Me.ValidateCurrentLicenseWithServer(strError) <> ValidateResults.ValidatedOK Then GoTo Command_Error

        strError = Me.RefreshLicense("Refreshed")
        If strError <> String.Empty Then GoTo Command_Error

        SwForm.HourglassOff(Me)
        VeltaLiaMessageBox.ShowMessage("Your license has been updated successfully.")
        Me.CheckLocalLicense()
        ' With a network, the full user lists are synced. Without one, only a local-only
        ' installation syncs its licensed user; otherwise no sync is attempted.
        If VeltaLiaGlobals.Current.NetworkAvailable Then
            strError = VeltaLiaUserManager.SynchUserLists
            If strError <> String.Empty AndAlso VeltaLiaGlobals.Current.DeveloperMode Then VeltaLiaMessageBox.ShowError("Unable to Synch User Tables: " + strError)
        Else
            If VeltaLiaGlobals.Current.LocalOnly Then
                strError = VeltaLiaUserManager.SynchLicensedUser
                If strError <> String.Empty AndAlso VeltaLiaGlobals.Current.DeveloperMode Then VeltaLiaMessageBox.ShowError("Unable to Synch User Tables: " + strError)
            End If
        End If
        Me.CheckStartPath()
        Exit Sub

Command_Error:
        Me.CheckLocalLicense()
        SwForm.HourglassOff(Me)
        If strError <> String.Empty Then
            strError = "Unable to update license: " + strError
            VeltaLiaMessageBox.ShowError(strError)
        End If
    End Sub
    ''' <summary>
    ''' Reads the local license without checking for a load error, then asks the server for the
    ''' start path of its customer account. When a non-empty path differs from the current network
    ''' root, it switches the root, turns off local-only mode in the INI file and restarts the
    ''' application. The server error text is returned.
    ''' </summary>
    Private Function CheckStartPath() As String
        Dim strError As String = String.Empty
        Dim strPath As String
        Dim objSwtClient As New VeltaLiaClientSwt()
        Dim objClaptonAccount As New VeltaLiaClaptonAccount
        objClaptonAccount.LoadLocally()
        strPath = objSwtClient.GetStudioStartPath(objClaptonAccount.CustomerAccountNumber, strError)
        If strPath <> String.Empty AndAlso VeltaLiaGlobals.Current.NetworkRootPath <> strPath Then
            VeltaLiaGlobals.Current.SetNetworkRoot(strPath)
            VeltaLiaGlobals.Current.IniFile.WriteEntry("Application", "LocalOnly", "False")
            VeltaLiaMessageBox.ShowMessage("Aldenor Studio will now restart to allow these changes to take effect.")
            System.Windows.Forms.Application.Restart()
        End If
        Return strError
    End Function
    ''' <summary>
    ''' Loads the local license, asks the server to refresh it under the given transaction type,
    ''' fetches the updated copy and saves that copy over the local file. It returns an empty string
    ''' on success, or the first error, which is also logged.
    ''' </summary>
    Private Function RefreshLicense(ByVal strTransactionType As String) As String
        Dim objLocalLicense As VeltaLiaClaptonAccount
        Dim objServerLicense As VeltaLiaClaptonAccount
        Dim strError As String = String.Empty

        '***********************
        '***** -1- Get the current license locally
        VeltaLiaClaptonAccount.RecordError("Refreshing License")
        objLocalLicense = New VeltaLiaClaptonAccount
        strError = objLocalLicense.LoadLocally
        If strError <> String.Empty Then
            VeltaLiaClaptonAccount.RecordError("Unable to load license locally in RefreshLicense: " + strError)
            Return strError
        End If

        '***********************
        '***** -2- Refresh the license on the server
        '***********************
        Me.SwtClient.RefreshLicense(objLocalLicense, strTransactionType, strError)
        If strError <> String.Empty Then
            VeltaLiaClaptonAccount.RecordError("Unable to refresh in RefreshLicense: " + strError)
            Return strError
        End If

        '***********************
        '***** -3- Get the updated license from the server
        '***********************
        objServerLicense = Me.SwtClient.GetLicenseAccount(objLocalLicense.LicenseAccountNumber, strError)
        If strError <> String.Empty Then
            VeltaLiaClaptonAccount.RecordError("Unable to load get the server license in RefreshLicense: " + strError)
            'Try it again
            objServerLicense = Me.SwtClient.GetLicenseAccount(objLocalLicense.LicenseAccountNumber, strError)
            If strError <> String.Empty Then
                VeltaLiaClaptonAccount.RecordError("Unable to load get the server license second time in RefreshLicense: " + strError)
                Return strError
            End If
        End If

        '***********************
        '***** -4- Save the license locally
        '***********************
        objServerLicense.NumSynchFails = objLocalLicense.NumSynchFails
        strError = objServerLicense.SaveLocally
        If strError <> String.Empty Then
            VeltaLiaClaptonAccount.RecordError("Unable to save license locally in RefreshLicense: " + strError)
            Return strError
        End If

        VeltaLiaClaptonAccount.RecordError("License Refreshed")
        Return String.Empty
    End Function
    ''' <summary>
    ''' Requires a successful server validation, then asks the server for a passcode in exchange for
    ''' the local license. An empty passcode counts as failure. On success the local license is
    ''' removed and the passcode is stored in the INI file, where the unlicensed branch of
    ''' CheckLocalLicense shows it. The application then exits.
    ''' </summary>
    Private Sub btnGiveBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGiveBackLicense.Click
        Dim objLicense As VeltaLiaClaptonAccount
        Dim strPasscode As String
        Dim strError As String = String.Empty
        SwForm.HourglassOn(Me)

        If Me.ValidateCurrentLicenseWithServer(strError) <> ValidateResults.ValidatedOK Then GoTo Command_Error

        objLicense = New VeltaLiaClaptonAccount
        strError = objLicense.LoadLocally
        If strError <> String.Empty Then GoTo Command_Error

        strPasscode = Me.SwtClient.GiveBackLicense(objLicense, strError)
        If strPasscode = String.Empty Then GoTo Command_Error

        VeltaLiaClaptonAccount.RemoveLicense()
        SwForm.HourglassOff(Me)
        VeltaLiaMessageBox.ShowMessage("Your license has been removed." + vbCrLf + vbCrLf + "        The passcode is: " + strPasscode + vbCrLf + vbCrLf + "You can use this passcode to license any other machine.")
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Application", "GiveBackPasscode", strPasscode)
        System.Windows.Forms.Application.Exit()

Command_Error:
        SwForm.HourglassOff(Me)
        If strError <> String.Empty Then
            strError = "Unable to give back license: " + strError
            VeltaLiaMessageBox.ShowError(strError)
        End If
    End Sub
End Class
End Namespace
