' Runs the licensing dialog. On load it asks Clapton for the machine's reference number and
' license state, fills the status labels, and stores in each action button's Tag whether that
' action is allowed. The two connection option handlers turn those Tags into Enabled states.
' Online buttons open vendor pages through ShellExecute, adding the reference number where needed,
' while manual controls call Clapton directly with the typed values. A manual give-back code is
' kept in DsGiveBack.txt so a later load can show it again while the machine is unlicensed.
Option Strict Off
Option Explicit On
Imports Aldenor.IO
Imports System.Runtime.InteropServices
Friend Class frmLicenseDS
	Inherits System.Windows.Forms.Form


	'-- Constants

	Private Const STR_URLSWT As String = "http://www.vendor.example/clients/auto_login.asp"

	'-- Members

	Private intCountdown As Short
	''' <summary>
	''' Set to True when licensing succeeds, either on load or through manual registration.
	''' </summary>
	Private fLicensed As Boolean

	''' <summary>
	''' Win32 ShellExecute through the ANSI entry point; with the "open" verb it hands a URL to the
	''' system's default handler.
	''' </summary>
	Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

	'-- Methods

	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		' Hide does not raise Closed, so this path calls Reset itself.
		Clapton.Reset()
		Me.Hide()
	End Sub

	''' <summary>
	''' Close, as called after manual registration or give-back, raises this event, so those paths
	''' are reset here.
	''' </summary>
	Private Sub frmLicense_Closed(ByVal eventSender As System.Object, _
	ByVal eventArgs As System.EventArgs) Handles Me.Closed

		Clapton.Reset()

	End Sub

	Private Sub frmLicense_Load(ByVal eventSender As System.Object, _
	ByVal eventArgs As System.EventArgs) Handles Me.Load


		' Local variables
		Dim tmpDays As Long
		Dim lngCountdown As Integer
		Dim lngError2 As Integer
		Dim strReference As String
		Dim strGiveBack As String


		strReference = String.Empty
		strGiveBack = String.Empty

		lblSWT.Text = "100 Example Street" & vbCrLf & "Anytown, ST  00000" & vbCrLf & "555-555-0100" & vbCrLf & "support@vendor.example"


		cmdNewAuto.Tag = False
		cmdUpdateAuto.Tag = False
		cmdGiveBackAuto.Tag = False
		cmdGiveBackManual.Tag = False
		cmdRegisterManual.Tag = True
		' Reset and IsReusableRef are applied before the first query; each of GetReference and
		' RequestLicence below is preceded by its own QueryLicenseInfo.
		Clapton.Reset()
		Clapton.IsReusableRef = True

		Clapton.QueryLicenseInfo()
		lngError2 = Clapton.GetReference(strReference)
		' Application.Exit only starts shutdown and returns, so the rest of Load still runs and
		' txtRefNum receives whatever reference came back.
		If lngError2 = -2147217390 Then
			MessageBox.Show("Designer Suite 2005 has not been properly installed.  Please reinstall and try again.", "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Application.Exit()
		End If
		txtRefNum.Text = strReference


		Clapton.QueryLicenseInfo()
		lngError2 = Clapton.RequestLicence(lngCountdown, 0)

		' The return code picks the branch, and 0 is treated as licensed.
		Select Case lngError2
			Case 0
				fLicensed = True
				cmdDemo.Visible = False
				' An EndDate after today gives a day count. For example, an EndDate ten days away
				' gives tmpDays = 10, which is at most 15, so the count turns red. Only this case
				' enables update and both give-back actions.
				If Clapton.EndDate > Today Then
					tmpDays = DateDiff(DateInterval.Day, Today, Clapton.EndDate)
					Me.lblStatus1.Text = "Your current license expires on " & Clapton.EndDate
					Me.lblStatus2.Text = "You have " & tmpDays & " days left before you need to update the license."
					If tmpDays <= 15 Then
						Me.lblStatus2.ForeColor = System.Drawing.Color.Red
					End If
					cmdUpdateAuto.Tag = True
					cmdGiveBackAuto.Tag = True
					cmdGiveBackManual.Tag = True
				Else
					lblStatus1.Text = "Your current license is active."
					lblStatus2.Text = ""
				End If
				' An empty save clears any earlier give-back code, so it is not shown again once
				' the machine is licensed.
				SaveGiveBackCode("")
			Case -2147217389
				lblStatus1.Text = "Designer Suite 2002 is not currently licensed on this machine."
				lblStatus1.ForeColor = System.Drawing.Color.Red
				' Shows the code saved by cmdGiveBackManual_Click so the user can still enter it
				' on the web site; an empty result shows nothing.
				strGiveBack = LoadGiveBackCode()
				If strGiveBack <> "" Then
					lblStatus2.Text = "Last Give Back Code: " & strGiveBack
				Else
					lblStatus2.Text = ""
				End If
				' Only a new license is offered in this state.
				cmdNewAuto.Tag = True
			Case -2147217386
				MsgBox("Your licence has expired.", MsgBoxStyle.Information, "Expired License")
				lblStatus1.Text = "Your license has expired."
				lblStatus1.ForeColor = System.Drawing.Color.Red
				lblStatus2.Text = ""
				cmdUpdateAuto.Tag = True
			Case -2147217403
				MsgBox("Your system date has changed.  Please reset your system clock before continuing.", MsgBoxStyle.Information, "Invalid System Date")
				lblStatus1.Text = "The system date has changed."
				lblStatus2.Text = "Please reset your system clock or remove your license before continuing."
				lblStatus1.ForeColor = System.Drawing.Color.Red
				lblStatus2.ForeColor = System.Drawing.Color.Red
				' This is the only branch that shows cmdRemove. No Tag is set here, so only manual
				' registration stays allowed.
				cmdRemove.Visible = True
			Case Else
				MsgBox("License Error: " & lngError2 & vbLf & vbCr & "Please Contact Aldenor Technologies, Inc. immediatley", MsgBoxStyle.Information, "License Error")
				lblStatus1.Text = "License Error: " & lngError2
				lblStatus2.Text = "Please contact Aldenor Technologies immediately."
				lblStatus1.ForeColor = System.Drawing.Color.Red
				lblStatus2.ForeColor = System.Drawing.Color.Red
				cmdDemo.Enabled = False
				cmdDemo.Visible = False
		End Select
		' Called directly to apply the Tags as the connected-mode layout; the handler never reads
		' its arguments, so Nothing is fine.
		Call optConnectedToInternet_CheckedChanged(Nothing, Nothing)
	End Sub

	Private Sub optConnectedToInternet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConnectedToInternet.CheckedChanged
		' Tag holds a Boolean as Object, and Option Strict Off lets it convert implicitly to
		' Enabled.
		cmdNewAuto.Enabled = cmdNewAuto.Tag
		cmdUpdateAuto.Enabled = cmdUpdateAuto.Tag
		cmdGiveBackAuto.Enabled = cmdGiveBackAuto.Tag
		txtRefNum.Enabled = False
		txtLicenseKey.Enabled = False
		cmdRegisterManual.Enabled = False
		cmdGiveBackManual.Enabled = False
	End Sub

	Private Sub optNotConnectedToInternet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNotConnectedToInternet.CheckedChanged
		cmdNewAuto.Enabled = False
		cmdUpdateAuto.Enabled = False
		cmdGiveBackAuto.Enabled = False
		txtRefNum.Enabled = True
		txtLicenseKey.Enabled = True
		' Registration needs both its Tag and a key of exactly 99 characters, the same test
		' txtLicenseKey_TextChanged uses.
		cmdRegisterManual.Enabled = CBool(cmdRegisterManual.Tag) And Len(txtLicenseKey.Text) = 99
		cmdGiveBackManual.Enabled = CBool(cmdGiveBackManual.Tag)
	End Sub

	Private Sub txtLicenseKey_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLicenseKey.TextChanged
		' Enables only when the Tag allows it, so a full-length key cannot turn registration on in
		' a state that forbids it; any other length disables it.
		If Len(txtLicenseKey.Text) = 99 Then
			If CBool(cmdRegisterManual.Tag) Then
				cmdRegisterManual.Enabled = True
			End If
		Else
			cmdRegisterManual.Enabled = False
		End If
	End Sub

	Private Sub cmdNewAuto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNewAuto.Click
		Dim lngError As Integer
		' Unlike update and give-back, no reference number is added to this URL.
		lngError = ShellExecute(Me.Handle.ToInt32, "open", "http://www.vendor.example/clients/auto_login.asp?cmdGoto=login&cmdAction=licensenew", vbNullString, vbNullString, vbNormalFocus)
	End Sub

	Private Sub cmdUpdateAuto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdateAuto.Click
		Dim lngError As Integer
		Dim strRefNum As String

		strRefNum = String.Empty
		' The reference is read fresh from Clapton, not from txtRefNum, which is editable in
		' offline mode.
		lngError = Clapton.GetReference(strRefNum)
		lngError = ShellExecute(Me.Handle.ToInt32, "open", "http://www.vendor.example/clients/auto_login.asp?cmdGoto=login&cmdAction=licenseupdate&cmdRefNum=" & strRefNum, vbNullString, vbNullString, vbNormalFocus)
	End Sub

	Private Sub cmdGivebackAuto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGiveBackAuto.Click
		Dim lngError As Integer
		Dim strRefNum As String

		strRefNum = String.Empty
		' Cancel stops before the page is opened. This handler changes nothing locally; the
		' give-back itself is done on the web page.
		If MessageBox.Show("Are you sure you want to unlicense this computer?", "Designer Suite 2005", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
			Exit Sub
		End If
		lngError = Clapton.GetReference(strRefNum)
		lngError = ShellExecute(Me.Handle.ToInt32, "open", "http://www.vendor.example/clients/auto_login.asp?cmdGoto=login&cmdAction=licensegiveback&cmdRefNum=" & strRefNum, vbNullString, vbNullString, vbNormalFocus)
	End Sub

	Private Sub cmdRegisterManual_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRegisterManual.Click
		Dim lngError As Integer
		' The values come from the text boxes, so whatever is typed in txtRefNum offline is what
		' gets sent. Any nonzero return is reported as an invalid key.
		lngError = Clapton.SetLicence(Me.txtRefNum.Text, Me.txtLicenseKey.Text)

		Select Case lngError
			Case 0
				MsgBox("Thank you for using Designer Suite 2005.", MsgBoxStyle.Information, "Licensing Complete")
				fLicensed = True
				Me.Close()
			Case Else
				MsgBox("The License Key you entered is not valid.  Please check for typing errors and try again.", MsgBoxStyle.Information, "License Key Invalid")
		End Select
	End Sub

	Private Sub cmdGiveBackManual_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGiveBackManual.Click
		Dim lngError As Integer
		Dim strGiveBack As String

		strGiveBack = String.Empty
		If MessageBox.Show("Are you sure you want to unlicense this computer?", "Designer Suite 2005", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
			Exit Sub
		End If
		' GivebackLicence fills strGiveBack ByRef. On 0 the code is shown, written to the labels
		' and saved, then the form closes; on failure the form stays open.
		lngError = Clapton.GivebackLicence(strGiveBack)

		If lngError = 0 Then
			MsgBox("Your Give Back code is: " & vbCrLf & strGiveBack & vbCrLf & "You will need to enter this number into the Aldenor Technologies, Inc. Licensing Web Site to complete the operation.", MsgBoxStyle.Information, "Computer Unlicensed")

			lblStatus1.Text = "Your Give Back Code is: " & strGiveBack
			lblStatus2.Text = "Go to the Aldenor Web Site to convert this to a new Pass Code"

			SaveGiveBackCode(strGiveBack)
		Else
			MsgBox("There was an error giving back the license ", MsgBoxStyle.Information, "License Not Given Back")
			Exit Sub
		End If
		Me.Close()
	End Sub


	Private Sub cmdRemove_Click(ByVal eventSender As System.Object, _
	ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click

		' Local variables
		Dim lngError As Integer

		' Reached only from the date-change branch. The form resets and hides whatever this
		' returns.
		lngError = Clapton.RemoveLicence("", 0)
		Clapton.Reset()
		Me.Hide()
	End Sub

	''' <summary>
	''' Writes the code to DsGiveBack.txt under the folder SwFile resolves for the machine
	''' environment path type. Passing "" stores an empty code, which the load handler treats as
	''' none.
	''' </summary>
	Private Sub SaveGiveBackCode(ByRef strGiveBackCode As String)
		Dim retval As String
		retval = SwFile.FileWriteAll(SwFile.FileSpecWithTrailingSlash(SwFile.ApplicationPath(SwFile.ApplicationPathType.AppPathMachineEnvironmentWindows)) & "DsGiveBack.txt", strGiveBackCode)

	End Sub

	''' <summary>
	''' Reads the same path that SaveGiveBackCode writes and returns FileReadAll's result; the load
	''' handler treats "" as no saved code.
	''' </summary>
	Private Function LoadGiveBackCode() As String
		Dim FilePath As String
		Dim retval As String
		FilePath = SwFile.FileSpecWithTrailingSlash(SwFile.ApplicationPath(SwFile.ApplicationPathType.AppPathMachineEnvironmentWindows)) & "DsGiveBack.txt"
		retval = ""
		Return SwFile.FileReadAll(FilePath, retval)

	End Function

End Class
