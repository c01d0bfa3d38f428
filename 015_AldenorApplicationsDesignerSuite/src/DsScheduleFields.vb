#Region " 'Generated' Class DsScheduleFieldGeneratedBase"
''' <summary>
''' Holds one schedule field's name, its row and column positions, its lookup flag and its
''' format text. No values are checked.
''' </summary>
Public Class DsScheduleFieldGeneratedBase
#Region " Class Member Declarations "
    Private mvarFieldName As String
    Private mvarRowNumber As Integer
    Private mvarColumnNumber As Integer
    Private mvarPopulateOnLookup As Boolean
    Private mvarFormat As String
#End Region

    Public Overridable Property FieldName() As String
        Get
            FieldName = mvarFieldName
        End Get
        Set(ByVal Value As String)
            mvarFieldName = Value
        End Set
    End Property

    Public Overridable Property RowNumber() As Integer
        Get
            RowNumber = mvarRowNumber
        End Get
        Set(ByVal Value As Integer)
            mvarRowNumber = Value
        End Set
    End Property

    Public Overridable Property ColumnNumber() As Integer
        Get
            ColumnNumber = mvarColumnNumber
        End Get
        Set(ByVal Value As Integer)
            mvarColumnNumber = Value
        End Set
    End Property
    Public Overridable Property PopulateOnLookup() As Boolean
        Get
            PopulateOnLookup = mvarPopulateOnLookup
        End Get
        Set(ByVal Value As Boolean)
            mvarPopulateOnLookup = Value
        End Set
    End Property

    Public Overridable Property Format() As String
        Get
            Format = mvarFormat
        End Get
        Set(ByVal Value As String)
            mvarFormat = Value
        End Set
    End Property
End Class
#End Region

#Region " 'Generated' Class DsScheduleFieldCollectionGeneratedBase"
''' <summary>
''' Wraps a Visual Basic Collection. Positions are therefore 1-based and string keys are
''' case-insensitive.
''' </summary>
Public Class DsScheduleFieldCollectionGeneratedBase
    Implements System.Collections.IEnumerable
#Region " Class Member Declarations "
    Private mcoll As Collection
#End Region

    Public Sub New()
        mcoll = New Collection
    End Sub

    'Count property
    Public ReadOnly Property Count() As Integer
        Get
            Count = mcoll.Count
        End Get
    End Property

    'Add
    Public Overloads Function Add(ByVal objItem As DsScheduleField) As String
        ' Errors are returned as a message rather than raised. An empty string means the item
        ' was added.
        Add = String.Empty

        'Check for invalid/required parameters
        If objItem Is Nothing Then
            Add = "Item cannot be null"
        End If

        'Trap any error with the add method
        Try
            mcoll.Add(objItem)
        Catch ex As Exception
            Add = ex.Message
        End Try
    End Function

    Public Overloads Function Add(ByVal objItem As DsScheduleField, _
                                  ByVal strKey As String) As String
        Add = String.Empty
        'Check for invalid/required parameters
        If objItem Is Nothing Then
            Add = "Item cannot be null"
        End If

        'Trap any error with the add method
        Try
            ' A key already present makes Collection.Add fail. The error text is returned, and
            ' the existing item stays in the collection.
            mcoll.Add(objItem, strKey)
        Catch ex As Exception
            Add = ex.Message
        End Try
    End Function

    'Remove
    Public Overloads Function Remove(ByVal objItem As DsScheduleField) As Boolean
        ' Matches by reference identity, not by field values. Only the first occurrence is
        ' removed.
        Dim intIndex As Integer
        'Get the index of the object to remove
        For intIndex = 1 To mcoll.Count
            'When found, call the Remove method of the base collection to
            'remove it
            If CType(mcoll.Item(intIndex), DsScheduleField) Is objItem Then
                ' Removing an item shifts later positions down by one, so the loop has to stop
                ' here.
                mcoll.Remove(intIndex)
                'Return True
                Remove = True
                Exit Function
            End If
        Next intIndex
        'If not found then return False
        Remove = False
    End Function

    Public Overloads Function Remove(ByVal strKey As String) As Boolean
        ' A missing key returns False instead of raising an error.
        Try
            'Try to remove the object from the collection using the
            'String value as the object's key
            mcoll.Remove(strKey)
            'If this is executed then item was successfully removed
            Remove = True
        Catch ex As Exception
            'If the Remove method fails then the object wasn't
            'found or removed
            Remove = False
        End Try
    End Function

    'Property to return the Item specified by the value of strKey
    Default Public ReadOnly Property Item(ByVal strKey As String) As DsScheduleField
        Get
            'This function returns Nothing if the object is not
            'found in the collection
            Try
                ' An unknown key yields Nothing. LoadPropertyTable relies on this to decide
                ' whether to create a new field.
                Dim objItem As DsScheduleField
                objItem = CType(mcoll.Item(strKey), DsScheduleField)
                Item = objItem
            Catch ex As Exception
                Item = Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Valid positions run from 1 to Count. Zero, negatives and positions past the end return
    ''' Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As DsScheduleField
        Get
            Dim objItem As DsScheduleField

            'Check for out-of-bounds subscripts
            If intIndex <= 0 Or intIndex > mcoll.Count Then
                'Subscript out of bounds
                Item = Nothing
                Return Item
            End If
            objItem = CType(mcoll.Item(intIndex), DsScheduleField)
            Item = objItem
        End Get
    End Property

    ''' <summary>
    ''' Enumerates in insertion order. Items come back typed as Object.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mcoll.GetEnumerator()
    End Function

End Class
#End Region

Public Class DsScheduleField
    Inherits DsScheduleFieldGeneratedBase
    Public Sub New()
        MyBase.New()
    End Sub

End Class

Public Class DsScheduleFieldCollection
    Inherits DsScheduleFieldCollectionGeneratedBase
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Returns 0 when no field has this name. Since columns are 1-based, 0 can be tested as
    ''' "not defined".
    ''' </summary>
    Public Function GetFieldColumnNumber(ByVal strFieldName As String) As Integer
        Dim objField As DsScheduleField
        objField = Me(strFieldName)
        If objField Is Nothing Then
            Return 0
        Else
            Return objField.ColumnNumber
        End If
    End Function

End Class
