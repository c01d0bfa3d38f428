' Stand-in for FlexCel's small core types: sheet visibility, cell ranges and addresses, named ranges, margins, file formats, validations, properties and column metrics.
Namespace Core

    Public Enum TXlsSheetVisible
        Visible
        Hidden
        VeryHidden
    End Enum

    Public Enum TFileFormats
        Automatic
        Xls
        Xlsx
        Xlsm
        Text
    End Enum

    Public Enum InternalNameRange
        Print_Titles
    End Enum

    ''' <summary>NoneDown writes over what is at the destination; ShiftRowDown moves whole rows down to make room; ShiftColRight deletes whole columns, moving the columns to the right left.</summary>
    Public Enum TFlxInsertMode
        NoneDown
        ShiftRowDown
        ShiftColRight
    End Enum

    Public Enum TRangeCopyMode
        All
    End Enum

    ''' <summary>A formula as a cell value; Text starts with "=".</summary>
    Public Class TFormula
        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub
        Public Property Text As String
    End Class

    ''' <summary>1-based cell range.</summary>
    Public Class TXlsCellRange
        Public Sub New(ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer)
            Me.Top = top : Me.Left = left : Me.Bottom = bottom : Me.Right = right
        End Sub
        Public Property Top As Integer
        Public Property Left As Integer
        Public Property Bottom As Integer
        Public Property Right As Integer
    End Class

    ''' <summary>1-based cell address.</summary>
    Public Class TCellAddress
        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            Me.Row = row : Me.Col = col
        End Sub
        ''' <summary>From an A1 reference such as "D5" or "$D$5".</summary>
        Public Sub New(ByVal cellRef As String)
            Dim ref As New NPOI.SS.Util.CellReference(cellRef)
            Me.Row = ref.Row + 1 : Me.Col = ref.Col + 1
        End Sub
        Public Property Row As Integer
        Public Property Col As Integer
        ''' <summary>Relative A1 reference, such as "D5".</summary>
        Public ReadOnly Property CellRef As String
            Get
                Return New NPOI.SS.Util.CellReference(Row - 1, Col - 1).FormatAsString()
            End Get
        End Property
    End Class

    Public Class TXlsNamedRange
        ''' <summary>sheetIndex is 1-based for a name local to a sheet, 0 for a workbook name; formula as "$1:$3".</summary>
        Public Sub New(ByVal name As String, ByVal sheetIndex As Integer, ByVal options As Integer, ByVal formula As String)
            Me.Name = name : Me.NameSheetIndex = sheetIndex : Me.OptionFlags = options : Me.RangeFormula = formula
        End Sub
        Public Property Name As String
        Public Property NameSheetIndex As Integer
        Public Property OptionFlags As Integer
        Public Property RangeFormula As String

        Public Shared Function GetInternalName(ByVal name As InternalNameRange) As String
            Return name.ToString()
        End Function
    End Class

    ''' <summary>Page margins in inches.</summary>
    Public Class TXlsMargins
        Public Sub New(ByVal left As Double, ByVal top As Double, ByVal right As Double, ByVal bottom As Double, ByVal header As Double, ByVal footer As Double)
            Me.Left = left : Me.Top = top : Me.Right = right : Me.Bottom = bottom : Me.Header = header : Me.Footer = footer
        End Sub
        Public Property Left As Double
        Public Property Top As Double
        Public Property Right As Double
        Public Property Bottom As Double
        Public Property Header As Double
        Public Property Footer As Double
    End Class

    ''' <summary>A data validation rule of a sheet, to be added again with XlsFile.AddDataValidation.</summary>
    Public Class TDataValidationInfo
        Friend ReadOnly Validation As NPOI.SS.UserModel.IDataValidation
        Friend Sub New(ByVal validation As NPOI.SS.UserModel.IDataValidation)
            Me.Validation = validation
        End Sub
    End Class

    Public Class TDocumentCustomProperty
        Public Property Value As Object
    End Class

    Public Class ExcelMetrics
        ''' <summary>Column width units (1/256 of a character) per pixel; a digit of the default font is 7 pixels wide at 11 pt.</summary>
        Public Shared Function ColMult(ByVal xls As XlsAdapter.XlsFile) As Double
            Return 256.0 / Math.Max(1, Math.Round(xls.GetDefaultFormat().Font.Size20 / 20.0 * 7.0 / 11.0))
        End Function
    End Class
End Namespace
