' Pairs a name with a node so a node can hold named child nodes; the node may be Nothing and can
' be replaced later through QtNode, which LoadDataTable tolerates by skipping empty sub-nodes.
Namespace Node.Base
    Public Class VeltaLiaNodeSubNode
        Public Sub New(ByVal strSubNodeName As String, ByVal qtNode As VeltaLiaNode)
            Me.SubNodeName = strSubNodeName
            Me.QtNode = qtNode
        End Sub
        Dim mvarQtNode As VeltaLiaNode
        Public Property QtNode() As VeltaLiaNode
            Get
                Return mvarQtNode
            End Get
            Set(ByVal Value As VeltaLiaNode)
                mvarQtNode = Value
            End Set
        End Property

        Dim mvarSubNodeName As String
        Public Property SubNodeName() As String
            Get
                Return mvarSubNodeName
            End Get
            Set(ByVal Value As String)
                mvarSubNodeName = Value
            End Set
        End Property

    End Class

End Namespace
