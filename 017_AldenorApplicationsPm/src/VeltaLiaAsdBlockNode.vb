' Wraps a 1-based Visual Basic Collection of VeltaLiaAsdBlockNode items in a typed API that
' reports errors through return values, and supplies a comparer that orders those nodes by block
' name. Add returns an error message and Remove returns a flag instead of throwing. The indexers
' return Nothing for a bad index or key. Enumeration passes straight through to the inner
' collection, and the comparer can be handed to any IComparer-based sort.
Imports System
Imports System.Collections
Imports System.collections.generic
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Devices

Public Class XVeltaLiaAsdBlockNode

End Class

Public Class XPmAsdBlockCollectionGeneratedBase
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' Holds every item; its indexes start at 1, and any keys given must be unique within it.
    ''' </summary>
    Private mcoll As New Collection

    Public Overridable ReadOnly Property Count() As Integer
        Get
            Count = mcoll.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns String.Empty on success or the caught exception's message on failure, so callers
    ''' check the returned text rather than catching.
    ''' </summary>
    Public Overridable Function Add(ByVal objItem As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode) As String
        Dim strError As String = String.Empty

        If objItem Is Nothing Then Return "Item cannot be null"

        Try
            mcoll.Add(objItem)
        Catch ex As Exception
            strError = ex.Message
        End Try

        Add = strError
    End Function

    ''' <summary>
    ''' A key already present makes the inner Add throw; that message is returned and the item is
    ''' not stored.
    ''' </summary>
    Public Overridable Function Add(ByVal objItem As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode, ByVal strKey As String) _
            As String
        Dim strError As String = String.Empty

        If objItem Is Nothing Then Return "Item cannot be null"

        Try
            mcoll.Add(objItem, strKey)
        Catch ex As Exception
            strError = ex.Message
        End Try

        Add = strError
    End Function

    ''' <summary>
    ''' Matches by reference, not equality, and removes only the first hit; with no match the loop
    ''' ends and the default False is returned.
    ''' </summary>
    Public Overridable Function Remove(ByVal objItem As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode) As Boolean
        Dim i As Integer

        For i = 1 To mcoll.Count
            If CType(mcoll.Item(i), Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode) Is objItem Then
                ' Leaving right after removal matters because later items shift down while the
                ' loop bound was fixed at entry.
                mcoll.Remove(i)
                Remove = True
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' An unknown key makes the inner Remove throw, which becomes False here.
    ''' </summary>
    Public Overridable Function Remove(ByVal strKey As String) As Boolean
        Try
            mcoll.Remove(strKey)
            Remove = True
        Catch ex As Exception
            Remove = False
        End Try
    End Function

    Public Overridable Default ReadOnly Property Item(ByVal intIndex As Integer) As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode
        Get
            ' Valid indexes run from 1 to Count; with three items, 0 or 4 yields Nothing instead
            ' of an exception.
            If intIndex <= 0 Or intIndex > mcoll.Count Then
                Item = Nothing
            Else
                Item = CType(mcoll.Item(intIndex), Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)
            End If
        End Get
    End Property

    Public Overridable Default ReadOnly Property Item(ByVal strKey As String) As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode
        Get
            Try
                Item = CType(mcoll.Item(strKey), Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)
            Catch ex As Exception
                Item = Nothing
            End Try
        End Get
    End Property
    
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mcoll.GetEnumerator
    End Function

End Class

Public Class PmAsdBlockNameComparer
    Implements IComparer

    ''' <summary>
    ''' Uses case-sensitive, culture-sensitive String.Compare on BlockName.Value; both arguments
    ''' must cast to VeltaLiaAsdBlockNode or the cast throws.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare
        Dim node1 As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode = CType(x, Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)
        Dim node2 As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode = CType(y, Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)

        Compare = String.Compare(node1.BlockName.Value, node2.BlockName.Value)
    End Function


End Class
