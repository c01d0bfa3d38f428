' Keeps VeltaLiaAsdBlockAttributeNode items in one Visual Basic Collection, created in the
' constructor and used by every member, and lets callers reach them by 1-based index, by optional
' string key or by enumeration. The Add methods do not throw on bad input: they return an empty
' string on success and a message otherwise. Remove reports failure as False, and the Item lookups
' report failure as Nothing.
Option Strict On

#Region " Asd Block Attribute Collection Base class "
Public Class PmAsdBlockAttributeCollectionGeneratedBase
    Implements IEnumerable

    ''' <summary>
    ''' Indices start at 1 and keys must be unique, so the bounds checks and the remove loop below
    ''' run from 1 to Count.
    ''' </summary>
    Private mcoll As Collection

    Public Sub New()
        MyBase.New()
        'Create collection instance 
        mcoll = New Collection
    End Sub

#Region "Collection Base Methods"

    Public Overridable ReadOnly Property Count() As Integer
        Get
            Count = mcoll.Count()
        End Get
    End Property

    Public Overridable Function Add(ByVal objItem As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode) As String
        Dim strRtn As String = String.Empty
        'validate against nothing
        If objItem Is Nothing Then
            ' A null item is rejected before reaching the collection, so a stored item is never
            ' Nothing.
            Return "Item cannot be null"
        End If

        Try
            ' Without a key the same node can be added more than once.
            mcoll.Add(objItem)
        Catch e As Exception
            strRtn = e.Message
        End Try

        Return strRtn
    End Function

    Public Overridable Function Add(ByVal objItem As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode, ByVal strKey As String) As String

        Dim strRtn As String = String.Empty
        'validate against nothing
        If objItem Is Nothing Then
            Return "Item cannot be null"
        End If

        Try
            ' A key already in use makes Collection.Add throw, so its message is returned and the
            ' item is not added.
            mcoll.Add(objItem, strKey)
        Catch e As Exception
            strRtn = e.Message
        End Try

        Return strRtn
    End Function

    Public Overridable Function Remove(ByVal objItem As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode) As Boolean
        ' Loop through the list 
        Dim i As Integer = 1
        Dim j As Integer = mcoll.Count

        ' The loop compares references with Is, so only the first entry holding this exact object
        ' is removed, and an equal but distinct node is not. Returning right after the removal
        ' keeps the loop from indexing past the shortened collection.
        For i = 1 To j Step 1
            'Compare requested item to current item in loop 
            If CType(mcoll.Item(i), Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode) Is objItem Then
                'Remove and return 
                mcoll.Remove(i)
                Return True
            End If
        Next i

        Return False
    End Function

    Public Overridable Function Remove(ByVal strKey As String) As Boolean
        ' A key that is not present makes Collection.Remove throw, which is reported as False.
        Try
            'Remove by key 
            mcoll.Remove(strKey)
            Return True
        Catch e As Exception
            'No good, return false 
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Out-of-range indices give Nothing. For example, with three items, 0 and 4 both return
    ''' Nothing and 3 returns the last item added.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal intIndex As Integer) As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode
        Get
            'If item is found, return it 
            If intIndex <= 0 Or intIndex > mcoll.Count Then Return Nothing
            Return CType(mcoll.Item(intIndex), Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode)
        End Get
    End Property

    Default Public Overridable ReadOnly Property Item(ByVal strKey As String) As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode
        Get
            Try
                ' A missing key throws and yields Nothing, and stored items are never Nothing, so
                ' Nothing always means not found.
                Return CType(mcoll.Item(strKey), Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode)
            Catch e As Exception
                'No key or index Return nothing
                Return Nothing
            End Try
        End Get
    End Property
#End Region

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumeration yields the items as Object, in insertion order.
        Return mcoll.GetEnumerator()
    End Function

End Class
#End Region
