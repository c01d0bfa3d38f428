' Holds a list of device nodes and searches, filters and updates it, optionally descending through
' the tree that each device's child buses form, where every bus holds its own device list.
' Recursive members walk device, then its buses, then their devices, depth-first, so results
' follow pre-order. Sorting and list indexing are handed to shared VeltaLiaNodeList helpers, while
' the ASD and BACnet members test or convert devices using flags exposed by each node.
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Dx
Imports Aldenor.Data
Imports Aldenor.Qt.Node.Devices

Namespace Node.Devices
Public Class VeltaLiaDeviceList
    Inherits List(Of VeltaLiaDeviceNode)

#Region " Finds "
    ''' <summary>
    ''' Returns the first device in pre-order whose name matches: a device is checked before its
    ''' descendants, which are checked before its later siblings. With boolIgnoreIfTempFlagSet, a
    ''' matching device whose TempFlag is set is passed over and the search goes on, so a flagged
    ''' device can be followed by an unflagged one of the same name.
    ''' </summary>
    Public Function FindDeviceByName(ByVal strName As String, _
                             Optional ByVal boolRecurse As Boolean = False, _
                             Optional ByVal boolIgnoreIfTempFlagSet As Boolean = False) As VeltaLiaDeviceNode
        For Each objDevice As VeltaLiaDeviceNode In Me
            If objDevice.Name.Value = strName Then
                If Not (boolIgnoreIfTempFlagSet AndAlso objDevice.TempFlag) Then
                    Return objDevice
                End If
            End If
            If boolRecurse Then
                For Each objBus As VeltaLiaBusNode In objDevice.GetChildBuses
                    ' Nested calls always pass True, so once recursion starts the whole subtree
                    ' below this bus is searched.
                    Dim objDeviceFound As VeltaLiaDeviceNode = objBus.GetChildDevices.FindDeviceByName(strName, True, boolIgnoreIfTempFlagSet)
                    If objDeviceFound IsNot Nothing Then
                        Return objDeviceFound
                    End If
                Next
            End If
        Next
        Return Nothing    ' not found
    End Function

    Public Function FindDeviceByNameAndPropertyValue(Of T As VeltaLiaDxBase)(ByVal strName As String, _
                                                                        ByVal strPropertyName As String, _
                                                                        ByVal dxPropertyValue As T, _
                                                                        Optional ByVal boolRecurse As Boolean = False) As VeltaLiaDeviceNode
        For Each objDevice As VeltaLiaDeviceNode In Me
            ' AndAlso means the property is only looked up on devices whose name already matches.
            If objDevice.Name.Value = strName _
            AndAlso objDevice.NodeProperties.GetPropertyValue(Of T)(strPropertyName).Equals(dxPropertyValue) Then
                Return objDevice
            End If
            If boolRecurse Then
                For Each objBus As VeltaLiaBusNode In objDevice.GetChildBuses
                    Dim objDeviceFound As VeltaLiaDeviceNode = objBus.GetChildDevices.FindDeviceByNameAndPropertyValue(Of T)(strName, strPropertyName, dxPropertyValue, True)
                    If objDeviceFound IsNot Nothing Then
                        Return objDeviceFound
                    End If
                Next
            End If
        Next
        Return Nothing    ' not found
    End Function

    ''' <summary>
    ''' Matches from every level go into one accumulator list that is passed down the recursion, and
    ''' the same list is returned. A caller can pass an existing list to append to it; for example,
    ''' a list already holding 2 devices, plus 3 new matches, comes back with 5.
    ''' </summary>
    Public Function FindDevicesByType(ByVal type As Type, Optional ByVal boolRecurse As Boolean = False, Optional ByVal listDevicesFound As VeltaLiaDeviceList = Nothing) As VeltaLiaDeviceList
        If listDevicesFound Is Nothing Then
            listDevicesFound = New VeltaLiaDeviceList
        End If
        For Each devNode As VeltaLiaDeviceNode In Me
            If SwType.IsSameClassOrSubclass(devNode, type) Then
                listDevicesFound.Add(devNode)
            End If
            If boolRecurse Then
                For Each busNode As VeltaLiaBusNode In devNode.GetChildBuses
                    busNode.GetChildDevices.FindDevicesByType(type, boolRecurse, listDevicesFound)
                Next
            End If
        Next
        Return listDevicesFound
    End Function

    ''' <summary>
    ''' Searches only this level, not child buses, and returns the first device with that QTNID.
    ''' </summary>
    Public Function FindDeviceByQtnid(ByVal intQtnid As Integer) As VeltaLiaDeviceNode
        For Each objDevice As VeltaLiaDeviceNode In Me
            If objDevice.QTNID.Value = intQtnid Then
                Return objDevice
            End If
        Next
        Return Nothing
    End Function
#End Region

#Region " Sorts "
    Public Function SortByProperty(ByVal strPropertyName As String) As List(Of VeltaLiaDeviceNode)
        Return VeltaLiaNodeList.SortByProperty(Of VeltaLiaDeviceNode)(Me, strPropertyName)
    End Function
#End Region

#Region " Clone "
    ''' <summary>
    ''' Builds a new list holding the same device entries in the same order, so adding or removing
    ''' items in the clone leaves this list unchanged.
    ''' </summary>
    Public Function Clone() As VeltaLiaDeviceList
        Dim listNew As New VeltaLiaDeviceList
        For Each objDevice As VeltaLiaDeviceNode In Me
            listNew.Add(objDevice)
        Next
        Return listNew
    End Function
#End Region

#Region " ASD "
    ''' <summary>
    ''' An empty list returns True, since no device fails the test; only this level is checked.
    ''' </summary>
    Public Function AreAllDevicesAsd() As Boolean
        For Each dev As VeltaLiaDeviceNode In Me
            If Not dev.IsAsdDevice Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Devices that are not ASD are skipped, so the result can be shorter than this list, or empty.
    ''' </summary>
    Public Function ToAsdDeviceList() As VeltaLiaAsdDeviceList
        Dim listAsd As New VeltaLiaAsdDeviceList
        For Each dev As VeltaLiaDeviceNode In Me
            If dev.IsAsdDevice Then
                listAsd.Add(dev.CastToAsdDevice)
            End If
        Next
        Return listAsd
    End Function
#End Region

#Region " BACNet "
    ''' <summary>
    ''' Like the ASD check, an empty list yields True and child buses are not visited.
    ''' </summary>
    Public Function AreAllDevicesBacnet() As Boolean
        For Each dev As VeltaLiaDeviceNode In Me
            If Not dev.IsBacnetDevice Then
                Return False
            End If
        Next
        Return True
    End Function
#End Region

#Region " Utils "
    Public Sub SetListIndex()
        VeltaLiaNodeList.SetListIndex(Of VeltaLiaDeviceNode)(Me)
    End Sub

    ''' <summary>
    ''' Resets the flags that FindDeviceByName can skip when boolIgnoreIfTempFlagSet is used; with
    ''' boolRecurse every descendant device is reset as well.
    ''' </summary>
    Public Sub ClearTempFlags(ByVal boolRecurse As Boolean)
        For Each dev As VeltaLiaDeviceNode In Me
            dev.TempFlag = False
            If boolRecurse Then
                For Each bus As VeltaLiaBusNode In dev.GetChildBuses
                    bus.GetChildDevices.ClearTempFlags(True)
                Next
            End If
        Next
    End Sub
#End Region

End Class
End Namespace
