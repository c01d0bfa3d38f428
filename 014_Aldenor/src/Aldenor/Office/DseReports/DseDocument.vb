' Models the fields of a report section and the data passed when a report section runs. Each
' DseField keeps its code, owning section, type, a code column, a row and column position and a
' string value, stored and returned unchanged. DseFieldList is a list of these fields with a
' 1-based lookup, and DseFieldCollection adds nothing to it. DseReportRunReportEventArgs carries
' an output row and a section, and its WasHandled flag starts out False.
Namespace Aldenor.Office.DseReports


    ''' <summary>
    ''' Each property only reads or writes its backing field, with no checks, so subclasses can
    ''' override any of them.
    ''' </summary>
    Public Class DseField
        Private mvarFieldCode As String
        Private mvarSection As DseSection
        Private mvarFieldType As DseFieldType
        Private mvarFieldCodeCol As Integer
        Private mvarRow As Integer
        Private mvarCol As Integer
        Private mvarValue As String

        Public Overridable Property FieldCode As String
            Get
                Return mvarFieldCode
            End Get
            Set(value As String)
                mvarFieldCode = value
            End Set
        End Property

        Public Overridable Property Section As DseSection
            Get
                Return mvarSection
            End Get
            Set(value As DseSection)
                mvarSection = value
            End Set
        End Property

        Public Overridable Property FieldType As DseFieldType
            Get
                Return mvarFieldType
            End Get
            Set(value As DseFieldType)
                mvarFieldType = value
            End Set
        End Property

        Public Overridable Property FieldCodeCol As Integer
            Get
                Return mvarFieldCodeCol
            End Get
            Set(value As Integer)
                mvarFieldCodeCol = value
            End Set
        End Property

        Public Overridable Property Row As Integer
            Get
                Return mvarRow
            End Get
            Set(value As Integer)
                mvarRow = value
            End Set
        End Property

        Public Overridable Property Col As Integer
            Get
                Return mvarCol
            End Get
            Set(value As Integer)
                mvarCol = value
            End Set
        End Property

        Public Overridable Property Value As String
            Get
                Return mvarValue
            End Get
            Set(value As String)
                mvarValue = value
            End Set
        End Property
    End Class
    Public Class DseFieldList
        Inherits List(Of DseField)

        ''' <summary>
        ''' Converts a 1-based index to the list's 0-based one, so 1 returns Item(0); 0, a negative
        ''' value or anything above Count throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Function GetFieldByOldIndex(intFieldIndex As Integer) As DseField
            Return Me.Item(intFieldIndex - 1)
        End Function
    End Class
    Public Class DseFieldCollection
        Inherits DseFieldList

    End Class

    Public Class DseReportRunReportEventArgs
        ''' <summary>
        ''' The constructor never sets this flag, so it is False until something assigns it.
        ''' </summary>
        Public WasHandled As Boolean
        Public OutputRowDest As Integer
        Public Section As DseSection

        Public Sub New(intOutputRowDest As Integer, sec As DseSection)
            OutputRowDest = intOutputRowDest
            Section = sec
        End Sub
    End Class
End Namespace
