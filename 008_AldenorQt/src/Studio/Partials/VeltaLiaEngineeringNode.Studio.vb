' Adds studio members to engineering and estimate nodes. IsExcluded creates its flag object on
' first read. ParentEstimateNode climbs the ParentNode chain to the nearest estimate node.
' LastSelectedTabPage on an estimate node reads and writes ActiveTab.
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Graph

Namespace Node.Engineering
    Partial Public Class VeltaLiaEngineeringNode

        Private mvarIsExcluded As VeltaLiaDxBoolean

        ''' <summary>Whether this node is left out of its estimate.</summary>
        Public ReadOnly Property IsExcluded As VeltaLiaDxBoolean
            Get
                ' Created lazily, so a node never read keeps Nothing here.
                If mvarIsExcluded Is Nothing Then mvarIsExcluded = New VeltaLiaDxBoolean
                Return mvarIsExcluded
            End Get
        End Property

        ''' <summary>The nearest estimate node above this one.</summary>
        Public ReadOnly Property ParentEstimateNode As VeltaLiaEstimateNode
            Get
                ' The search starts at the parent, so a node never counts as its own estimate. The
                ' result is Nothing when no ancestor is an estimate node.
                Dim qtParent As VeltaLiaGraphNode = ParentNode
                Do While qtParent IsNot Nothing
                    If TypeOf qtParent Is VeltaLiaEstimateNode Then Return DirectCast(qtParent, VeltaLiaEstimateNode)
                    qtParent = qtParent.ParentNode
                Loop
                Return Nothing
            End Get
        End Property

    End Class

    Partial Public Class VeltaLiaEstimateNode
        ''' <summary>The tab the estimate opens on.</summary>
        Public Property LastSelectedTabPage As String
            Get
                Return ActiveTab
            End Get
            Set(value As String)
                ActiveTab = value
            End Set
        End Property
    End Class
End Namespace
