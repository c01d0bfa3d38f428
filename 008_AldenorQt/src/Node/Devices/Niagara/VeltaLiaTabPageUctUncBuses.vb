Imports Aldenor.Qt.Node.Generic
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Windows.Forms


Namespace Node.Devices.Niagara
Partial Public Class VeltaLiaTabPageUctUncBuses
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl


#Region "State data"

    Private mvarIsDirty As Boolean                              'Flag to indicate if property page has changed data

    Public Property IsDirty() As Boolean
        Get
            Return mvarIsDirty
        End Get
        Set(ByVal value As Boolean)
            mvarIsDirty = value
            ' The Apply button is enabled exactly while there are unsaved changes.
            Me.btnApplyChanges.Enabled = value
        End Set
    End Property


    Private lblCom() As Label                     'Labels for COM ports document into indexed array
    Private cbxCom() As ComboBox                  'ComboBoxes for COM ports document into indexed array
    Private lblDescription() As Label             'Labels for port description (RS-232 or RS-485) into indexed array

#End Region


#Region "Helper functions"

    Function NiagaraDeviceNode() As VeltaLiaNiagaraDeviceNode
        ' This depends on an implicit conversion of QtNode, so the page must be hosted on a
        ' VeltaLiaNiagaraDeviceNode.
        Return Me.QtNode
    End Function

#End Region

#Region " Overridden IQtPropertyPage methods"

    ''' <summary>
    ''' Tell the property grid if we have any changes to save
    ''' </summary>
    Public Overrides Function IsPageDirty() As Boolean
        Return Me.IsDirty
    End Function

    ''' <summary>
    ''' InitializeControls must run first, because it builds the arrays and combo items that
    ''' LoadPropertiesFromNode writes into.
    ''' </summary>
    Public Overrides Function LoadPageFromNode() As String

        'Initialize the controls
        InitializeControls()

        'Initialize the data from the node
        LoadPropertiesFromNode()

        Return String.Empty
    End Function

    Public Overrides Function SavePageToNode() As String
        'This is called externally to save the data
        SavePropertiesToNode()
        Return String.Empty
    End Function

    Public Overrides Function ValidatePage() As Boolean
        'For now, assume valid.
        Return True
    End Function

    'This gets called when the user clicks Apply, but stays on the page
    ' instead of switching to another tab.
    Public Overrides Function ConfirmSave() As Boolean
        'Don't ask a question, just save
        Return IsDirty
    End Function

#End Region


#Region "Initialization"

    Private Sub InitializeControls()

        'Intialize boxes and labels housed in indexed arrays
        Me.lblCom = New Label() {Nothing, lblCom1, lblCom2, lblCom3, lblCom4, lblCom5, lblCom6, lblCom7}
        ' Index 0 is left empty in all three arrays so that the index equals the COM port number,
        ' 1 through 7.
        Me.cbxCom = New ComboBox() {Nothing, cbxCom1, cbxCom2, cbxCom3, cbxCom4, cbxCom5, cbxCom6, cbxCom7}
        Me.lblDescription = New Label() {Nothing, lblDescription1, lblDescription2, lblDescription3, lblDescription4, lblDescription5, lblDescription6, lblDescription7}

        Dim cbx As ComboBox
        For Each cbx In Me.cbxCom
            ' Slot 0 is Nothing and is skipped. Emptying the boxes makes PopulateComPortComboBox
            ' rebuild them on the next load, because it only skips the rebuild when items already
            ' exist.
            If Not cbx Is Nothing Then cbx.Items.Clear()
        Next

        'Fill the dropdown list with port configurations
        PopulatePortConfigurationComboBox()

    End Sub

    Public Function GetSelectedPortConfiguration() As VeltaLiaNiagaraUncPortConfiguration
        Return SwComboBox.GetSelectedSwListBoxItemIntegerValue(Me.cbxPortConfiguration)
    End Function

    Public Sub SetSelectedPortConfiguration(ByVal intConfig As VeltaLiaNiagaraUncPortConfiguration)
        SwComboBox.SelectSwListBoxItemIntegerValue(Me.cbxPortConfiguration, intConfig)
    End Sub

    Private Sub cbxPortConfiguration_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxPortConfiguration.SelectedIndexChanged
        ' This rebuilds the COM boxes for the new configuration. A rebuilt box drops back to "--
        ' Not in Use --".
        ConfigureComPortControls()
        Me.IsDirty = True
    End Sub

    'General subroutine to get a bus type from a COM port combobox
    'Here it is, since the Niagara page ans the Bacnet page have a slightly differnt version of this.
    Public Function GetComPortComboBoxValue(ByVal cbx As ComboBox) As VeltaLiaBusType
        Return SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbx)
    End Function

    Public Function SetComPortComboBoxValue(ByVal cbx As ComboBox, ByVal intBusType As VeltaLiaBusType) As Boolean
        Return SwComboBox.SelectSwListBoxItemIntegerValue(cbx, intBusType)
    End Function

#End Region

#Region " Event Handlers "
    Private Sub chk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBacnetEthernet.CheckedChanged, _
    chkBacnetIp.CheckedChanged, chkModem.CheckedChanged, chkModbusEthernetTcp.CheckedChanged, _
    chkLonWorks.CheckedChanged
        ' Programmatic changes during loading also reach this handler.
        Me.IsDirty = True
    End Sub

    Private Sub cbxCom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxCom1.SelectedIndexChanged, _
    cbxCom2.SelectedIndexChanged, cbxCom3.SelectedIndexChanged, cbxCom4.SelectedIndexChanged, _
    cbxCom5.SelectedIndexChanged, cbxCom6.SelectedIndexChanged, _
    cbxCom7.SelectedIndexChanged
        Me.IsDirty = True
    End Sub
#End Region

    'Method to load combo box with list of port configurations
    Private Sub PopulatePortConfigurationComboBox()
        Me.cbxPortConfiguration.Items.Clear()

        Dim strArray As String()
        Dim strDescription As String

        'Sort the array alphabeticaly
        strArray = System.Enum.GetNames(GetType(VeltaLiaNiagaraUncPortConfiguration))
        System.Array.Sort(strArray)

        'Populate box with sorted set of port configuration enum types
        Dim intPort, intPortConfig As Integer
        Dim blnAdd As Boolean
        Dim strPortConfig As String

        intPortConfig = Me.NiagaraDeviceNode().UncType.Value
        For Each strPortConfig In strArray
            intPort = SwEnum.Parse(GetType(VeltaLiaNiagaraUncPortConfiguration), strPortConfig, 0)
            ' UncType is used as a bit mask over the configuration values. For example, with a
            ' configuration value of 4 and a mask of 6, 4 And 6 = 4, so the configuration is
            ' listed. A configuration value of 0 is never listed.
            blnAdd = ((intPort And intPortConfig) > 0)
            If blnAdd Then
                strDescription = VeltaLiaEnumDescriptionAttribute.GetEnumDescription(Of VeltaLiaNiagaraUncPortConfiguration)(strPortConfig, strPortConfig)
                Me.cbxPortConfiguration.Items.Add(New SwListBoxItem(strDescription, intPort))
            End If
        Next
        ' Setting the selection raises SelectedIndexChanged, which runs ConfigureComPortControls
        ' and fills the COM boxes before LoadPropertiesFromNode sets their values. This needs at
        ' least one matching configuration, because index 0 does not exist in an empty list.
        Me.cbxPortConfiguration.SelectedIndex = 0
    End Sub

    Private Sub ConfigureComPortControls()

        Dim intUncType As VeltaLiaNiagaraUncType
        Dim intPortConfig As VeltaLiaNiagaraUncPortConfiguration
        Dim objBusSlotList As VeltaLiaNiagaraUncBusSlotList
        Dim objBusSlot As VeltaLiaNiagaraUncBusSlot
        Dim intPort As Integer

        intUncType = Me.NiagaraDeviceNode.UncType.Value
        intPortConfig = Me.GetSelectedPortConfiguration()
        objBusSlotList = VeltaLiaNiagaraUncBusSlotList.CreateBusSlotListFromConfiguration(intUncType, intPortConfig)

        ' FindBusSlot is dereferenced without a check, so the slot list must contain a slot for
        ' each of these bus types.
        Me.chkModem.Enabled = objBusSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortIsAvailable
        Me.chkBacnetEthernet.Enabled = objBusSlotList.FindBusSlot(VeltaLiaBusType.BacnetEthernet).PortIsAvailable
        Me.chkBacnetIp.Enabled = objBusSlotList.FindBusSlot(VeltaLiaBusType.BacnetIP).PortIsAvailable
        Me.chkLonWorks.Enabled = objBusSlotList.FindBusSlot(VeltaLiaBusType.LonWorks).PortIsAvailable
        Me.chkModbusEthernetTcp.Enabled = objBusSlotList.FindBusSlot(VeltaLiaBusType.ModbusEthernetTcp).PortIsAvailable

        Me.chkModem.Text = objBusSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortDescription
        For intPort = 1 To 7
            objBusSlot = objBusSlotList.FindBusSlot(intPort)
            ' Ports with no slot in the selected configuration are hidden instead of disabled.
            If objBusSlot Is Nothing Then
                Me.lblCom(intPort).Visible = False
                Me.cbxCom(intPort).Visible = False
                Me.lblDescription(intPort).Visible = False
            Else
                Me.lblCom(intPort).Visible = True
                Me.cbxCom(intPort).Visible = True
                Me.lblDescription(intPort).Visible = True
                ' A port that exists but is unavailable stays visible and cannot be changed.
                Me.cbxCom(intPort).Enabled = objBusSlot.PortIsAvailable
                Me.lblDescription(intPort).Text = objBusSlot.PortDescription
                PopulateComPortComboBox(cbxCom(intPort), objBusSlot.PortDescription)
            End If
        Next intPort

    End Sub

    Private Sub PopulateComPortComboBox(ByVal cbx As ComboBox, ByVal strPortDesciption As String)

        'Don't bother to reload it unless there is a change
        If cbx.Items.Count > 0 Then
            ' Tag holds the description the items were built from. If the description is the same,
            ' the user's current selection is kept.
            If CStr(cbx.Tag) = strPortDesciption Then
                Exit Sub
            End If
        End If

        'Store the new description in the tag of the combo box
        cbx.Items.Clear()
        cbx.Items.Add(New SwListBoxItem("-- Not in Use --", 0))
        cbx.SelectedIndex = 0

        'Reload it according to the RS-232 or RS-485 designation from the title
        If strPortDesciption = "Modem" Then
            cbx.Items.Add(New SwListBoxItem("Modem", 13))
            cbx.SelectedIndex = 1
        Else
            ' Matched by prefix, so any description beginning with "RS-232" or "RS-485" gets that
            ' protocol list. Any other description gets only "-- Not in Use --".
            If strPortDesciption.StartsWith("RS-232") Then
                cbx.Items.Add(New SwListBoxItem("Network 8000 Serial", 6))
            Else
                If strPortDesciption.StartsWith("RS-485") Then
                    cbx.Items.Add(New SwListBoxItem("ASD", 5))
                    cbx.Items.Add(New SwListBoxItem("BACnet MS-TP", 3))
                    cbx.Items.Add(New SwListBoxItem("DMS", 14))
                    cbx.Items.Add(New SwListBoxItem("LCM", 12))
                    cbx.Items.Add(New SwListBoxItem("Microsmart", 11))
                    cbx.Items.Add(New SwListBoxItem("Modbus", 8))
                End If
            End If
        End If
        ' Set after filling, so the early exit above compares against the description these items
        ' belong to.
        cbx.Tag = strPortDesciption
    End Sub

    Private Sub btnApplyChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyChanges.Click
        Dim strError As String
        strError = SavePageToNode()
    End Sub

    ''' <summary>
    ''' Setting the check boxes and combo boxes raises the change handlers, which set IsDirty, so
    ''' the method clears the flag at the end.
    ''' </summary>
    Function LoadPropertiesFromNode() As String

        'Subroutine to load property page with data from designated node
        Dim objUnc As VeltaLiaNiagaraDeviceNode
        Dim objBusSlotList As VeltaLiaNiagaraUncBusSlotList
        Dim objBusNode As VeltaLiaBusNode
        Dim intBusNumber As Integer

        objUnc = NiagaraDeviceNode()

        'The check boxes show if the bus node exists.  The combo boxes show the port description for COM A through COM7
        SetSelectedPortConfiguration(objUnc.UncPortConfiguration.Value)
        objBusSlotList = VeltaLiaNiagaraUncBusSlotList.CreateBusSlotListFromNode(objUnc)
        With Me
            chkModem.Checked = (objBusSlotList.FindBusNode(VeltaLiaBusType.Modem) IsNot Nothing)
            chkBacnetEthernet.Checked = (objBusSlotList.FindBusNode(VeltaLiaBusType.BacnetEthernet) IsNot Nothing)
            chkBacnetIp.Checked = (objBusSlotList.FindBusNode(VeltaLiaBusType.BacnetIP) IsNot Nothing)
            chkLonWorks.Checked = (objBusSlotList.FindBusNode(VeltaLiaBusType.LonWorks) IsNot Nothing)
            chkModbusEthernetTcp.Checked = (objBusSlotList.FindBusNode(VeltaLiaBusType.ModbusEthernetTcp) IsNot Nothing)
            For intBusNumber = 1 To 6
                objBusNode = objBusSlotList.FindBusNode(intBusNumber)
                If Not objBusNode Is Nothing Then
                    ' A False result is ignored, and the box keeps its current selection.
                    If Not SetComPortComboBoxValue(cbxCom(intBusNumber), objBusNode.BusType.Value) Then
                        'Not found on port
                    End If
                End If
            Next intBusNumber
        End With

        'No longer dirty - we "saved" to the node
        Me.IsDirty = False
        Return String.Empty

    End Function

    Function SavePropertiesToNode() As String

        'Subroutine to save data on property page to designated node
        Dim objUnc As VeltaLiaNiagaraDeviceNode
        Dim objStencilMaster As VeltaLiaStencilMaster
        Dim objStencilMasterList As VeltaLiaStencilMasterList
        Dim strReturnText As String = String.Empty
        Dim objBusNode As VeltaLiaBusNode = Nothing
        Dim objProjectGraph As VeltaLiaProjectGraph

        objUnc = NiagaraDeviceNode()
        objStencilMasterList = VeltaLiaStencilMasterList.GetStencilMasterList
        objStencilMaster = objStencilMasterList.StencilMasterDictionary("Bus")

        objProjectGraph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph 'try without holding in stack, so graph connection lines remain.


        'If we are doing an update, mark the UNC port configuration as dirty
        objUnc.UncPortConfiguration.Value = GetSelectedPortConfiguration()

        'Update the bus list (One-time when loading bus list, since that is what you edit here).
        Dim objBusSlotList As VeltaLiaNiagaraUncBusSlotList
        Dim objBusSlot As VeltaLiaNiagaraUncBusSlot

        ' Built after the selected port configuration is written to objUnc.
        objBusSlotList = VeltaLiaNiagaraUncBusSlotList.CreateBusSlotListFromNode(objUnc)

        'Figure out what to do nto, based on Seleton Port Configuration
        objBusSlotList.FindBusSlot(VeltaLiaBusType.BacnetEthernet).CreateBus = chkBacnetEthernet.Checked
        objBusSlotList.FindBusSlot(VeltaLiaBusType.BacnetIP).CreateBus = chkBacnetIp.Checked
        ' Only the modem also requires its port to be available. The other buses follow their
        ' check boxes alone.
        objBusSlotList.FindBusSlot(VeltaLiaBusType.Modem).CreateBus = chkModem.Checked And objBusSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortIsAvailable
        objBusSlotList.FindBusSlot(VeltaLiaBusType.LonWorks).CreateBus = chkLonWorks.Checked
        objBusSlotList.FindBusSlot(VeltaLiaBusType.ModbusEthernetTcp).CreateBus = chkModbusEthernetTcp.Checked

        'Com port 1-7 in list box is names "com1" through "com7"
        Dim strBusName As String
        Dim intBusNumber As Integer
        Dim intBusType As VeltaLiaBusType
        For intBusNumber = 1 To 6

            objBusSlot = objBusSlotList.FindBusSlot(intBusNumber)
            intBusType = Me.GetComPortComboBoxValue(Me.cbxCom(intBusNumber))
            ' Ports with no slot in this configuration are skipped, so their CreateBus stays as
            ' the slot list built it.
            If Not objBusSlot Is Nothing Then
                ' An unavailable port or "-- Not in Use --" clears CreateBus, whatever the box
                ' shows.
                If objBusSlot.PortIsAvailable AndAlso (intBusType <> VeltaLiaBusType.None) Then
                    objBusSlot.CreateBus = True
                    objBusSlot.CreateBusType = intBusType
                    strBusName = VeltaLiaEnumDescriptionAttribute.GetEnumDescription(Of VeltaLiaBusType)(intBusType.ToString(), "")
                    ' For example, bus type description "X" on port 3 gives "X (COM3)". A bus type
                    ' with no description gives " (COM3)".
                    objBusSlot.CreateBusName = strBusName & " (COM" & intBusNumber.ToString & ")"
                Else
                    objBusSlot.CreateBus = False
                End If

            End If
        Next intBusNumber

        'Figure out what to do now, based on
        objBusSlotList.FillInExistingBusNodes(objUnc)

        'The New way.  Remove Old Buses and Children so there is some feedback, but no catastophic change.
        Dim intBusesUpdated As Integer = 0
        Dim strMessage As String
        ' intBusesUpdated is passed by reference and returns the number of buses whose devices
        ' were moved to temporary buses.
        strMessage = objUnc.UpdateChildBuses(objBusSlotList, intBusesUpdated)
        ' The warning is shown only when at least one bus was moved, with singular and plural
        ' wording.
        If intBusesUpdated > 0 Then
            If intBusesUpdated = 1 Then
                strMessage = "One existing bus with child devices is no longer available in the updated configuration." & vbCrLf & _
                    "- It was moved to a temporary bus on the UNC marked PORT WAS MOVED." & vbCrLf & _
                    "- The devices on the temporary bus should be moved to a different bus." & vbCrLf & _
                    "- You can copy all the devices from a bus at once by right-clicking on the bus and selecting the appropriate menu item."
            Else
                strMessage = intBusesUpdated.ToString & " existing buses with child devices are no longer available in the updated configuration." & vbCrLf & _
                    "- They were moved to temporary buses on the UNC marked PORT WAS MOVED." & vbCrLf & _
                    "- The devices on these temporary buses should be moved to different buses." & vbCrLf & _
                    "- You can copy all the devices from a bus at once by right-clicking on the bus and selecting the appropriate menu item."
            End If
            MessageBox.Show(strMessage _
                    , "Aldenor Studio" _
                    , MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        'Refresh all child nodes from sworking data via sbl only.
        objUnc.Refresh()
        ' Refresh comes before Expand so the tree shows the rebuilt child buses.
        objUnc.Expand(False)

        'Not dirty anymore
        Me.IsDirty = False
        ' Always empty; problems are reported through the message box, not the return value.
        Return strReturnText
    End Function

End Class

End Namespace
