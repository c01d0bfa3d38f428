' Builds and lays out ASD network content in a Niagara station XML document. PrepareAsdNetwork
' makes sure a network container exists for a service id and can place a PSI device at the station
' manager's cursor. CreateAsdDeviceBlock then dispatches on device type to a per-type builder that
' adds a device container and its fixed set of child blocks. MoveAsdChildBlocks later shifts the
' children of an existing device by its class, and each per-type move list names exactly the
' children that the matching create routine positions with the inner offsets.
Imports Aldenor.Qt.Node.Devices.Asd


Namespace Node.Devices.Niagara
Partial Public Class VeltaLiaNiagaraXmlFile


  Partial Public Class [AsdDevices]


    ''' <summary>
    ''' Containers and cursors are kept per service id on the station manager, so repeated calls for
    ''' one id are expected: the container is created once, resized on every call, and the PSI is
    ''' added at most once.
    ''' </summary>
    Public Shared Sub PrepareAsdNetwork(ByVal stationUnc As VeltaLiaNiagaraStationManager, ByVal boolCreatePsi As Boolean, ByVal intServiceId As Integer)
      Dim xmlPsi As Global.System.Xml.XmlElement

      If stationUnc.XmlIbsAsdNetwork(intServiceId) Is Nothing Then
        ' Service id 0 gives the name IbsAsdNetwork, and any other id gives IbsAsdNetwork_1. The
        ' new container sits at (10, 10).
        stationUnc.XmlIbsAsdNetwork(intServiceId) = CreateAsdNetwork(stationUnc.XmlStation, "IbsAsdNetwork" & Global.Aldenor.Types.SwString.IIf(intServiceId = 0, String.Empty, "_1"), 10, 10, intServiceId)
      End If

      ' Always resize to avoid increasing to an unnecessarily large size
      Node.SetSize(stationUnc.XmlIbsAsdNetwork(intServiceId), 1500, 1500)

      ' Create PSI if requested and not there already
      If Not boolCreatePsi Then Exit Sub
      ' An existing child whose name attribute is PSI ends the routine here, so the cursor moves
      ' only when a PSI is actually created.
      If SwXml.FindChildElementByAttributeValue(stationUnc.XmlIbsAsdNetwork(intServiceId), "name", "PSI") IsNot Nothing Then Exit Sub
      xmlPsi = Nothing
      ' The PSI takes the cursor's current position, and the cursor is then advanced so that later
      ' placements read its next position.
      Node.CreateNode(stationUnc.XmlIbsAsdNetwork(intServiceId), "PSI", "tridiumx.ibsAsd.devices.psi.IbsAsdPSI", "ibsAsd", stationUnc.AsdNetworkCursor(intServiceId).XInt, stationUnc.AsdNetworkCursor(intServiceId).YInt, "", xmlPsi)
      stationUnc.AsdNetworkCursor(intServiceId).MoveNext()
    End Sub


#Region " Asd Network Containers "

    ''' <summary>
    ''' Returns what Node.CreateNode returns for the container. The serviceId text is written into
    ''' the element handed back through CreateNode's last argument.
    ''' </summary>
    Public Shared Function CreateAsdNetwork(ByVal xmlParent As Global.System.Xml.XmlElement, ByVal strNodeName As String, ByVal intX As Integer, ByVal intY As Integer, ByVal intServiceId As Integer) As Global.System.Xml.XmlElement
      Dim xmlDoc As Global.System.Xml.XmlDocument

      xmlDoc = xmlParent.OwnerDocument

      ' Create the container node
      Dim xmlNode As Global.System.Xml.XmlElement = Nothing
      CreateAsdNetwork = Node.CreateNode(xmlParent, strNodeName, "tridiumx.ibsAsd.containers.IbsAsdNetwork", "ibsAsd", intX, intY, "", xmlNode)
      SwXml.SetChildNodeText(xmlNode, "serviceId", intServiceId.ToString, True)

    End Function


    ''' <summary>
    ''' Translates the GCM block type with VeltaLiaAsdDeviceNode.GcmBlockTypeToAsdDeviceType and
    ''' forwards every other argument unchanged to the enum overload.
    ''' </summary>
    Public Shared Function CreateAsdDeviceBlock(ByVal strGcmBlockType As String, ByVal strAsdDeviceName As String, ByVal xmlParent As Global.System.Xml.XmlElement, ByVal intX As Integer, ByVal intY As Integer, ByVal intDeviceAddress As Integer, ByVal intInnerXOffset As Integer, ByVal intInnerYOffset As Integer) As Global.System.Xml.XmlElement
      Return CreateAsdDeviceBlock(VeltaLiaAsdDeviceNode.GcmBlockTypeToAsdDeviceType(strGcmBlockType), strAsdDeviceName, xmlParent, intX, intY, intDeviceAddress, intInnerXOffset, intInnerYOffset)
    End Function


    Public Shared Function CreateAsdDeviceBlock(ByVal intAsdDeviceType As VeltaLiaAsdDeviceType, ByVal strAsdDeviceName As String, ByVal xmlParent As Global.System.Xml.XmlElement, ByVal intX As Integer, ByVal intY As Integer, ByVal intDeviceAddress As Integer, ByVal intInnerXOffset As Integer, ByVal intInnerYOffset As Integer) As Global.System.Xml.XmlElement
      Dim xmlDeviceBlockNode As Global.System.Xml.XmlElement = Nothing

      ' Device types without a case here return Nothing, so callers must check the result before
      ' using it.
      Select Case intAsdDeviceType
        Case VeltaLiaAsdDeviceType.Zone2
          xmlDeviceBlockNode = CreateZone2Block(strAsdDeviceName, xmlParent, intX, intY, intDeviceAddress, intInnerXOffset, intInnerYOffset)
        Case VeltaLiaAsdDeviceType.Pem
          xmlDeviceBlockNode = CreatePemBlock(strAsdDeviceName, xmlParent, intX, intY, intDeviceAddress, intInnerXOffset, intInnerYOffset)
        Case VeltaLiaAsdDeviceType.Flow2
          xmlDeviceBlockNode = CreateFlow2Block(strAsdDeviceName, xmlParent, intX, intY, intDeviceAddress, intInnerXOffset, intInnerYOffset)
        Case VeltaLiaAsdDeviceType.MnFlow
          xmlDeviceBlockNode = CreateMnFlowBlock(strAsdDeviceName, xmlParent, intX, intY, intDeviceAddress, intInnerXOffset, intInnerYOffset)
        Case VeltaLiaAsdDeviceType.Mn
          xmlDeviceBlockNode = CreateMN2kBlock(strAsdDeviceName, xmlParent, intX, intY, intDeviceAddress, intInnerXOffset, intInnerYOffset)
        Case VeltaLiaAsdDeviceType.Lim
          xmlDeviceBlockNode = CreateLimBlock(strAsdDeviceName, xmlParent, intX, intY, intDeviceAddress, intInnerXOffset, intInnerYOffset)
        Case Else
          xmlDeviceBlockNode = Nothing
      End Select

      Return xmlDeviceBlockNode

    End Function


    ''' <summary>
    ''' Dispatches on the Niagara class of xmlParent. LIM, the RNET, RLCM and POLL GCM classes, and
    ''' SGRP2 are recognised and left unchanged, while any other class stops at Debugger.Break.
    ''' </summary>
    Public Shared Sub MoveAsdChildBlocks(ByVal xmlParent As Global.System.Xml.XmlElement, ByVal intXOffset As Integer, ByVal intYOffset As Integer)
      Dim strClass As String

      strClass = Node.GetClass(xmlParent)

      Select Case strClass
        Case "tridiumx.ibsAsd.devices.zone2.IbsAsdZone2"
          MoveZone2ChildBlocks(xmlParent, intXOffset, intYOffset)
        Case "tridiumx.ibsAsd.devices.pem.IbsAsdPEM"
          MovePemChildBlocks(xmlParent, intXOffset, intYOffset)
        Case "tridiumx.ibsAsd.devices.mnFlow.IbsAsdMnFlow"
          MoveMnFlowChildBlocks(xmlParent, intXOffset, intYOffset)
        Case "tridiumx.ibsAsd.devices.mn2k.IbsAsdMN2k"
          MoveMN2kChildBlocks(xmlParent, intXOffset, intYOffset)
        Case "tridiumx.ibsAsd.devices.flow2.IbsAsdFlow2"
          MoveFlow2ChildBlocks(xmlParent, intXOffset, intYOffset)
        Case "tridiumx.ibsAsd.devices.lim.IbsAsdLIM"
        Case NiagaraClassNames.Aldenor.Gcm.GetClassName("RNET")
        Case NiagaraClassNames.Aldenor.Gcm.GetClassName("RLCM")
        Case NiagaraClassNames.Aldenor.Gcm.GetClassName("POLL")
        Case "tridiumx.ibsAsd.groupControl.sgrp2.IbsAsdSGRP2"
        Case Else
          Debugger.Break()
      End Select

    End Sub


#End Region ' Asd Network Containers

#Region " Zone2 "

    ''' <summary>
    ''' Creates the Zone2 container at (intX, intY), sized 1500 by 1500 and holding its
    ''' deviceAddress. It then adds eight child blocks whose class names come from
    ''' NiagaraClassNames.Asd.Zone2Objects, keyed by the child name.
    ''' </summary>
    Public Shared Function CreateZone2Block(ByVal strAsdDeviceContainerName As String, ByVal xmlParent As Global.System.Xml.XmlElement, ByVal intX As Integer, ByVal intY As Integer, ByVal intDeviceAddress As Integer, ByVal intInnerXOffset As Integer, ByVal intInnerYOffset As Integer) As Global.System.Xml.XmlElement
      Dim xmlDoc As Global.System.Xml.XmlDocument
      Dim xmlZ2 As Global.System.Xml.XmlElement

      xmlDoc = xmlParent.OwnerDocument

      ' Create the container node
      Dim xmlNode As Global.System.Xml.XmlElement = Nothing
      xmlZ2 = Node.CreateNode(xmlParent, strAsdDeviceContainerName, "tridiumx.ibsAsd.devices.zone2.IbsAsdZone2", "ibsAsd", intX, intY, "", xmlNode)
      Node.AppendSizeElement(xmlNode, 1500, 1500)
      SwXml.AppendNamedNode(xmlNode, "deviceAddress", intDeviceAddress.ToString)

      ' Create the children
      Node.CreateNode(xmlZ2, "MZ2EmsAi", NiagaraClassNames.Asd.Zone2Objects("MZ2EmsAi"), "ibsAsd", 0 + intInnerXOffset, 0 + intInnerYOffset, "", Nothing)
      ' Seven children sit at fixed positions shifted by the inner offsets; with offsets (20, 30),
      ' MZ2Outputs lands at (100, 350).
      Node.CreateNode(xmlZ2, "MZ2EmsDi", NiagaraClassNames.Asd.Zone2Objects("MZ2EmsDi"), "ibsAsd", 0 + intInnerXOffset, 160 + intInnerYOffset, "", Nothing)
      Node.CreateNode(xmlZ2, "MZ2UiAv", NiagaraClassNames.Asd.Zone2Objects("MZ2UiAv"), "ibsAsd", 96 + intInnerXOffset, 0 + intInnerYOffset, "", Nothing)
      Node.CreateNode(xmlZ2, "MZ2UiDv", NiagaraClassNames.Asd.Zone2Objects("MZ2UiDv"), "ibsAsd", 96 + intInnerXOffset, 160 + intInnerYOffset, "", Nothing)
      Node.CreateNode(xmlZ2, "MZ2Outputs", NiagaraClassNames.Asd.Zone2Objects("MZ2Outputs"), "ibsAsd", 80 + intInnerXOffset, 320 + intInnerYOffset, "", Nothing)
      Node.CreateNode(xmlZ2, "MZ2WindowAv", NiagaraClassNames.Asd.Zone2Objects("MZ2WindowAv"), "ibsAsd", 64 + intInnerXOffset, 544 + intInnerYOffset, "", Nothing)
      Node.CreateNode(xmlZ2, "MZ2WindowDv", NiagaraClassNames.Asd.Zone2Objects("MZ2WindowDv"), "ibsAsd", 64 + intInnerXOffset, 704 + intInnerYOffset, "", Nothing)
      ' MZ2Diag ignores the inner offsets and stays at (1328, 0), which is why
      ' MoveZone2ChildBlocks leaves it out of its list.
      Node.CreateNode(xmlZ2, "MZ2Diag", NiagaraClassNames.Asd.Zone2Objects("MZ2Diag"), "ibsAsd", 1328, 0, "", Nothing)

      Return xmlZ2

    End Function


    ''' <summary>
    ''' Shifts only the seven offset-placed Zone2 children through Node.MoveChildNodes. The name
    ''' list must stay in step with the names used in CreateZone2Block.
    ''' </summary>
    Public Shared Sub MoveZone2ChildBlocks(ByVal xmlParent As Global.System.Xml.XmlElement, ByVal intXOffset As Integer, ByVal intYOffset As Integer)
      Dim astrChildNames() As String = {"MZ2EmsAi", "MZ2EmsDi", "MZ2UiAv", "MZ2UiDv", "MZ2Outputs", "MZ2WindowAv", "MZ2WindowDv"}
      Node.MoveChildNodes(xmlParent, astrChildNames, intXOffset, intYOffset)
    End Sub


#End Region

#Region " PEM "

    ''' <summary>
    ''' Follows the Zone2 pattern: a 1500 by 1500 PEM container holding its deviceAddress, plus five
    ''' children whose classes come from their NiagaraClassNames.Asd.PemObjects keys.
    ''' </summary>
    Public Shared Function CreatePemBlock(ByVal strAsdDeviceContainerName As String, ByVal xmlParent As Global.System.Xml.XmlElement, ByVal intX As Integer, ByVal intY As Integer, ByVal intDeviceAddress As Integer, ByVal intInnerXOffset As Integer, ByVal intInnerYOffset As Integer) As Global.System.Xml.XmlElement
      Dim xmlDoc As Global.System.Xml.XmlDocument
      Dim xmlPemRoot As Global.System.Xml.XmlElement

      xmlDoc = xmlParent.OwnerDocument

      ' Create the container node
      Dim xmlNode As Global.System.Xml.XmlElement = Nothing
      xmlPemRoot = Node.CreateNode(xmlParent, strAsdDeviceContainerName, "tridiumx.ibsAsd.devices.pem.IbsAsdPEM", "ibsAsd", intX, intY, "", xmlNode)
      Node.AppendSizeElement(xmlNode, 1500, 1500)
      SwXml.AppendNamedNode(xmlNode, "deviceAddress", intDeviceAddress.ToString)

      ' Create the children
      Node.CreateNode(xmlPemRoot, "PemEmsAi", NiagaraClassNames.Asd.PemObjects("PemEmsAi"), "ibsAsd", 0 + intInnerXOffset, 0 + intInnerYOffset, "", Nothing)
      ' With inner offsets (0, 0), the four offset-placed children land at (0,0), (0,304), (96,0)
      ' and (112,240).
      Node.CreateNode(xmlPemRoot, "PemEmsDi", NiagaraClassNames.Asd.PemObjects("PemEmsDi"), "ibsAsd", 0 + intInnerXOffset, 304 + intInnerYOffset, "", Nothing)
      Node.CreateNode(xmlPemRoot, "PemInputOutput", NiagaraClassNames.Asd.PemObjects("PemInputOutput"), "ibsAsd", 96 + intInnerXOffset, 0 + intInnerYOffset, "", Nothing)
      Node.CreateNode(xmlPemRoot, "PemWindow", NiagaraClassNames.Asd.PemObjects("PemWindow"), "ibsAsd", 112 + intInnerXOffset, 240 + intInnerYOffset, "", Nothing)
      ' PemDiag is fixed at (1328, 0) whatever the inner offsets are, so it is absent from the PEM
      ' move list.
      Node.CreateNode(xmlPemRoot, "PemDiag", NiagaraClassNames.Asd.PemObjects("PemDiag"), "ibsAsd", 1328, 0, "", Nothing)

      Return xmlPemRoot

    End Function


    ''' <summary>
    ''' Moves the four PEM children positioned with inner offsets and leaves PemDiag where it was
    ''' created.
    ''' </summary>
    Public Shared Sub MovePemChildBlocks(ByVal xmlParent As Global.System.Xml.XmlElement, ByVal intXOffset As Integer, ByVal intYOffset As Integer)
      Dim astrChildNames() As String = {"PemEmsAi", "PemEmsDi", "PemInputOutput", "PemWindow"}
      Node.MoveChildNodes(xmlParent, astrChildNames, intXOffset, intYOffset)
    End Sub


#End Region


  End Class

End Class

End Namespace
