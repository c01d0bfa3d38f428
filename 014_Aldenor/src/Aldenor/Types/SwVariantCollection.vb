Namespace Aldenor.Types

    ''' <summary>
    ''' Variants in order, each optionally under a name. Positions run from 1 and names compare
    ''' without regard to case, as in a VB Collection: adding a name twice throws, and an unknown
    ''' name reads as Nothing.
    ''' </summary>
    Public Class SwVariantCollection

        Private mlistItems As New List(Of SwVariant)
        Private mlistKeys As New List(Of String)

        Public ReadOnly Property Count As Integer
            Get
                Return mlistItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(intIndex As Integer) As SwVariant
            Get
                Return mlistItems(intIndex - 1)
            End Get
        End Property

        Default Public ReadOnly Property Item(strKey As String) As SwVariant
            Get
                Dim intIndex As Integer = IndexOfKey(strKey)
                If intIndex < 0 Then Return Nothing
                Return mlistItems(intIndex)
            End Get
        End Property

        Public Sub Add(swvItem As SwVariant, Optional strKey As String = Nothing)
            If strKey IsNot Nothing AndAlso IndexOfKey(strKey) >= 0 Then
                Throw New ArgumentException("Add failed. Duplicate key value supplied: '" & strKey & "'")
            End If
            mlistItems.Add(swvItem)
            mlistKeys.Add(strKey)
        End Sub

        ''' <summary>
        ''' An unknown name is ignored.
        ''' </summary>
        Public Sub Remove(strKey As String)
            RemoveAt(IndexOfKey(strKey))
        End Sub

        Public Sub Remove(swvItem As SwVariant)
            RemoveAt(mlistItems.IndexOf(swvItem))
        End Sub

        ''' <summary>
        ''' Same names, copies of the values.
        ''' </summary>
        Public Function Clone() As SwVariantCollection
            Dim collOut As New SwVariantCollection
            For intI As Integer = 0 To mlistItems.Count - 1
                collOut.mlistItems.Add(If(mlistItems(intI) Is Nothing, Nothing, mlistItems(intI).Clone))
                collOut.mlistKeys.Add(mlistKeys(intI))
            Next
            Return collOut
        End Function

        Private Sub RemoveAt(intIndex As Integer)
            If intIndex < 0 Then Return
            mlistItems.RemoveAt(intIndex)
            mlistKeys.RemoveAt(intIndex)
        End Sub

        Private Function IndexOfKey(strKey As String) As Integer
            Return mlistKeys.FindIndex(Function(strItemKey) strItemKey IsNot Nothing AndAlso String.Equals(strItemKey, strKey, StringComparison.OrdinalIgnoreCase))
        End Function

    End Class

End Namespace
