' Static helpers over lists of nodes: flattening a list into a DataTable, shallow copying, sorting
' by a property, retyping, numbering positions and searching by name or property value.
' LoadDataTable builds the whole column schema from one sample node, its sub-nodes and optional
' interfaces. It then fills one row per node from that node's own properties and sub-nodes, so
' columns a node has no matching property for stay empty. SortByProperty sorts a copy and leaves
' the caller's list as it was.
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Interface
Imports Aldenor.Qt.UI.Tree

Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq


Namespace Node.Base
    Public Class VeltaLiaNodeList
        Inherits List(Of VeltaLiaNode)

        ''' <summary>
        ''' Bit flags tested with And: None is 0, AddRelativePathColumn is 1 and AddItemTypeColumn
        ''' is 2, so a value of 3 asks for both extra columns.
        ''' </summary>
        Public Enum LoadDataTableOptions
            None
            AddRelativePathColumn
            AddItemTypeColumn
        End Enum

        Public Shared Function LoadDataTable(list As List(Of VeltaLiaNode), ByVal qtSample As VeltaLiaNode, Optional ByVal intOptions As LoadDataTableOptions = LoadDataTableOptions.None,
                               Optional tnRelativeToTreeNode As VeltaLiaTreeNode = Nothing, Optional listInterfaces As VeltaLiaNodeInterfaceList = Nothing) As DataTable
            ' Creates a datatable with all of the columns, including the columns for the subnodes.
            Dim propertyset As VeltaLiaNodePropertySet = qtSample.NodeProperties
            ' Passing False keeps every property that has a column type, not just those loaded
            ' from the database.
            LoadDataTable = propertyset.CreateDataTable(False)
            ' Sub-node columns are prefixed with the sub-node name and a dot, e.g. sub-node
            ' 'Owner' with property 'Name' gives 'Owner.Name'; FillDataRow below strips the same
            ' prefix to find the property again.
            For Each subnode As VeltaLiaNodeSubNode In qtSample.CreateSubNodeList(True)
                Dim propertysetSub As VeltaLiaNodePropertySet = subnode.QtNode.NodeProperties
                propertysetSub.AddDataTableColumns(LoadDataTable, subnode.SubNodeName & ".")
            Next

            If Not listInterfaces Is Nothing Then
                For Each xface As VeltaLiaNodeInterface In listInterfaces
                    ' Interface columns get no prefix, so their property names must differ from
                    ' the node's own, as a DataTable rejects duplicate column names.
                    xface.NodeProperties.AddDataTableColumns(LoadDataTable, "")
                Next
            End If

            ' Each row keeps a reference to its source node here, so code reading the table can
            ' get back to the node.
            LoadDataTable.Columns.Add("VeltaLiaNode", GetType(VeltaLiaNode))
            Dim boolOptRelativePath As Boolean = (intOptions And LoadDataTableOptions.AddRelativePathColumn) > 0
            If boolOptRelativePath Then LoadDataTable.Columns.Add("RelativePath", GetType(String))
            Dim boolOptItemType As Boolean = (intOptions And LoadDataTableOptions.AddItemTypeColumn) > 0
            If (intOptions And LoadDataTableOptions.AddItemTypeColumn) > 0 Then LoadDataTable.Columns.Add("ItemType", GetType(String))

            For Each qtNode As VeltaLiaNode In list
                Dim datarow As DataRow = LoadDataTable.NewRow()
                ' With an empty prefix every column is considered, and only columns whose full
                ' name equals one of this node's property names are filled.
                qtNode.NodeProperties.FillDataRow(datarow, "")
                For Each subnode As VeltaLiaNodeSubNode In qtNode.SubNodes
                    ' A sub-node with no node attached leaves its prefixed columns empty.
                    If subnode.QtNode Is Nothing Then Continue For
                    Dim propertysetSub As VeltaLiaNodePropertySet = subnode.QtNode.NodeProperties
                    propertysetSub.FillDataRow(datarow, subnode.SubNodeName & ".")
                Next
                datarow.Item("VeltaLiaNode") = qtNode
                ' The relative path is filled only for graph nodes and only when a reference tree
                ' node is given; otherwise the cell stays empty.
                If boolOptRelativePath AndAlso Not tnRelativeToTreeNode Is Nothing AndAlso qtNode.IsGraphNode() Then datarow.Item("RelativePath") = qtNode.CastToGraphNode().TreeNode.GetPathByName(tnRelativeToTreeNode)
                If boolOptItemType AndAlso qtNode.IsGraphNode() Then datarow.Item("ItemType") = qtNode.CastToGraphNode().NodeTypeFriendly
                LoadDataTable.Rows.Add(datarow)
            Next
        End Function

        ''' <summary>
        ''' Shallow copy: the new list holds the same node objects, so reordering it leaves the
        ''' source order alone, but changes to a node show in both lists.
        ''' </summary>
        Public Shared Function Clone(Of T As VeltaLiaNode)(list As List(Of T)) As List(Of T)
            Clone = New List(Of T)
            For Each qtitem As T In list
                Clone.Add(qtitem)
            Next
        End Function

        ''' <summary>
        ''' Ties are not broken by ListIndex here, and List.Sort is not stable, so nodes with equal
        ''' values may come back in any order.
        ''' </summary>
        Public Shared Function SortByProperty(Of T As VeltaLiaNode)(list As List(Of T), ByVal strPropertyName As String) As List(Of T)
            SortByProperty = Clone(Of T)(list)
            SortByProperty.Sort(New VeltaLiaNodeComparer(Of T)(strPropertyName, False))
        End Function

        Public Shared Function ConvertList(Of TSource As VeltaLiaNode, TDest As VeltaLiaNode)(list As List(Of TSource)) As List(Of TDest)
            ConvertList = New List(Of TDest)
            For Each qtitem As TSource In list
                ' The cast goes through Object so any two node types compile; a node that is not a
                ' TDest throws InvalidCastException at run time.
                ConvertList.Add(CType(CObj(qtitem), TDest))
            Next
        End Function

        ''' <summary>
        ''' After this, ListIndex equals position, which VeltaLiaNodeComparer uses to break ties.
        ''' </summary>
        Public Shared Sub SetListIndex(Of T As VeltaLiaNode)(list As List(Of T))
            For intIndex As Integer = 0 To list.Count - 1
                list(intIndex).ListIndex = intIndex
            Next
        End Sub

        Public Shared Function FindNodeByName(Of T As VeltaLiaNode)(list As List(Of T), strName As String) As T
            ' Both sides are lower-cased so the match ignores case; the first match in list order
            ' wins, and Nothing comes back when none match.
            strName = strName.ToLower()
            For Each node As T In list
                If node.Name.Value.ToLower = strName Then Return node
            Next
            Return Nothing
        End Function

        Public Shared Function FindNodeByPropertyValue(list As List(Of VeltaLiaNode), strPropertyName As String, strPropertyValue As String, Optional ByVal boolCaseInsensitive As Boolean = False) As VeltaLiaNode
            ' The search value is lowered once here and each property value inside the loop, so
            ' both sides compare in lower case.
            If boolCaseInsensitive Then strPropertyValue = strPropertyValue.ToLower()
            For Each qtnode As VeltaLiaNode In list
                Dim prop As VeltaLiaNodeProperty = qtnode.NodeProperties.FindPropertyByName(strPropertyName)
                ' Nodes without the property are skipped, not treated as a mismatch.
                If prop Is Nothing Then Continue For
                If boolCaseInsensitive Then
                    If prop.PropertyValue.ToString.ToLower = strPropertyValue Then Return qtnode
                Else
                    ' Comparison uses the text from the value's ToString, not the typed value.
                    If prop.PropertyValue.ToString = strPropertyValue Then Return qtnode
                End If
            Next
            Return Nothing
        End Function

    End Class
End Namespace
