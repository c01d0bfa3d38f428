' Extends an integer-keyed dictionary of graph nodes with two linear scans over its values. One
' finds a node by type and name, ignoring case. The other collects every node typed Device into a
' device list.
Imports Aldenor.Qt.Node.Devices

Namespace Node.Graph
    Public Class VeltaLiaGraphNodeDictionary
        Inherits Dictionary(Of Integer, VeltaLiaGraphNode)

        Public Function FindByTypeAndName(ByVal intNodeType As VeltaLiaGraphNodeType, ByVal strNodeName As String) As VeltaLiaGraphNode
            ' The argument is lowered once here and each node name is lowered in the loop, so the
            ' match ignores case; a Nothing name throws here.
            strNodeName = strNodeName.ToLower
            For Each bnRef In Me.Values
                If bnRef.NodeType.Value = intNodeType Then
                    If bnRef.Name.Value.ToLower = strNodeName Then Return bnRef
                End If
            Next bnRef
            ' Reached only when no node matches. Otherwise the first hit in the dictionary's value
            ' order is returned.
            Return Nothing
        End Function

        Public Function FindAllDevices() As VeltaLiaDeviceList
            Dim result As New VeltaLiaDeviceList
            For Each bnRef In Me.Values
                If bnRef.NodeType.Value = VeltaLiaGraphNodeType.Device Then
                    ' A node typed Device that is not an VeltaLiaDeviceNode makes this cast throw.
                    result.Add(CType(bnRef, VeltaLiaDeviceNode))
                End If
            Next bnRef
            Return result
        End Function
    End Class

End Namespace
