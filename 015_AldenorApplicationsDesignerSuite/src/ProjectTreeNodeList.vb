Imports Aldenor.Types.Enumerated
Imports Microsoft.VisualBasic

'
'CLASS: Project Tree Node List <br/>
'
Public Class ProjectTreeNodeList
    Inherits List(Of ProjectTreeNode)


End Class
