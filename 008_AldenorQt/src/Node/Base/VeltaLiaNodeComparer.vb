' Orders nodes by the value of one named property, using the two property values' own CompareTo.
' When the values tie and the list-index option is set, the nodes' ListIndex decides the order, so
' SetListIndex should run on the list first.
Imports Aldenor.Qt.Dx
Imports Aldenor.Types


Namespace Node.Base
    Public Class VeltaLiaNodeComparer(Of T As VeltaLiaNode)
        Implements IComparer(Of T)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal strPropertyName As String, ByVal boolUseListIndexForEquals As Boolean)
            MyBase.New()
            Me.mvarPropertyName = strPropertyName
            Me.mvarUseListIndexForEquals = boolUseListIndexForEquals
        End Sub

        ''' <summary>
        ''' The parameterless constructor keeps this default, so nodes are ordered by their Name
        ''' property and ties are not broken.
        ''' </summary>
        Dim mvarPropertyName As String = "Name"
        Dim mvarUseListIndexForEquals As Boolean = False


#Region " IComparer Methods "
        Public Function Compare(ByVal x As T, ByVal y As T) As Integer Implements IComparer(Of T).Compare
            If x.NodeProperties.ContainsKey(mvarPropertyName) AndAlso y.NodeProperties.ContainsKey(mvarPropertyName) Then
                Dim dx1 As VeltaLiaDxBase = x.NodeProperties(mvarPropertyName).PropertyValue
                Dim dx2 As VeltaLiaDxBase = y.NodeProperties(mvarPropertyName).PropertyValue
                Dim int As Integer = dx1.CompareTo(dx2)
                If int = 0 AndAlso mvarUseListIndexForEquals Then
                    int = SwInteger.CompareGood(x.ListIndex, y.ListIndex)
                End If
                Return int
            End If
            ' If either node lacks the property, the pair counts as equal.
            Return 0
        End Function
#End Region

    End Class
End Namespace
