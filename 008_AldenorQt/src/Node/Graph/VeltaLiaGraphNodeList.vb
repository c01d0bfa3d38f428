' Adds linear searches to a list of graph nodes: by id, by exact name and by physical folder name.
' Each search returns the first match in list order, or Nothing. Assigning list indexes is handed
' to a shared generic helper on the base node list.
Imports Aldenor.Qt.Node.Base

Namespace Node.Graph
    Public Class VeltaLiaGraphNodeList
        Inherits List(Of VeltaLiaGraphNode)

        Public Function FindById(ByVal intQTNID As Integer) As VeltaLiaGraphNode
            For Each bnRef In Me
                If bnRef.QTNID.Value = intQTNID Then Return bnRef
            Next bnRef
            Return Nothing
        End Function

        Public Function FindByName(ByVal strName As String) As VeltaLiaGraphNode
            For Each bnRef In Me
                ' This comparison is case-sensitive, unlike the dictionary's lookup by type and
                ' name.
                If bnRef.Name.Value = strName Then Return bnRef
            Next bnRef
            Return Nothing
        End Function

        Public Function FindByPhysicalFolderName(ByVal strPhysicalFolderName As String) As VeltaLiaGraphNode
            For Each bnRef In Me
                If bnRef.GetPhyiscalFolderName() = strPhysicalFolderName Then Return bnRef
            Next bnRef
            Return Nothing
        End Function

        Public Sub SetListIndex()
            VeltaLiaNodeList.SetListIndex(Of VeltaLiaGraphNode)(Me)
        End Sub

    End Class

End Namespace
