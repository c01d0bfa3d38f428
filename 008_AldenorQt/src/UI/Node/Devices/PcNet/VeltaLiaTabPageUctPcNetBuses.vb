' Edits a PcNet gateway's bus layout: how many Ethernet port buses it has, their name pattern,
' single or multiple bus mode, an optional Wi-Fi bus and the gateway type. LoadPageFromNode fills
' the controls from the gateway, and each control's change handler marks the page dirty.
' SavePageToNode, which the Apply button also calls, validates the edits and then adds or removes
' trailing Ethernet buses to match the wanted count. It also adds or removes the Wi-Fi bus,
' renumbers the bus names and writes the settings back to the gateway. Validation blocks any
' change that would remove a bus that still holds child nodes.
Imports System
Imports System.Convert
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Aldenor.Qt.Node
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Devices.PcNet
Imports Aldenor.Qt.Node.Devices.DeviceOption
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.Dx.Editors

Namespace UI.Node.Devices.PcNet
Partial Public Class VeltaLiaTabPageUctPcNetBuses
    Inherits VeltaLiaPropertyPageUserControl
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Unsaved-edit flag, set by every change handler and cleared at the end of both load and save.
    ''' </summary>
    Private mvarIsDirty As Boolean

#End Region
#Region " Properties "
    Public Property IsDirty() As Boolean
        Get
            Return mvarIsDirty
        End Get
        Set(ByVal value As Boolean)
            mvarIsDirty = value
        End Set
    End Property
#End Region
#Region " Methods - Public "
    ''' <summary>
    ''' Returns the bound QtNode typed as a gateway, so this page must be bound to a
    ''' VeltaLiaPcNetGateway.
    ''' </summary>
    Public Function GatewayNode() As VeltaLiaPcNetGateway
        Return QtNode
    End Function
    Public Overrides Function IsPageDirty() As Boolean
        Return IsDirty
    End Function
    Public Overrides Function LoadPageFromNode() As String
        InitializeControls()
        LoadPropertiesFromNode()
        Return String.Empty
    End Function
    Public Overrides Function SavePageToNode() As String
        SavePropertiesToNode()
        Return String.Empty
    End Function
    ''' <summary>
    ''' All validation errors are joined with line breaks into a single message box.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        Dim Errors As SwMessageCollection = ValidationErrors()
        If Errors.Count = 0 Then
            Return True
        Else
            VeltaLiaMessageBox.Show(("The changes cannot be made:" & ControlChars.CrLf & Errors.GetMessageLog(False, ControlChars.CrLf)), SwMessageType.Error)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Asks for a save only when there are unsaved edits.
    ''' </summary>
    Public Overrides Function ConfirmSave() As Boolean
        If mvarIsDirty Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region
#Region " Methods - Private "
    Private Sub InitializeControls()

    End Sub
    ''' <summary>
    ''' Apply saves at once, and the returned text is ignored.
    ''' </summary>
    Private Sub btnApplyChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyChanges.Click
        Dim Response As String = SavePageToNode()
    End Sub
    Public Function LoadPropertiesFromNode() As String
        Dim Gateway As VeltaLiaPcNetGateway = GatewayNode()
        cbxPcNetGatewayType.Items.Clear()
        ' The enum editor is given the gateway's current type before it fills the combo box.
        Dim TypeEditor As New VeltaLiaDxEnumEditor(Of VeltaLiaPcNetGatewayType)(GatewayNode.PcNetGatewayType, False)
        TypeEditor.PopulateComboBox(cbxPcNetGatewayType)
        SwNumericUpDown.SetValue(nudPortCount, Gateway.PortCount.Value)
        ' An empty stored label falls back to the pattern "Port [N]", whose [N] becomes the port
        ' number on save.
        txtPortLabel.Text = SwString.IIf((Gateway.PortLabel.Value = String.Empty), "Port [N]", Gateway.PortLabel.Value)
        optShowMultipleBuses.Checked = Gateway.ShowMultipleBuses.Value
        ' The Wi-Fi checkbox reflects whether the gateway already has an EthernetWifi child bus.
        chkShowWifiBus.Checked = Not (Gateway.GetChildBuses.FindByBusType(VeltaLiaBusType.EthernetWifi, "") Is Nothing)
        ' Filling the controls above raises their change handlers, which set the flag, so it must
        ' be cleared last.
        Me.IsDirty = False
        Return String.Empty
    End Function
    ''' <summary>
    ''' Collects only Ethernet buses, in child order; position i-1 in this list is treated as port
    ''' i, and Wi-Fi buses are left out.
    ''' </summary>
    Public Function GetEthernetBuses() As VeltaLiaBusList
        Dim Buses As New VeltaLiaBusList
        Dim Bus As VeltaLiaBusNode
        For Each Bus In GatewayNode.GetChildBuses()
            If Bus.BusType.Value = VeltaLiaBusType.Ethernet Then
                Buses.Add(Bus)
            End If
        Next
        Return Buses
    End Function
    Public Function ValidationErrors() As SwMessageCollection
        Dim Errors As New SwMessageCollection
        ' --- Validate the ability to change the buses.    
        Dim Gateway As VeltaLiaPcNetGateway = GatewayNode()
        Dim WifiBus As VeltaLiaBusNode = Gateway.GetChildBuses.FindByBusType(VeltaLiaBusType.EthernetWifi, "")
        ' Unchecking Wi-Fi is an error only when the existing Wi-Fi bus has children.
        If (chkShowWifiBus.Checked = False) AndAlso (WifiBus IsNot Nothing) Then
            If WifiBus.GetChildNodeCount > 0 Then
                Errors.AddMessage("The Bus for the Ethernet Wi-Fi is not empty and can't be removed.", SwMessageType.Error, 0, 0)
            End If
        End If
        Dim EthernetBuses As VeltaLiaBusList = GetEthernetBuses()
        Dim EthernetBusCount As Integer = EthernetBuses.Count
        ' Single-bus mode always wants exactly one Ethernet bus, whatever the port count says.
        Dim DesiredEthernetPortCount As Integer = 1
        If optShowMultipleBuses.Checked Then
            DesiredEthernetPortCount = nudPortCount.Value
        End If
        If DesiredEthernetPortCount < EthernetBusCount Then
            ' --- We're trying to remove some buses.
            Dim Bus As VeltaLiaBusNode
            ' Removal always drops the trailing buses; with 4 buses and 2 wanted, this checks
            ' ports 3 and 4 (indices 2 and 3) and adds an error for each one that is not empty.
            For iLoop As Integer = DesiredEthernetPortCount + 1 To EthernetBusCount
                Bus = EthernetBuses(iLoop - 1)
                If Bus.GetChildNodeCount > 0 Then
                    Errors.AddMessage(("The Bus for Port # " & iLoop.ToString & " ('" & Bus.Name.Value & "') is not empty and can't be removed."), SwMessageType.Error, 0, 0)
                End If
            Next
        End If
        Return Errors
    End Function
    Public Function SavePropertiesToNode() As String
        Dim Response As String = String.Empty
        Dim Errors As SwMessageCollection = ValidationErrors()
        ' Validation runs again here so the Apply path is blocked too; on errors the viewer is
        ' shown and nothing on the gateway changes.
        If Errors.Count > 0 Then
            Dim msg As New VeltaLiaMessageCollectionViewer
            msg.Initialize(Errors, "The Changes Could Not Be Made", Nothing, True, False)
            msg.ShowDialog()
            Return String.Empty
        End If
        Dim Gateway As VeltaLiaPcNetGateway = GatewayNode()
        Dim EthernetBuses As VeltaLiaBusList = GetEthernetBuses()
        Dim EthernetBusCount As Integer = EthernetBuses.Count
        Dim DesiredEthernetPortCount As Integer = 1
        If optShowMultipleBuses.Checked Then
            DesiredEthernetPortCount = nudPortCount.Value
        End If
        ' The Wi-Fi bus is looked up before the Ethernet buses change.
        Dim WifiBus As VeltaLiaBusNode = Gateway.GetChildBuses.FindByBusType(VeltaLiaBusType.EthernetWifi, "")

        If DesiredEthernetPortCount > EthernetBusCount Then
            ' --- We're trying to add some buses.
            For iLoop As Integer = EthernetBusCount + 1 To DesiredEthernetPortCount
                ' Each new bus is named from the label pattern; "Port [N]" with iLoop 3 gives
                ' "Port 3".
                Gateway.CreateChildBus(txtPortLabel.Text.Replace("[N]", iLoop.ToString()), VeltaLiaBusType.Ethernet, Response)
            Next
        ElseIf DesiredEthernetPortCount < EthernetBusCount Then
            ' --- We're trying to remove some buses.
            If Errors.Count = 0 Then
                Dim Bus As VeltaLiaBusNode
                ' Indices come from the list captured before any removal, so removing buses does
                ' not shift the later positions.
                For iLoop As Integer = DesiredEthernetPortCount + 1 To EthernetBusCount
                    Bus = EthernetBuses(iLoop - 1)
                    Gateway.RemoveChildNode(Bus)
                Next
            End If
        Else
            ' --- No change in Ethernet buses.
        End If
        If (chkShowWifiBus.Checked = False) AndAlso (WifiBus IsNot Nothing) Then
            Gateway.RemoveChildNode(WifiBus)
        ElseIf (chkShowWifiBus.Checked) AndAlso (WifiBus Is Nothing) Then
            ' The new Wi-Fi bus is created, detached, then re-added at the Top position so it sits
            ' first among the gateway's children.
            WifiBus = Gateway.CreateChildBus("Wi-Fi Ethernet", VeltaLiaBusType.EthernetWifi, Response)
            Gateway.RemoveChildNode(WifiBus)
            Gateway.AddChildNode(WifiBus, VeltaLiaNodeMovePosition.Top, Nothing)
        End If
        ' --- Update all bus names.
        If optShowMultipleBuses.Checked Then
            ' Fetched again because buses were added or removed above.
            EthernetBuses = GetEthernetBuses()
            For iLoop As Integer = 1 To EthernetBuses.Count
                EthernetBuses(iLoop - 1).Name.Value = txtPortLabel.Text.Replace("[N]", iLoop.ToString)
            Next
        End If
        Gateway.PortCount.Value = nudPortCount.Value
        Gateway.PortLabel.Value = txtPortLabel.Text
        Gateway.ShowMultipleBuses.Value = optShowMultipleBuses.Checked
        ' The type is parsed from the combo box text, and text that does not match falls back to
        ' Unknown.
        Gateway.PcNetGatewayType.Value = SwEnum(Of VeltaLiaPcNetGatewayType).Parse(cbxPcNetGatewayType.Text, VeltaLiaPcNetGatewayType.Unknown)

        ' Refreshed and expanded after all bus and property changes.
        Gateway.Refresh()
        Gateway.Expand(False)
        Me.IsDirty = False
        Return Response
    End Function
#End Region
#Region " Event Handlers "
    ''' <summary>
    ''' This and the handlers below only mark the page dirty, which IsPageDirty and ConfirmSave then
    ''' report.
    ''' </summary>
    Private Sub chkShowWifiBus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowWifiBus.CheckedChanged
        IsDirty = True
    End Sub

    Private Sub nudPortCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudPortCount.ValueChanged
        IsDirty = True
    End Sub

    Private Sub txtPortLabel_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPortLabel.TextChanged
        IsDirty = True
    End Sub

    Private Sub optShowOneBus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optShowOneBus.CheckedChanged
        IsDirty = True
    End Sub

    Private Sub optShowMultipleBuses_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optShowMultipleBuses.CheckedChanged
        IsDirty = True
    End Sub

    Private Sub cbxPcNetGatewayType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxPcNetGatewayType.SelectedIndexChanged
        IsDirty = True
    End Sub
#End Region
End Class
End Namespace
