' List of named sub-nodes where both the string indexer and FindBySubNodeName find names
' case-insensitively by a linear scan that returns the first match.
Imports System


Namespace Node.Base
    Public Class VeltaLiaNodeSubNodeList
        Inherits System.Collections.Generic.List(Of VeltaLiaNodeSubNode)

        ''' <summary>
        ''' An unknown name returns Nothing rather than throwing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal strSubNodeName As String) As VeltaLiaNodeSubNode
            Get
                Return FindBySubNodeName(strSubNodeName)
            End Get
        End Property

        ''' <summary>
        ''' No check for an existing name is made; a duplicate stays hidden, since lookups return
        ''' the first match.
        ''' </summary>
        Public Overloads Function Add(ByVal strSubNodeName As String, ByVal qtNode As VeltaLiaNode) As VeltaLiaNodeSubNode
            Add = New VeltaLiaNodeSubNode(strSubNodeName, qtNode)
            MyBase.Add(Add)
        End Function

        Public Function FindBySubNodeName(ByVal strSubNodeName As String) As VeltaLiaNodeSubNode
            With Me
                strSubNodeName = strSubNodeName.ToLower
                For Each subnode As VeltaLiaNodeSubNode In Me
                    If subnode.SubNodeName.ToLower() = strSubNodeName Then Return subnode
                Next
                Return Nothing
            End With
        End Function

        ''' <summary>
        ''' Replaces only the node of an existing entry; an unknown name returns False and adds
        ''' nothing.
        ''' </summary>
        Public Function SetSubNode(ByVal strSubNodeName As String, ByVal qtNode As VeltaLiaNode) As Boolean
            Dim subnode As VeltaLiaNodeSubNode = FindBySubNodeName(strSubNodeName)
            If subnode Is Nothing Then Return False
            subnode.QtNode = qtNode
            Return True
        End Function

    End Class
End Namespace
