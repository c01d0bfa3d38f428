' Maps the key values of one column to their DataRow in a hashtable. Item casts the lookup key to
' IndexDataType before hashing. Add, Remove and ContainsKey use the key as given, so callers must
' store keys that are already cast to that type.
Namespace Aldenor.Data

  Public Class SwLookupTableIndex

    Private mhtHashTable As Hashtable
    Private mvtIndexDataType As Aldenor.Types.SwVariantType

    ''' <summary>
    ''' IndexDataType stays at its enum default until it is set.
    ''' </summary>
    Public Sub New()
      MyBase.New()

      mhtHashTable = New System.Collections.Hashtable
    End Sub

    Public Sub New(ByVal intNumberOfRows As Integer, ByVal vtIndexDataType As Aldenor.Types.SwVariantType)
      MyBase.New()

      mhtHashTable = New System.Collections.Hashtable(intNumberOfRows)
      mvtIndexDataType = vtIndexDataType
    End Sub

    ''' <summary>
    ''' Drops the hashtable; any later call on this index fails with a null reference.
    ''' </summary>
    Public Sub Dispose()
      mhtHashTable = Nothing
    End Sub

    Public ReadOnly Property HashTable() As Hashtable
      Get
        HashTable = mhtHashTable
      End Get
    End Property

    Public Property IndexDataType() As Aldenor.Types.SwVariantType
      Get
        IndexDataType = mvtIndexDataType
      End Get
      Set(ByVal value As Aldenor.Types.SwVariantType)
        mvtIndexDataType = value
      End Set
    End Property

    Default Public ReadOnly Property Item(ByVal objKey As Object) As DataRow
      Get
        Try
          ' An absent key yields Nothing from the hashtable, and DirectCast passes Nothing
          ' through.
          Item = DirectCast(mhtHashTable.Item(New Aldenor.Types.SwVariant(objKey).CastTo(Me.IndexDataType).Value), DataRow)
        Catch ex As Exception
          ' Key value could not be cast to index data type
          Return Nothing
        End Try
      End Get
    End Property

    ''' <summary>
    ''' Hashtable.Add throws on a duplicate key, so callers either check ContainsKey first or handle
    ''' the exception.
    ''' </summary>
    Public Sub Add(ByVal drDataRow As DataRow, ByVal objKey As Object)
      mhtHashTable.Add(objKey, drDataRow)
    End Sub

    Public Function Remove(ByVal objKey As Object) As Boolean
      Try
        ' Returns True even when no entry had the key, since Hashtable.Remove ignores absent keys.
        mhtHashTable.Remove(objKey)
        Return True
      Catch ex As Exception
        Return False
      End Try
    End Function

    Public Function ContainsKey(ByVal objKey As Object) As Boolean
      Return mhtHashTable.ContainsKey(objKey)
    End Function

  End Class
End Namespace
