' Models a bus in the project graph: a graph node typed as Bus that carries a bus type, port name
' and SWID. Each value is created on first read and registered as a property definition for the
' property tabs. Shared helpers test and cast to the BACnet and Lon subclasses, map bus types to
' stencil class names, and group compatible bus types. On ASD buses, integrator child devices are
' found or created by DIP address. GetContextMenuItems builds the Tools and reorder menus and
' stores its parameters in a field, which the click handlers later read; so it must run before any
' handler.
Option Strict On
Option Explicit On

Imports Aldenor.Data
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Devices.Lon
Imports Aldenor.Types

Namespace Node.Buses
  Public Class VeltaLiaBusNode
    Inherits VeltaLiaGraphNode

#Region " New "
    ''' <summary>
    ''' Unlike the project constructor, this one leaves NodeType as the base class sets it, not as
    ''' Bus.
    ''' </summary>
    Public Sub New()
      MyBase.New(Nothing)
    End Sub

    Public Sub New(ByVal qtProject As VeltaLiaProject)
      MyBase.New(qtProject)
      NodeType.Value = VeltaLiaGraphNodeType.Bus
    End Sub
#End Region

#Region " NodePropertyDefinitions "
    ''' <summary>
    ''' One definitions list is shared by all plain buses. VeltaLiaBacnetBusNode keeps its own.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList
    ''' <summary>
    ''' Filled once by calling InitializePropertyDefinitions on whichever instance first reads this
    ''' property. Every later read, from any instance, returns that same list.
    ''' </summary>
    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
      Get
        If mvarNodePropertyDefinitions Is Nothing Then
          mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
          Me.InitializePropertyDefinitions(mvarNodePropertyDefinitions)
        End If
        Return mvarNodePropertyDefinitions
      End Get
    End Property
#End Region

#Region " GetChildDevices, ParentDevice "
    Public Function GetChildDevices() As VeltaLiaDeviceList
      ' Collects the child nodes that are VeltaLiaDeviceNode into a VeltaLiaDeviceList.
      Return Me.GetChildNodes(Of VeltaLiaDeviceNode, VeltaLiaDeviceList)()
    End Function

    Public Overridable ReadOnly Property ParentDevice() As Aldenor.Qt.Node.Devices.VeltaLiaDeviceNode
      Get
        ' Returns Nothing when there is no parent. A parent that is not a VeltaLiaDeviceNode makes
        ' CType throw InvalidCastException.
        Return CType(Me.ParentNode, Aldenor.Qt.Node.Devices.VeltaLiaDeviceNode)
      End Get
    End Property

#End Region

#Region " BusType, PortName "
    Private mvarBusType As VeltaLiaDxEnum(Of VeltaLiaBusType)
    ''' <summary>
    ''' Created on first read with the value None. A new bus therefore reports None until a type is
    ''' set.
    ''' </summary>
    Public Overridable ReadOnly Property BusType() As VeltaLiaDxEnum(Of VeltaLiaBusType)
      Get
        If Me.mvarBusType Is Nothing Then
          Me.mvarBusType = New VeltaLiaDxEnum(Of VeltaLiaBusType)(VeltaLiaBusType.None)
        End If
        Return Me.mvarBusType
      End Get
    End Property

    Private mvarPortName As VeltaLiaDxString
    ''' <summary>
    ''' Created empty on first read, so the searches in VeltaLiaBusList can compare against it
    ''' without a null check.
    ''' </summary>
    Public ReadOnly Property PortName() As VeltaLiaDxString
      Get
        If Me.mvarPortName Is Nothing Then
          Me.mvarPortName = New VeltaLiaDxString
        End If
        Return Me.mvarPortName
      End Get
    End Property

    ''' <summary>
    ''' Example: a bus "MSTP1" under device "Ctrl1" gives "Ctrl1/MSTP1", while a bus with no parent
    ''' gives "MSTP1". Goes through ParentDevice, so a parent of another class throws.
    ''' </summary>
    Public ReadOnly Property BusNameWithParentDevice(Optional ByVal strSeparator As String = "/") As String
      Get
        Dim objDevice As VeltaLiaDeviceNode = Me.ParentDevice
        If objDevice IsNot Nothing Then
          Return objDevice.Name.Value & strSeparator & Me.Name.Value
        Else
          Return Me.Name.Value
        End If
      End Get
    End Property

#End Region

#Region " TitleBarText, ImageName "
    Public Overrides ReadOnly Property TitleBarText() As String
      Get
        ' Uses the default "/" separator.
        Return BusNameWithParentDevice()
      End Get
    End Property

    Public Overrides ReadOnly Property ImageName() As VeltaLiaDxString
      Get
        ' mvarImageName is inherited from the base class. The same object is reused and its value
        ' is recomputed from BusType on every read, so a caller holding an earlier result sees the
        ' update.
        If Me.mvarImageName Is Nothing Then
          Me.mvarImageName = New VeltaLiaDxString
        End If
        Select Case Me.BusType.Value
          Case VeltaLiaBusType.BacnetEthernet, VeltaLiaBusType.BacnetIP, VeltaLiaBusType.BacnetMstp, VeltaLiaBusType.BacnetGeneric
            Me.mvarImageName.Value = "BacnetBus"
          Case VeltaLiaBusType.Asd
            Me.mvarImageName.Value = "AsdBus"
          Case VeltaLiaBusType.LonWorks
            Me.mvarImageName.Value = "LonBus"
          Case VeltaLiaBusType.Usb
            Me.mvarImageName.Value = "USB"
          Case VeltaLiaBusType.SerialPos, VeltaLiaBusType.PcSerialPort
            Me.mvarImageName.Value = "Port"
          Case VeltaLiaBusType.Ethernet
            Me.mvarImageName.Value = "LAN"
          Case VeltaLiaBusType.EthernetWifi, VeltaLiaBusType.Wifi1
            Me.mvarImageName.Value = "Wireless2"
          Case VeltaLiaBusType.WiFi2
            Me.mvarImageName.Value = "Wireless2"
          ' Covers None and every type not listed, for example Modbus.
          Case Else
            Me.mvarImageName.Value = "GenericBus"
        End Select
        Return Me.mvarImageName
      End Get
    End Property

    Private mvarNiagaraUncSwid As VeltaLiaDxString
    ''' <summary>
    ''' Registered without the ReadOnly flag in InitializePropertyDefinitions, unlike BusType and
    ''' PortName.
    ''' </summary>
    Public ReadOnly Property NiagaraUncSwid As VeltaLiaDxString
      Get
        If Me.mvarNiagaraUncSwid Is Nothing Then
          Me.mvarNiagaraUncSwid = New VeltaLiaDxString
        End If
        Return Me.mvarNiagaraUncSwid
      End Get
    End Property

#End Region

#Region " IsBacnetBus, CastToBacnetBus, IsLonBus, CastToLonBus "
    Public ReadOnly Property IsBacnetBus() As Boolean
      Get
        ' Decided by class, not by BusType. A bus whose BusType is a BACnet value but which is not
        ' a VeltaLiaBacnetBusNode counts as not BACnet here, and FindBacnetBus skips it.
        Return SwType.IsSameClassOrSubclass(Me, GetType(VeltaLiaBacnetBusNode))
      End Get
    End Property

    Public Function CastToBacnetBus() As VeltaLiaBacnetBusNode
      ' Returns Nothing instead of throwing when the class test fails.
      If Not Me.IsBacnetBus Then
        Return Nothing
      Else
        Return CType(Me, VeltaLiaBacnetBusNode)
      End If
    End Function

    Public ReadOnly Property IsLonBus() As Boolean
      Get
        Return SwType.IsSameClassOrSubclass(Me, GetType(VeltaLiaLonBusNode))
      End Get
    End Property

    Public Function CastToLonBus() As VeltaLiaLonBusNode
      ' Same pattern as CastToBacnetBus, tested by class through IsLonBus.
      If Not Me.IsLonBus Then
        Return Nothing
      Else
        Return CType(Me, VeltaLiaLonBusNode)
      End If
    End Function

#End Region

#Region " BusTypeToStencilMasterClassName, BusTypesAreCompatible "

    ''' <summary>
    ''' Converts a BusType to the ClassName
    ''' </summary>
    Public Shared Function BusTypeToStencilMasterClassName(intBusType As VeltaLiaBusType) As String
      ' Asd and Asd2Server give the same "Bus" name as the default case.
      Select Case intBusType
        Case VeltaLiaBusType.BacnetEthernet, VeltaLiaBusType.BacnetIP, VeltaLiaBusType.BacnetMstp, VeltaLiaBusType.BacnetGeneric
          Return "Bus.Bacnet"
        Case VeltaLiaBusType.Asd, VeltaLiaBusType.Asd2Server
          Return "Bus"
        Case VeltaLiaBusType.LonWorks
          Return "Bus.Lon"
        Case Else
          Return "Bus"
      End Select
    End Function

    ''' <summary>
    ''' Returns True if the two bus Types are compatible
    ''' </summary>
    Public Shared Function BusTypesAreCompatible(intBusType1 As VeltaLiaBusType, intBusType2 As VeltaLiaBusType) As Boolean
      ' Not symmetric. (Asd, Nw8kSerial) returns True, but (Nw8kSerial, Asd) falls to Case Else
      ' and compares for equality, so it returns False. Asd2Server as the first argument accepts
      ' only Asd or Nw8kSerial as the second.
      Select Case intBusType1
        Case VeltaLiaBusType.Asd, VeltaLiaBusType.Asd2Server
          Return intBusType2 = VeltaLiaBusType.Asd OrElse intBusType2 = VeltaLiaBusType.Nw8kSerial
        ' Any of the four BACnet types is compatible with any other of them, itself included.
        Case VeltaLiaBusType.BacnetEthernet, VeltaLiaBusType.BacnetIP, VeltaLiaBusType.BacnetMstp, VeltaLiaBusType.BacnetGeneric
          Return (intBusType2 = VeltaLiaBusType.BacnetMstp) OrElse (intBusType2 = VeltaLiaBusType.BacnetEthernet) OrElse
            (intBusType2 = VeltaLiaBusType.BacnetIP) OrElse (intBusType2 = VeltaLiaBusType.BacnetGeneric)
        Case VeltaLiaBusType.Modbus, VeltaLiaBusType.ModbusEthernetTcp
          Return (intBusType2 = VeltaLiaBusType.Modbus) OrElse (intBusType2 = VeltaLiaBusType.ModbusEthernetTcp)
        Case Else
          Return intBusType1 = intBusType2
      End Select
    End Function

#End Region

#Region " InitializePropertyDefinitions, PopulateAutoGenerateTab "
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
      ' Base definitions are added first, then the three bus properties. BusType and PortName
      ' carry the ReadOnly flag, and all three carry InXml.
      MyBase.InitializePropertyDefinitions(listDefinitions)
      listDefinitions.AddPropertyDefinition("BusType", "Bus Type", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.ReadOnly, "", "", "")
      listDefinitions.AddPropertyDefinition("PortName", "Parent Device Port Name", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.ReadOnly, "", "", "")

      listDefinitions.AddPropertyDefinition("NiagaraUncSwid", "Niagara SWID", VeltaLiaNodePropertyFlags.InXml, "", "", "")
    End Sub

    Public Overrides Sub PopulateAutoGenerateTab(tabAutoGenerate As Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)
      MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
      ' "DisplayText" is defined by the base class. NiagaraUncSwid is defined but not added to
      ' this tab.
      tabAutoGenerate.AddProperty(Me.NodeProperties("DisplayText"), "System")
      tabAutoGenerate.AddProperty(Me.NodeProperties("BusType"), "Network")
      tabAutoGenerate.AddProperty(Me.NodeProperties("PortName"), "Network")
    End Sub

    Public Overrides Function GetPropertyTabPages(ByVal mgr As Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyTabManager) As Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyTabPageList
      ' Adds nothing to the base pages.
      Return MyBase.GetPropertyTabPages(mgr)
    End Function

#End Region

    Protected Overrides Function IsValidChild(ntInfo As VeltaLiaStencilMaster) As Boolean
      ' The stencil master decides whether it may sit under a bus of this BusType.
      Return ntInfo.IsValidParentBus(Me.BusType.Value)
    End Function

    Public Overrides Function DontAllowDrag() As Boolean
      ' Returns True for every bus, whatever its type.
      Return True
    End Function

#Region " ASD Integrators "
    Public Function GetOrCreateMnIntegrator(intIntegrator As Integer) As VeltaLiaAsdMnDeviceNode
      ' Only BusType Asd qualifies; Asd2 and Asd2Server return Nothing here.
      If Me.BusType.Value <> VeltaLiaBusType.Asd Then
        Return Nothing
      End If
      ' Uses the global current project, not the project passed to the constructor.
      Dim objProjectGraph As VeltaLiaProjectGraph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph

      ' Looks up an existing child first, so repeated calls with the same number return the same
      ' node instead of creating duplicates.
      Dim objMnDevice As VeltaLiaAsdMnDeviceNode = Me.FindMnIntegrator(intIntegrator)
      If objMnDevice Is Nothing Then
        ' If creation returns Nothing, nothing is added and Nothing is returned.
        objMnDevice = objProjectGraph.CreateGraphNode(Of VeltaLiaAsdMnDeviceNode)("Device.Asd.Mn")
        If objMnDevice IsNot Nothing Then
          objMnDevice.Name.Value = "ASDI Integrator " & intIntegrator.ToString
          objMnDevice.AsdDipSwitchAddress.Value = intIntegrator
          Me.AddChildNode(objMnDevice)
        End If
      End If
      Return objMnDevice
    End Function

    Public Function GetOrCreateMnIntegrators(boolIntegrator() As Boolean) As VeltaLiaAsdMnDeviceNode()
      ' Eight slots, of which index 0 is never filled. boolIntegrator needs at least indices 1 to
      ' 7, or the loop throws IndexOutOfRangeException. Example: only boolIntegrator(3) True gives
      ' the integrator at DIP 3 in slot 3 and Nothing in the others.
      Dim arrMnDevice(7) As VeltaLiaAsdMnDeviceNode

      If Me.BusType.Value <> VeltaLiaBusType.Asd Then
        Return arrMnDevice
      End If
      Dim objProjectGraph As VeltaLiaProjectGraph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph

      For intI As Integer = 1 To 7
        If boolIntegrator(intI) Then
          arrMnDevice(intI) = Me.GetOrCreateMnIntegrator(intI)
        End If
      Next intI
      Return arrMnDevice
    End Function

    Public Function FindMnIntegrator(intIntegrator As Integer) As VeltaLiaAsdMnDeviceNode
      ' Returns the first ASD child of type Mn whose DIP switch address matches. If that child is
      ' not a VeltaLiaAsdMnDeviceNode, the CType throws.
      For Each objChildDevice As VeltaLiaDeviceNode In Me.GetChildDevices
        If objChildDevice.IsAsdDevice Then
          Dim objAsdDevice As VeltaLiaAsdDeviceNode = objChildDevice.CastToAsdDevice
          If objAsdDevice.AsdDeviceType.Value = VeltaLiaAsdDeviceType.Mn Then
            If objAsdDevice.AsdDipSwitchAddress.Value = intIntegrator Then
              Return CType(objAsdDevice, VeltaLiaAsdMnDeviceNode)
            End If
          End If
        End If
      Next
      Return Nothing
    End Function
#End Region

#Region " GetContextMenuItems "
    Public Overrides Function GetContextMenuItems(ByVal params As VeltaLiaContextMenu.CreateContextMenuItemParameters) As System.Collections.Generic.List(Of System.Windows.Forms.ToolStripItem)
      Dim lstTop As List(Of System.Windows.Forms.ToolStripItem) = MyBase.GetContextMenuItems(params)

      ' Overwritten on every menu build. The click handlers read TreeNode from it, so they act on
      ' the tree node of the most recent menu.
      Me.paramsContextMenu = params

      Dim miTools As New System.Windows.Forms.ToolStripMenuItem("Tools")
      lstTop.Add(miTools)
      Dim miWorkPlaceTech As New System.Windows.Forms.ToolStripMenuItem("Open WorkPlace Tech...", Nothing, AddressOf Me.mnuWorkPlaceTech_Click)
      miTools.DropDownItems.Add(miWorkPlaceTech)
      miTools.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)
      Dim miScanFiles As New System.Windows.Forms.ToolStripMenuItem("Scan Files...", Nothing, AddressOf Me.mnuScanFiles_Click)
      miTools.DropDownItems.Add(miScanFiles)

      ' Lon tools depend on BusType and on having at least one child node of any kind.
      If Me.BusType.Value = VeltaLiaBusType.LonWorks Then
        miTools.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)
        If Me.GetChildNodeCount > 0 Then
          Dim miRouters As New System.Windows.Forms.ToolStripMenuItem("Move Lon Devices to Routers By Channel ID...", Nothing, AddressOf Me.mnuMoveDevicesToRouters_Click)
          miTools.DropDownItems.Add(miRouters)

          Dim miFindPreviousDevices As New System.Windows.Forms.ToolStripMenuItem("Find Previous Device Instances...", Nothing, AddressOf Me.mnuFindPreviousDevices_Click)
          miTools.DropDownItems.Add(miFindPreviousDevices)
        End If
      End If

      ' Reorder and delete entries appear only with two or more child devices. The extra sort key
      ' follows BusType; Asd2 shares the ASD address order.
      If Me.GetChildDevices.Count > 1 Then
        params.ReorderChildItemsMenuText = "Reorder Devices"
        params.ReorderMenuItems.AddMenuItem("By Device Name", New VeltaLiaNodeComparer(Of VeltaLiaGraphNode)("Name", True))
        params.ReorderMenuItems.AddMenuItem("By Device Name and Number", New VeltaLiaNodeNameAndNumberComparer(Of VeltaLiaGraphNode))
        params.ReorderMenuItems.AddMenuItem("By Physical Order", New VeltaLiaNodeComparer(Of VeltaLiaGraphNode)("PhysicalOrder", True))
        Select Case Me.BusType.Value
          Case VeltaLiaBusType.Asd, VeltaLiaBusType.Asd2
            params.ReorderMenuItems.AddMenuItem("By ASD Address", New AsdDeviceComparer)
          Case VeltaLiaBusType.BacnetEthernet, VeltaLiaBusType.BacnetIP, VeltaLiaBusType.BacnetMstp, VeltaLiaBusType.BacnetGeneric
            params.ReorderMenuItems.AddMenuItem("By BACnet Instance Number", New VeltaLiaNodeComparer(Of VeltaLiaGraphNode)("BacnetInstanceNumber", True))
          Case VeltaLiaBusType.LonWorks
            params.ReorderMenuItems.AddMenuItem("By Lon Subnet/Node ID", New LonSubnetNodeIdComparer)
        End Select
        params.DeleteChildItemsMenuText = "Delete Child Devices"
      End If
      Return lstTop
    End Function

    Private paramsContextMenu As VeltaLiaContextMenu.CreateContextMenuItemParameters
    Public Sub mnuWorkPlaceTech_Click(sender As Object, e As EventArgs)
      Dim frm As New Aldenor.Qt.UI.Tools.frmWorkPlaceTechOpen
      frm.Show()
      ' The form is shown before Initialize and is closed if Initialize returns False.
      If Not frm.Initialize(paramsContextMenu.TreeNode, Aldenor.Qt.UI.Tree.VeltaLiaTreeType.NetworkTree, True, Nothing) Then
        frm.Close()
      Else
      End If
    End Sub

    Public Sub mnuScanFiles_Click(sender As Object, e As EventArgs)
      Dim frm As New Aldenor.Qt.UI.Node.Files.VeltaLiaFormFileScanner
      frm.Initialize(paramsContextMenu.TreeNode)
      frm.ShowDialog()
    End Sub

    Public Sub mnuMoveDevicesToRouters_Click(sender As Object, e As EventArgs)
      ' Expects this bus to be a VeltaLiaLonBusNode instance. The menu item is offered on BusType
      ' LonWorks, while CastToLonBus checks the class.
      Dim lonBus As VeltaLiaLonBusNode = Me.CastToLonBus
      Dim colMessages As SwMessageCollection = lonBus.RelocateLonNodesByChannel
      If colMessages.Count > 0 Then
        Dim frmMessages As New VeltaLiaMessageCollectionViewer
        ' Sets the information text through the viewer's default indexer, keyed by message type.
        frmMessages(Aldenor.Types.SwMessageType.Information) = "The Lon Devices were Moved"
        frmMessages.Initialize(colMessages, "Relocated Lon Devices", Nothing, True, False)
        frmMessages.ShowDisplayButtons = False
        frmMessages.Width += 200
        frmMessages.ShowDialog()
      Else
        ' Reached when relocation returns an empty message collection.
        VeltaLiaMessageBox.ShowMessage("There were no Lon Devices that needed to be moved")
      End If
    End Sub

    Public Sub mnuFindPreviousDevices_Click(sender As Object, e As EventArgs)
      Dim frmForm As New VeltaLiaFormDeviceFindPrevious
      frmForm.Initialize(Me.paramsContextMenu.TreeNode)
      frmForm.ShowDialog()
    End Sub

    Public Class AsdDeviceComparer
      Implements IComparer(Of VeltaLiaGraphNode)
      ''' <summary>
      ''' Returns 0 unless both nodes are ASD devices, so other nodes count as equal. Device type
      ''' decides first, then AsdAddress, then ListIndex. Example: two devices of the same type,
      ''' both at address 4, are ordered by ListIndex.
      ''' </summary>
      Public Function Compare(x As VeltaLiaGraphNode, y As VeltaLiaGraphNode) As Integer Implements IComparer(Of VeltaLiaGraphNode).Compare
        If (x.NodeType.Value <> VeltaLiaGraphNodeType.Device) OrElse (y.NodeType.Value <> VeltaLiaGraphNodeType.Device) Then
          Return 0
        End If
        Dim objDeviceX As VeltaLiaDeviceNode = x.CastToDeviceNode
        Dim objDeviceY As VeltaLiaDeviceNode = y.CastToDeviceNode

        If Not objDeviceX.IsAsdDevice OrElse Not objDeviceY.IsAsdDevice Then
          Return 0
        End If

        Dim objAsdDeviceX As VeltaLiaAsdDeviceNode = objDeviceX.CastToAsdDevice
        Dim objAsdDeviceY As VeltaLiaAsdDeviceNode = objDeviceY.CastToAsdDevice

        If objAsdDeviceX.AsdDeviceType.Value = objAsdDeviceY.AsdDeviceType.Value Then
          If objAsdDeviceX.AsdAddress.Value <> objAsdDeviceY.AsdAddress.Value Then
            Return SwInteger.CompareGood(objAsdDeviceX.AsdAddress.Value, objAsdDeviceY.AsdAddress.Value)
          Else
            Return SwInteger.CompareGood(objAsdDeviceX.ListIndex, objAsdDeviceY.ListIndex)
          End If
        Else
          Return SwInteger.CompareGood(CInt(objAsdDeviceX.AsdDeviceType.Value), CInt(objAsdDeviceY.AsdDeviceType.Value))
        End If
      End Function
    End Class

    Public Class LonSubnetNodeIdComparer
      Implements IComparer(Of VeltaLiaGraphNode)
      ''' <summary>
      ''' Returns 0 unless both nodes are Lon devices. Subnet decides first, and node ID only within
      ''' the same subnet. Example: (subnet 1, node 9) against (subnet 2, node 1) is decided by the
      ''' subnets alone.
      ''' </summary>
      Public Function Compare(x As VeltaLiaGraphNode, y As VeltaLiaGraphNode) As Integer Implements IComparer(Of VeltaLiaGraphNode).Compare
        If (x.NodeType.Value <> VeltaLiaGraphNodeType.Device) OrElse (y.NodeType.Value <> VeltaLiaGraphNodeType.Device) Then
          Return 0
        End If
        Dim objDeviceX As VeltaLiaDeviceNode = x.CastToDeviceNode
        Dim objDeviceY As VeltaLiaDeviceNode = y.CastToDeviceNode

        If (Not objDeviceX.IsLonNode) OrElse (Not objDeviceY.IsLonNode) Then
          Return 0
        End If

        Dim objLonX As VeltaLiaLonNode = objDeviceX.CastToLonNode
        Dim objLonY As VeltaLiaLonNode = objDeviceY.CastToLonNode

        If objLonX.LonSubnetId.Value = objLonY.LonSubnetId.Value Then
          Return SwInteger.CompareGood(objLonX.LonNodeId.Value, objLonY.LonNodeId.Value)
        Else
          Return SwInteger.CompareGood(objLonX.LonSubnetId.Value, objLonY.LonSubnetId.Value)
        End If
      End Function
    End Class

#End Region

  End Class

End Namespace
