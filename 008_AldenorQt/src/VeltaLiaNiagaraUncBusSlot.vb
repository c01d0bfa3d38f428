' Models the port layout of a UNC controller as a list of slots. Each slot pairs a port name with
' the bus that may sit on it. CreateBusSlotListFromConfiguration always adds five fixed network
' slots, then adds numbered COM slots chosen by controller type and port configuration.
' CreateBusSlotListFromNode then calls FillInExistingBusNodes, which binds each slot to the
' device's child bus of the same port name. The FindBusSlot and FindBusNode overloads search that
' bound list, taking the first match in list order.
Imports System.Collections.Generic
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Niagara

Public Class VeltaLiaNiagaraUncBusSlot

  ''' <summary>
  ''' The child bus bound to this port, or Nothing. CreateBusOnDevice sets it, and
  ''' FillInExistingBusNodes overwrites it.
  ''' </summary>
  Public BusNode As VeltaLiaBusNode
  ''' <summary>
  ''' Fixed slots carry their network type from the start. COM slots start as None and take the type
  ''' of whatever bus is found on them.
  ''' </summary>
  Public BusType As VeltaLiaBusType

  Public PortName As String = String.Empty
  Public PortDescription As String = String.Empty
  ''' <summary>
  ''' False marks a port the chosen configuration leaves unused or gives to the modem.
  ''' </summary>
  Public PortIsAvailable As Boolean = True

  Public CreateBus As Boolean = False
  Public CreateBusName As String = String.Empty
  Public CreateBusType As VeltaLiaBusType

  ''' <summary>
  ''' The create-bus name falls back to the port name when none is given. CreateBusType is left at
  ''' its default value here; only the other constructor sets it.
  ''' </summary>
  Public Sub New(ByVal strPortName As String, ByVal intBusType As VeltaLiaBusType, Optional ByVal strCreateBusName As String = "")
    PortName = strPortName
    BusType = intBusType
    If strCreateBusName <> String.Empty Then
      CreateBusName = strCreateBusName
    Else
      CreateBusName = strPortName
    End If
    PortDescription = strPortName
  End Sub

  ''' <summary>
  ''' Used for the fixed network slots, each of which passes its own type as both the slot type and
  ''' the create type.
  ''' </summary>
  Public Sub New( _
    ByVal strPortName As String, _
    ByVal intBusType As VeltaLiaBusType, _
    ByVal intCreateBusType As VeltaLiaBusType)
    PortName = strPortName
    BusType = intBusType
    CreateBusName = strPortName
    CreateBusType = intCreateBusType
    PortDescription = strPortName
  End Sub

  ''' <summary>
  ''' Creates the bus as a child of dev and binds it to this slot. Returns strResult, which starts
  ''' empty and is passed to CreateChildBus.
  ''' </summary>
  Public Function CreateBusOnDevice( _
    ByVal dev As VeltaLiaDeviceNode, _
    ByVal strBusName As String, _
    ByVal intBusType As VeltaLiaBusType) _
    As String

    Dim bus As VeltaLiaBusNode
    Dim strResult As String = String.Empty

    bus = dev.CreateChildBus(strBusName, intBusType, strResult)
    ' Stamping the port name is what lets FillInExistingBusNodes find this bus again with
    ' FindByPortName when the list is rebuilt.
    bus.PortName.Value = PortName
    BusNode = bus

    Return strResult

  End Function


End Class

''' <summary>
''' Ordered slot list in which lookups always return the earliest match, so the order in which slots
''' are added matters.
''' </summary>
Public Class VeltaLiaNiagaraUncBusSlotList
  Inherits List(Of VeltaLiaNiagaraUncBusSlot)

  ''' <summary>
  ''' Numbered ports start as VeltaLiaBusType.None. After FillInExistingBusNodes they can take on their
  ''' bus's type, and a fixed slot of the same type is still found before them.
  ''' </summary>
  Public Function FindBusSlot(ByVal intBusType As VeltaLiaBusType) _
    As VeltaLiaNiagaraUncBusSlot

    Dim bus As VeltaLiaNiagaraUncBusSlot

    For Each bus In Me
      If bus.BusType = intBusType Then Return bus
    Next

    Return Nothing

  End Function

  Public Function FindBusSlot(ByVal strPortName As String) _
    As VeltaLiaNiagaraUncBusSlot

    Dim bus As VeltaLiaNiagaraUncBusSlot

    For Each bus In Me
      ' The name must match exactly, for example "COM3" or "Bacnet IP", the same text
      ' FillInExistingBusNodes uses to bind buses.
      If bus.PortName = strPortName Then Return bus
    Next

    Return Nothing

  End Function

  Public Function FindBusSlot(ByVal intComPort As Integer) _
    As VeltaLiaNiagaraUncBusSlot

    ' A COM number becomes a port name, so 3 looks up "COM3". Numbers with no such slot return
    ' Nothing.
    Return Me.FindBusSlot("COM" & intComPort.ToString)

  End Function

  Public Function FindBusSlot(ByVal qtnBus As VeltaLiaBusNode) _
    As VeltaLiaNiagaraUncBusSlot

    For Each qtnSlot As VeltaLiaNiagaraUncBusSlot In Me
      ' Compares by reference, so only the very node object bound to a slot matches, not an equal
      ' copy.
      If qtnSlot.BusNode Is qtnBus Then Return qtnSlot
    Next
    Return Nothing

  End Function

  Public Function FindBusNode( _
    ByVal intBusType As VeltaLiaBusType) _
    As VeltaLiaBusNode

    Dim bus As VeltaLiaNiagaraUncBusSlot = Me.FindBusSlot(intBusType)
    ' Returns Nothing both when no slot has the type and when the matching slot has no bus bound.
    If Not bus Is Nothing Then Return bus.BusNode
    Return Nothing

  End Function

  Public Function FindBusNode( _
    ByVal intComPort As Integer) _
    As VeltaLiaBusNode

    Dim bus As VeltaLiaNiagaraUncBusSlot = Me.FindBusSlot(intComPort)
    If Not bus Is Nothing Then Return bus.BusNode
    Return Nothing

  End Function

  Public Function FindBusNodeByBacnetNetworkNumber(ByVal intBacnetNetworkNumber As Integer) As VeltaLiaBusNode
    For Each qtnSlot As VeltaLiaNiagaraUncBusSlot In Me
      ' Unbound slots and buses that are not BACnet are skipped before the cast. The first bus
      ' whose network number matches is returned.
      If qtnSlot.BusNode IsNot Nothing Then
        If qtnSlot.BusNode.IsBacnetBus Then
          If qtnSlot.BusNode.CastToBacnetBus.BacnetNetworkNumber.Value = intBacnetNetworkNumber Then
            Return qtnSlot.BusNode
          End If
        End If
      End If
    Next

    Return Nothing
  End Function

  Public Sub FillInExistingBusNodes(ByVal devUnc As VeltaLiaNiagaraDeviceNode)
    For Each bus As VeltaLiaNiagaraUncBusSlot In Me
      ' Every slot is reassigned, so a slot whose bus no longer exists is cleared to Nothing
      ' rather than keeping a stale node.
      bus.BusNode = devUnc.GetChildBuses.FindByPortName(bus.PortName)
      ' The type is updated only on a match, so an unmatched slot keeps its earlier type, None for
      ' COM slots.
      If Not bus.BusNode Is Nothing Then bus.BusType = bus.BusNode.BusType.Value
    Next
  End Sub

  Public Shared Function CreateBusSlotListFromNode(ByVal devUnc As VeltaLiaNiagaraDeviceNode) As VeltaLiaNiagaraUncBusSlotList
    Dim qtnSlotList As VeltaLiaNiagaraUncBusSlotList = CreateBusSlotListFromConfiguration(devUnc.UncType.Value, devUnc.UncPortConfiguration.Value)

    ' Binding must come after the layout is built, because it only fills slots that the
    ' configuration created.
    qtnSlotList.FillInExistingBusNodes(devUnc)

    Return qtnSlotList
  End Function

  Public Shared Function CreateBusSlotListFromConfiguration(ByVal intUncType As VeltaLiaNiagaraUncType, ByVal intUncPortConfiguration As VeltaLiaNiagaraUncPortConfiguration) As VeltaLiaNiagaraUncBusSlotList
    Dim qtnSlotList As New VeltaLiaNiagaraUncBusSlotList

    Dim intMaxPortCount As Integer = 0
    ' Indexes 0 to 7 match COM numbers directly. Index 0 is never read, because the port loop
    ' starts at 1.
    Dim strPortDescs(7) As String

    ' The fixed slots are added before any COM slot, so a search by type reaches them first. This
    ' also guarantees the Modem lookups below never return Nothing.
    qtnSlotList.Add(New VeltaLiaNiagaraUncBusSlot("Modem", VeltaLiaBusType.Modem, VeltaLiaBusType.Modem))
    qtnSlotList.Add(New VeltaLiaNiagaraUncBusSlot("LonWorks", VeltaLiaBusType.LonWorks, VeltaLiaBusType.LonWorks))
    qtnSlotList.Add(New VeltaLiaNiagaraUncBusSlot("Bacnet IP", VeltaLiaBusType.BacnetIP, VeltaLiaBusType.BacnetIP))
    qtnSlotList.Add(New VeltaLiaNiagaraUncBusSlot("Bacnet Ethernet", VeltaLiaBusType.BacnetEthernet, VeltaLiaBusType.BacnetEthernet))
    qtnSlotList.Add(New VeltaLiaNiagaraUncBusSlot("Modbus Ethernet TCP", VeltaLiaBusType.ModbusEthernetTcp, VeltaLiaBusType.ModbusEthernetTcp))

    ' The port configuration is treated as bit flags here. If the Modem bit is clear, the fixed
    ' Modem slot stays in the list but is marked unavailable.
    If (intUncPortConfiguration And VeltaLiaNiagaraUncPortConfiguration.Modem) = 0 Then
      qtnSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortIsAvailable = False
    End If

    Select Case intUncType
      Case VeltaLiaNiagaraUncType.UNC410
        'This series controller does not have a modbus ethernet bus
        qtnSlotList.FindBusSlot(VeltaLiaBusType.ModbusEthernetTcp).PortIsAvailable = False
        ' The configuration is matched as a whole value. A value not listed leaves intMaxPortCount
        ' at 0, so no COM slots are added.
        Select Case intUncPortConfiguration
          Case VeltaLiaNiagaraUncPortConfiguration.UNC410_Option1 'COM1 = RS-232, COM2 = RS-485
            intMaxPortCount = 2
            ' The new array has exactly intMaxPortCount + 1 entries, so the loop below never reads
            ' past its end.
            strPortDescs = New String() {"", "RS-232 Port", "RS-485 Port"}
          Case VeltaLiaNiagaraUncPortConfiguration.UNC410_Option2 'COM1 = RS-232, COM2 = Modem
            intMaxPortCount = 1
            strPortDescs = New String() {"", "RS-232 Port"}
            ' COM2 carries the modem here but is not counted, so the port loop creates only COM1.
            ' The fixed Modem slot's description records where the modem sits.
            qtnSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortDescription = "Modem (COM2)"
          Case VeltaLiaNiagaraUncPortConfiguration.UNC410_Option3 'COM1 = RS-485, COM2 = Modem
            intMaxPortCount = 1
            strPortDescs = New String() {"", "RS-485 Port"}
            qtnSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortDescription = "Modem (COM2)"
        End Select
      Case VeltaLiaNiagaraUncType.UNC510_1
        Select Case intUncPortConfiguration
          Case VeltaLiaNiagaraUncPortConfiguration.UNC510_1_Option1
            intMaxPortCount = 2
            strPortDescs = New String() {"", "RS-232 Port #1", "RS-232 Port #2"}
          Case VeltaLiaNiagaraUncPortConfiguration.UNC510_1_Option2
            intMaxPortCount = 2
            strPortDescs = New String() {"", "RS-232 Port #1", "RS-485 Port #1"}
        End Select
      Case VeltaLiaNiagaraUncType.UNC520
        ' This type has no branches on the configuration: four COM ports are always added.
        intMaxPortCount = 4
        strPortDescs = New String() {"", "RS-232 Port #1", "RS-232 Port #2", _
                                     "RS-485 Port #1", "RS-485 Port #2"}
      Case VeltaLiaNiagaraUncType.UNC530
        Select Case intUncPortConfiguration
          Case VeltaLiaNiagaraUncPortConfiguration.UNC520_Option1 'COM1=RS-232, COM2=RS-232, COM3=RS-485, COM4=RS-485, COM5=RS-485, COM6=RS-485
            intMaxPortCount = 6
            strPortDescs = New String() {"", "RS-232 Port #1", "RS-232 Port #2", "RS-485 Port #1", "RS-485 Port #2", "RS-485 Port #3", "RS-485 Port #4"}
          Case VeltaLiaNiagaraUncPortConfiguration.UNC520_Option2 'COM1=RS-232, COM2=Modem, COM3=RS-485, COM4=RS-485, COM5=RS-485, COM6=RS-485
            intMaxPortCount = 6
            strPortDescs = New String() {"", "RS-232 Port #1", "Modem", "RS-485 Port #1", "RS-485 Port #2", "RS-485 Port #3", "RS-485 Port #4"}
            qtnSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortDescription = "Modem (COM2)"
        End Select
      Case VeltaLiaNiagaraUncType.UNC600
        ' These types fill the original eight-entry array in place, which is why at most COM7 can
        ' be described.
        strPortDescs(1) = "RS-232 Port #1"
        strPortDescs(2) = "RS-232 Port #2"
        Select Case intUncPortConfiguration
          Case VeltaLiaNiagaraUncPortConfiguration.UNC600_Option1 'COM1=RS-232, COM2=RS-232
            intMaxPortCount = 2
          Case VeltaLiaNiagaraUncPortConfiguration.UNC600_Option2 'COM1=RS-232, COM2=RS-232, COM3=RS-485
            intMaxPortCount = 3
            strPortDescs(3) = "RS-485 Port #1 (-ASD/MOD/MS Card Slot 2)"
          Case VeltaLiaNiagaraUncPortConfiguration.UNC600_Option3 'COM1=RS-232, COM2=RS-232, COM3=RS-485, COM4=RS-485
            intMaxPortCount = 4
            strPortDescs(3) = "RS-485 Port #1 (-ASD/MOD/MS Card Slot 2)"
            strPortDescs(4) = "RS-485 Port #2 (-ASD/MOD/MS Card Slot 3)"
          Case VeltaLiaNiagaraUncPortConfiguration.UNC600_Option4 'COM1=RS-232, COM2=RS-232, COM3=None, COM4=MODEM
            intMaxPortCount = 4
            ' An empty description makes the port loop add COM3 as an unavailable slot, keeping
            ' later COM numbers in their places.
            strPortDescs(3) = String.Empty
            strPortDescs(4) = "Modem"
            qtnSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortDescription = "Modem (COM4)"
          Case VeltaLiaNiagaraUncPortConfiguration.UNC600_Option5 'COM1=RS-232, COM2=RS-232, COM3=RS-485, COM4=MODEM
            intMaxPortCount = 4
            strPortDescs(3) = "RS-485 Port #1 (-ASD/MOD/MS Card Slot 2)"
            strPortDescs(4) = "Modem"
            qtnSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortDescription = "Modem (COM4)"
        End Select
      Case VeltaLiaNiagaraUncType.UNC610
        strPortDescs(1) = "RS-232 Port #1"
        strPortDescs(2) = "RS-232 Port #2"
        Select Case intUncPortConfiguration
          Case VeltaLiaNiagaraUncPortConfiguration.UNC610_Option1 'COM1=RS-232, COM2=RS-232
            intMaxPortCount = 2
          Case VeltaLiaNiagaraUncPortConfiguration.UNC610_Option2 'COM1=RS-232, COM2=RS-232, COM3=RS-485, COM4=RS-485
            intMaxPortCount = 4
            strPortDescs(3) = "RS-485 Port #1 (-ASD/MOD/MS Card Top Port)"
            strPortDescs(4) = "RS-485 Port #2 (-ASD/MOD/MS Card Bottom Port)"
          Case VeltaLiaNiagaraUncPortConfiguration.UNC610_Option3 'COM1=RS-232, COM2=RS-232, COM3=NONE, COM4=NONE, COM5=MODEM
            intMaxPortCount = 5
            strPortDescs(3) = String.Empty
            strPortDescs(4) = String.Empty
            strPortDescs(5) = "Modem"
            qtnSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortDescription = "Modem (COM5)"
          Case VeltaLiaNiagaraUncPortConfiguration.UNC610_Option4 'COM1=RS-232, COM2=RS-232, COM3=RS-485, COM4=RS-485, COM5=Modem
            intMaxPortCount = 5
            strPortDescs(3) = "RS-485 Port #1 (-ASD/MOD/MS Card Top Port)"
            strPortDescs(4) = "RS-485 Port #2 (-ASD/MOD/MS Card Bottom Port)"
            strPortDescs(5) = "Modem"
            qtnSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortDescription = "Modem (COM5)"
          Case VeltaLiaNiagaraUncPortConfiguration.UNC610_Option5 'COM1=RS-232, COM2=RS-232, COM3=NONE, COM4=NONE, COM5=RS-232, COM6=RS-232
            intMaxPortCount = 6
            strPortDescs(3) = String.Empty
            strPortDescs(4) = String.Empty
            strPortDescs(5) = "RS-232 Port #3 (-SER Card Top Port)"
            strPortDescs(6) = "RS-232 Port #4 (-SER Card Bottom Port)"
          Case VeltaLiaNiagaraUncPortConfiguration.UNC610_Option6 'COM1=RS-232, COM2=RS-232, COM3=RS-485, COM4=RS-485, COM5=RS-232, COM6=RS-232
            intMaxPortCount = 6
            strPortDescs(3) = "RS-485 Port #1 (-ASD/MOD/MS Card Top Port)"
            strPortDescs(4) = "RS-485 Port #2 (-ASD/MOD/MS Card Bottom Port)"
            strPortDescs(5) = "RS-232 Port #3 (-SER Card Top Port)"
            strPortDescs(6) = "RS-232 Port #4 (-SER Card Bottom Port)"
          Case VeltaLiaNiagaraUncPortConfiguration.UNC610_Option7 'COM1=RS-232, COM2=RS-232, COM3=NONE, COM4=NONE, COM5=RS-232, COM6=RS-232, COM7=MODEM
            intMaxPortCount = 7
            strPortDescs(3) = String.Empty
            strPortDescs(4) = String.Empty
            strPortDescs(5) = "RS-232 Port #3 (-SER Card Top Port)"
            strPortDescs(6) = "RS-232 Port #4 (-SER Card Bottom Port)"
            strPortDescs(7) = "Modem"
            qtnSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortDescription = "Modem (COM7)"
          Case VeltaLiaNiagaraUncPortConfiguration.UNC610_Option8 'COM1=RS-232, COM2=RS-232, COM3=RS-485, COM4=RS-485, COM5=RS-232, COM6=RS-232, COM7=MODEM
            intMaxPortCount = 7
            strPortDescs(3) = "RS-485 Port #1 (-ASD/MOD/MS Card Top Port)"
            strPortDescs(4) = "RS-485 Port #2 (-ASD/MOD/MS Card Bottom Port)"
            strPortDescs(5) = "RS-232 Port #3 (-SER Card Top Port)"
            strPortDescs(6) = "RS-232 Port #4 (-SER Card Bottom Port)"
            strPortDescs(7) = "Modem"
            qtnSlotList.FindBusSlot(VeltaLiaBusType.Modem).PortDescription = "Modem (COM7)"
        End Select
    End Select

    ' Creates COM1 up to COMn, each typed None until FillInExistingBusNodes binds a bus. For
    ' example, UNC610_Option3 yields COM1 and COM2 as available, COM3 and COM4 as unavailable, and
    ' COM5 as an unavailable "Modem" slot.
    For intPortIndex As Integer = 1 To intMaxPortCount
      Dim busSlot As New VeltaLiaNiagaraUncBusSlot("COM" & intPortIndex.ToString, VeltaLiaBusType.None)

      Select Case strPortDescs(intPortIndex)
        Case String.Empty
          busSlot.PortDescription = String.Empty
          busSlot.PortIsAvailable = False
        ' A COM slot that holds the modem is shown but unavailable. Its traffic belongs to the
        ' fixed Modem slot, whose description was set above.
        Case "Modem"
          busSlot.PortDescription = "Modem"
          busSlot.PortIsAvailable = False
        Case Else
          busSlot.PortDescription = strPortDescs(intPortIndex)
          busSlot.PortIsAvailable = True
      End Select
      qtnSlotList.Add(busSlot)
    Next

    Return qtnSlotList
  End Function

End Class
