' Holds the Niagara device nodes of a project graph and offers lookups and filters over them.
' LoadFromGraph builds the list and, per device, can unload, load or pre-load its station,
' reporting each outcome into a new message collection passed back by reference. Lookups by device
' or station name ignore case and return the first match or Nothing. FindByXml and FindBySwid
' reduce their input to a station name and pass it to FindByStationName. The GetUncStations
' overloads and FindEnterpriseServer filter by device type.
Imports Aldenor
Imports Aldenor.Types
Namespace Node.Devices.Niagara
Public Class VeltaLiaNiagaraDeviceList
    Inherits List(Of VeltaLiaNiagaraDeviceNode)
    Implements Base.IVeltaLiaNodeList


    ''' <summary>
    ''' Instantiate a new Nodes List from An existing Graph
    ''' </summary>
    ''' <param name="graph">The Graph to instantiate the list from</param>
    ''' <returns>A new instance of SwNodes</returns>
    '''
    Public Shared Function LoadFromGraph(ByVal graph As Projects.VeltaLiaProjectGraph, ByVal listDeviceNames As List(Of String), ByVal boolUnload As Boolean, ByVal boolLoad As Boolean, ByVal boolPreLoad As Boolean, ByVal strXmlFileName As String, ByRef mlOutput As Global.Aldenor.Types.SwMessageCollection) As VeltaLiaNiagaraDeviceList
        Dim strError As String = String.Empty
        ' A new collection replaces whatever the caller passed in, so messages from earlier calls
        ' are not kept.
        mlOutput = New Global.Aldenor.Types.SwMessageCollection
        Dim lst As New VeltaLiaNiagaraDeviceList
        For Each GraphNode As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode In graph.Nodes.Values
            ' Exact type match, so subclasses of VeltaLiaNiagaraDeviceNode are skipped.
            If GraphNode.GetType Is GetType(VeltaLiaNiagaraDeviceNode) Then
                Dim DeviceNode As VeltaLiaNiagaraDeviceNode = CType(GraphNode, VeltaLiaNiagaraDeviceNode)
                ' Nothing means no filter; a given list is matched with Contains, which is
                ' case-sensitive, unlike the Find methods below.
                If Not listDeviceNames Is Nothing Then
                    If Not listDeviceNames.Contains(DeviceNode.Name.Value) Then Continue For
                End If
                strError = String.Empty
                ' Unloading runs before the load step, so with both flags True a loaded station is
                ' unloaded first and the load branch then checks IsLoaded again.
                If boolUnload Then
                    If DeviceNode.StationManager.IsLoaded Then
                        mlOutput.AddMessage("Unloading Station for Niagara Device '" & DeviceNode.Name.Value & "': " & strError, SwMessageType.Info, 0, 0)
                        DeviceNode.StationManager.UnloadStation()
                    End If
                End If

                ' Loading wins over pre-loading; the pre-load branch is reached only when boolLoad
                ' is False.
                If boolLoad Then
                    If DeviceNode.StationManager.IsLoaded Then
                        mlOutput.AddMessage("Station for Niagara Device '" & DeviceNode.Name.Value & "' is already loaded", SwMessageType.Info, 0, 0)
                    Else
                        ' An empty returned string means success, and any other text is logged as
                        ' a Fatal message.
                        strError = DeviceNode.StationManager.LoadStation(strXmlFileName)
                        If Not strError = String.Empty Then
                            mlOutput.AddMessage("Unable to Load Station for Niagara Device '" & DeviceNode.Name.Value & "': " & strError, SwMessageType.Fatal, 0, 0)
                        Else
                            mlOutput.AddMessage("Station for Niagara Device '" & DeviceNode.Name.Value & "' loaded successfully", SwMessageType.Info, 0, 0)
                        End If
                    End If

                ElseIf boolPreLoad Then

                    If DeviceNode.StationManager.IsPreLoaded Then
                        mlOutput.AddMessage("Station for Niagara Device '" & DeviceNode.Name.Value & "' is already pre-loaded", SwMessageType.Info, 0, 0)
                    Else
                        strError = DeviceNode.StationManager.PreLoadStation(strXmlFileName)
                        If Not strError = String.Empty Then
                            ' A failed pre-load is reported with the same wording as a failed
                            ' load.
                            mlOutput.AddMessage("Unable to Load Station for Niagara Device '" & DeviceNode.Name.Value & "': " & strError, SwMessageType.Fatal, 0, 0)
                        Else
                            mlOutput.AddMessage("Station for Niagara Device '" & DeviceNode.Name.Value & "' pre-loaded successfully", SwMessageType.Info, 0, 0)
                        End If
                    End If

                End If

                ' The device is added even when its station failed to load, so callers must check
                ' mlOutput for Fatal messages.
                lst.Add(DeviceNode)
            End If
        Next
        Return lst
    End Function

    Public Function FindDeviceByDeviceName(ByVal strDeviceName As String) As VeltaLiaNiagaraDeviceNode
        For Each DeviceNode As VeltaLiaNiagaraDeviceNode In Me
            ' Lowercases both sides on each pass, which gives the same match as FindByDeviceName.
            If DeviceNode.Name.Value.ToLower = strDeviceName.ToLower Then
                Return DeviceNode
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the station manager, or Nothing with strError set to the reason. With
    ''' boolEnsureLoaded True, a device that exists but has no loaded station also gives Nothing. On
    ''' success strError is cleared.
    ''' </summary>
    Public Function FindStationByDeviceName(ByVal strDeviceName As String, ByVal boolEnsureLoaded As Boolean, ByRef strError As String) As VeltaLiaNiagaraStationManager
        Dim DeviceNode As VeltaLiaNiagaraDeviceNode = FindDeviceByDeviceName(strDeviceName)
        If DeviceNode Is Nothing Then
            strError = "Station for Destination Niagara Device '" & strDeviceName & "' is not available"
            Return Nothing

        ElseIf boolEnsureLoaded AndAlso Not DeviceNode.StationManager.IsLoaded Then
            strError = "Station for Destination Niagara Device '" & strDeviceName & "' is not loaded"
            Return Nothing

        End If
        strError = String.Empty
        Return DeviceNode.StationManager
    End Function
    Public Function FindByStationName(ByVal strStationName As String) As VeltaLiaNiagaraDeviceNode
        ' The search name is lowercased once and compared with each station name lowercased, so
        ' "Main" and "MAIN" find the same device.
        strStationName = strStationName.ToLower
        For Each DeviceNode As VeltaLiaNiagaraDeviceNode In Me
            If DeviceNode.StationName.Value.ToLower = strStationName Then
                Return DeviceNode
            End If
        Next
        Return Nothing
    End Function

    Public Function FindByDeviceName(ByVal strDeviceName As String) As VeltaLiaNiagaraDeviceNode
        strDeviceName = strDeviceName.ToLower
        For Each DeviceNode As VeltaLiaNiagaraDeviceNode In Me
            If DeviceNode.Name.Value.ToLower = strDeviceName Then
                Return DeviceNode
            End If
        Next
        Return Nothing
    End Function

    Public Function FindBySwid(ByVal strSwid As String) As VeltaLiaNiagaraDeviceNode
        ' The Swid is reduced to a station name, so the match is on StationName, not on the device
        ' Name.
        Dim strStationName As String = Niagara.VeltaLiaNiagaraXmlFile.Swid.GetStationName(strSwid)
        Return FindByStationName(strStationName)
    End Function

    Public Function FindByXml(ByVal xmlNode As System.Xml.XmlElement) As VeltaLiaNiagaraDeviceNode
        Dim strSwid As String = Niagara.VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlNode)
        Return FindBySwid(strSwid)
    End Function

    Public Function GetUncStations() As VeltaLiaNiagaraDeviceList
        Dim lst As New VeltaLiaNiagaraDeviceList
        For Each DeviceNode As VeltaLiaNiagaraDeviceNode In Me
            ' Keeps only UNC devices and leaves their order unchanged.
            If DeviceNode.NiagaraDeviceType.Value = VeltaLiaNiagaraDeviceType.UNC Then
                lst.Add(DeviceNode)
            End If
        Next
        Return lst
    End Function
    Public Function GetUncStations(ByVal strUncStationNames() As String) As VeltaLiaNiagaraDeviceList
        Dim lst As New VeltaLiaNiagaraDeviceList
        For Each DeviceNode As VeltaLiaNiagaraDeviceNode In Me
            ' Array.IndexOf compares exactly, so station names must match in case here, unlike
            ' FindByStationName.
            If DeviceNode.NiagaraDeviceType.Value = VeltaLiaNiagaraDeviceType.UNC AndAlso Array.IndexOf(strUncStationNames, DeviceNode.StationName.Value) <> -1 Then
                lst.Add(DeviceNode)
            End If
        Next
        Return lst
    End Function
    Public Function GetUncStations(ByVal listUncStationNames As List(Of String)) As VeltaLiaNiagaraDeviceList
        Dim lst As New VeltaLiaNiagaraDeviceList
        For Each DeviceNode As VeltaLiaNiagaraDeviceNode In Me
            ' List.Contains is likewise case-sensitive, so this overload keeps the same rule as
            ' the array version.
            If DeviceNode.NiagaraDeviceType.Value = VeltaLiaNiagaraDeviceType.UNC AndAlso listUncStationNames.Contains(DeviceNode.StationName.Value) Then
                lst.Add(DeviceNode)
            End If
        Next
        Return lst
    End Function

    Public Function FindEnterpriseServer() As VeltaLiaNiagaraDeviceNode
        For Each DeviceNode As VeltaLiaNiagaraDeviceNode In Me
            ' Returns the first ES device found; any further ES devices are never reached, and
            ' Nothing means there is none.
            If DeviceNode.NiagaraDeviceType.Value = VeltaLiaNiagaraDeviceType.ES Then
                Return DeviceNode
            End If
        Next
        Return Nothing
    End Function

End Class
End Namespace
