' Holds the AsdPoint objects for one ASD device. The generic base loader fills the list from an
' Excel workbook, and then every point is given the same parent device. The list can also be
' copied point by point and searched by physical point name.
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdCircuits
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks

Namespace PmToBeMoved
Public Class AsdPointList
    Inherits SwPhysicalNetworkDevicePointList(Of AsdPoint)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Function Clone() As AsdPointList
        Dim list As New AsdPointList
        For Each pt As AsdPoint In Me
            list.Add(pt.Clone)
        Next

        Return list
    End Function

    Public Function FindByPhysicalPointName(ByVal strPhysicalPointName As String) As AsdPoint
        For Each Pt As AsdPoint In Me
            ' Both sides are upper-cased, so "ai3" matches "AI3". The first match in list order is
            ' returned.
            If Pt.AsdPhysicalPointName.ToUpper = strPhysicalPointName.ToUpper Then
                Return Pt
            End If
        Next

        Return Nothing
    End Function

    Public Sub SetParentDevice(ByVal deviceAsd As VeltaLiaAsdDeviceNode)
        For Each Pt As AsdPoint In Me
            Pt.ParentDevice = deviceAsd
        Next
    End Sub

    Shared Function FromExcel(ByVal strFileName As String, ByVal strWorkbookName As String, ByVal device As VeltaLiaAsdDeviceNode, ByRef strError As String) As AsdPointList
        Dim list As New AsdPointList
        ' Any loader error passes out through strError. The parent is still set and the list is
        ' still returned, even if it is empty.
        strError = SwPhysicalNetworkDevicePointList(Of AsdPoint).LoadFromExcel(list, strFileName, strWorkbookName)
        list.SetParentDevice(device)

        Return list
    End Function
End Class
End Namespace
