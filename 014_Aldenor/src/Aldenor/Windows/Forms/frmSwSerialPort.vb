' Shows a form where the user picks serial port settings, and converts between the form's controls
' and an IO.SwSerialPortParameters object. Initialize fills the combo boxes once, guarded by the
' Initialized flag. It runs from the Load event and again from the SerialPortParameters setter,
' whichever comes first. Reading the property builds a fresh parameters object from the current
' selections. The OK and Cancel buttons both only hide the form, and the radio buttons enable the
' phone number controls only in modem mode.
Namespace Aldenor.Windows.Forms
''' <summary>
''' Display a form to prompt the user for the comm options
''' </summary>
Public Class frmSwSerialPort
    ''' <summary>
    ''' Guards Initialize so the lists are filled only once; without it, a Load after the setter has
    ''' run would add every item a second time.
    ''' </summary>
    Dim mboolInitialized As Boolean

    Public Property Initialized() As Boolean
        Get
            Return mboolInitialized
        End Get
        Set(ByVal value As Boolean)
            mboolInitialized = value
        End Set
    End Property

    Private Sub frmSwSerialPort_Load( _
      ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialize()
    End Sub ' frmSwSerialPort_Load

    ''' <summary>
    ''' Returns an empty string on every path shown; the early return keeps a second call from
    ''' duplicating the list items.
    ''' </summary>
    Public Function Initialize() As String
        ' Add any initialization here
        ' Return any error message
        Dim strErrMsg As String = String.Empty
        If Initialized Then Return strErrMsg
        ' Populate the comm port options
        ' Get the com ports on the system
        Dim intPort As Integer
        ' Re-reads the system port list on each pass; with no ports the box stays empty and no
        ' index is selected.
        For intPort = 0 To My.Computer.Ports.SerialPortNames.Count - 1
            cbxPortName.Items.Add(My.Computer.Ports.SerialPortNames(intPort))
        Next intPort
        ' Select the first one
        If cbxPortName.Items.Count > 0 Then
            cbxPortName.SelectedIndex = 0
        End If

        ' Add the allowable baud rates
        cbxBaudRate.Items.AddRange(New String() {"300", "1200", "2400", "4800", "9600", "19200", _
                                                  "38400", "57600", "115200"})
        ' Add the allowable data bits
        cbxDataBits.Items.AddRange(New String() {"5", "6", "7", "8"})

        ' Add the parity options
        cbxParity.Items.Add(New SwListBoxItem("Even", "2"))
        ' Items are listed alphabetically, not by value, so the stored value and not the list
        ' index is what the getter and setter use.
        cbxParity.Items.Add(New SwListBoxItem("Mark", "3"))
        cbxParity.Items.Add(New SwListBoxItem("None", "0"))
        cbxParity.Items.Add(New SwListBoxItem("Odd", "1"))
        cbxParity.Items.Add(New SwListBoxItem("Space", "4"))
        ' Add the stop bits options
        cbxStopBits.Items.Add(New SwListBoxItem("None", "0"))
        ' The display text and the stored value differ, e.g. "1.5" is stored as "3", so code must
        ' go through the item value.
        cbxStopBits.Items.Add(New SwListBoxItem("One", "1"))
        cbxStopBits.Items.Add(New SwListBoxItem("1.5", "3"))
        cbxStopBits.Items.Add(New SwListBoxItem("Two", "2"))

        ' Add the handshake options
        cbxHandshake.Items.Add(New SwListBoxItem("None", "0"))
        cbxHandshake.Items.Add(New SwListBoxItem("RTS", "2"))
        cbxHandshake.Items.Add(New SwListBoxItem("RTS/XOnXoff", "3"))
        cbxHandshake.Items.Add(New SwListBoxItem("XOn/XOff", "1"))

        ' Add the new line options
        cbxNewLine.Items.Add(New SwListBoxItem("CR", Chr(13)))
        cbxNewLine.Items.Add(New SwListBoxItem("CR/LF", Chr(13) & Chr(10)))
        ' Mark as initialized
        Initialized = True
        Return strErrMsg
    End Function ' Initialize

    Public Property SerialPortParameters() As IO.SwSerialPortParameters
        Get
            ' A new object is built on each read, so changing the returned object does not change
            ' the form.
            Dim SerialPortParam As New IO.SwSerialPortParameters
            SerialPortParam.PortName = cbxPortName.Text
            ' The baud rate and data bits come from the combo box text, so a blank box passes an
            ' empty string to Parse.
            SerialPortParam.BaudRate = Types.SwInteger.Parse(cbxBaudRate.Text, 0, "")
            SerialPortParam.DataBits = Types.SwInteger.Parse(cbxDataBits.Text, 0, "")
            SerialPortParam.Parity = Windows.Forms.SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbxParity)
            SerialPortParam.StopBits = Windows.Forms.SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbxStopBits)
            SerialPortParam.Handshake = Windows.Forms.SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbxHandshake)
            SerialPortParam.NewLine = Windows.Forms.SwComboBox.GetSelectedSwListBoxItemValue(cbxNewLine)
            ' Anything other than modem being checked counts as Direct, including neither radio
            ' being checked.
            If optConnectModem.Checked Then
                SerialPortParam.ConnectionType = IO.SwSerialPortParameters.SerialConnectionType.Modem
            Else
                SerialPortParam.ConnectionType = IO.SwSerialPortParameters.SerialConnectionType.Direct
            End If
            ' The phone number is copied even in direct mode, when its text box is disabled.
            SerialPortParam.PhoneNumber = txtModemPhoneNumber.Text
            Return SerialPortParam
        End Get
        Set(ByVal value As IO.SwSerialPortParameters)
            ' Initialize the form
            Initialize()
            ' Set the values for all the switches
            Windows.Forms.SwComboBox.SetText(cbxPortName, value.PortName)
            Windows.Forms.SwComboBox.SetText(cbxBaudRate, value.BaudRate)
            Windows.Forms.SwComboBox.SetText(cbxDataBits, value.DataBits)
            Windows.Forms.SwComboBox.SetValueText(cbxParity, value.Parity, False, "")
            Windows.Forms.SwComboBox.SetValueText(cbxStopBits, value.StopBits, False, "")
            Windows.Forms.SwComboBox.SetValueText(cbxHandshake, value.Handshake, False, "")
            Windows.Forms.SwComboBox.SetValueText(cbxNewLine, value.NewLine, False, "")
            ' A connection type that is neither value leaves the radio buttons as they were.
            Select Case value.ConnectionType
                Case IO.SwSerialPortParameters.SerialConnectionType.Direct
                    optConnectDirect.Checked = True
                Case IO.SwSerialPortParameters.SerialConnectionType.Modem
                    optConnectModem.Checked = True
            End Select
            txtModemPhoneNumber.Text = value.PhoneNumber

        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Hiding rather than closing keeps the controls alive, so the caller can still read
        ' SerialPortParameters afterward.
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel behaves the same as OK here: the selections are kept and the form is only hidden.
        Me.Hide()
    End Sub

    Private Sub optConnectDirect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConnectDirect.CheckedChanged
        EnableDisableControls()
    End Sub

    Private Sub optConnectModem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConnectModem.CheckedChanged
        EnableDisableControls()
    End Sub

    Private Sub EnableDisableControls()
        ' Both radio handlers call this, so it runs on every change of either button.
        lblModemPhoneNumber.Enabled = optConnectModem.Checked
        txtModemPhoneNumber.Enabled = optConnectModem.Checked
    End Sub
End Class
End Namespace
