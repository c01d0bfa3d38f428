' Loads schedule layout settings from a worksheet named DsScheduleProperties, where column A holds
' dotted property names and column B their values, and writes single values back to that sheet.
' LoadPropertyTable fills the Data properties and the Fields collection in memory. The
' SetPropertyValue overloads only change cells, so the in-memory state reflects them only after
' the table is loaded again. Fields is created in the constructor, so a fresh instance has an
' empty collection to load into.
Imports System.Drawing
Imports Microsoft.Office.Interop
Imports Aldenor.Types.SwString
Imports Aldenor.Office.SwExcel
Imports Aldenor.Data.SwDataStore

Public Class DsScheduleProperties
    ''' <summary>
    ''' Default of 1 stays in place until the sheet supplies a positive value.
    ''' </summary>
    Private mvarDataFirstRowNumber As Integer = 1

    '1 based index
    Public Property DataFirstRowNumber() As Integer
        Get
            DataFirstRowNumber = mvarDataFirstRowNumber
        End Get
        Set(ByVal Value As Integer)
            ' Zero and negative values are silently ignored, so the property keeps its previous
            ' value (1 if never set) rather than pointing before the first row.
            If Value > 0 Then
                mvarDataFirstRowNumber = Value
            End If
        End Set
    End Property

    '1 based index
    Public Property DataLastColumnNumber() As Integer
        Get
            DataLastColumnNumber = mvarDataLastColumnNumber
        End Get
        Set(ByVal Value As Integer)
            ' Unlike DataFirstRowNumber, any value is accepted here, including zero or negatives.
            mvarDataLastColumnNumber = Value
        End Set
    End Property
    Private mvarDataLastColumnNumber As Integer = 2

    Public Property DataAutoLookupPartDetail() As Boolean
        Get
            DataAutoLookupPartDetail = mvarDataAutoLookupPartDetail
        End Get
        Set(ByVal Value As Boolean)
            mvarDataAutoLookupPartDetail = Value
        End Set
    End Property
    Private mvarDataAutoLookupPartDetail As Boolean

    Public Property Fields() As DsScheduleFieldCollection
        Get
            Fields = mvarFields
        End Get
        Set(ByVal Value As DsScheduleFieldCollection)
            mvarFields = Value
        End Set
    End Property
    Private mvarFields As DsScheduleFieldCollection

    Public Sub New()
        Fields = New DsScheduleFieldCollection
    End Sub

    ''' <summary>
    ''' Returns an empty string on success or a message when the sheet is missing. Rows whose column
    ''' A is blank, or whose first name segment is unknown, are skipped, and later rows for the same
    ''' property overwrite earlier ones.
    ''' </summary>
    Public Function LoadPropertyTable(ByVal xlBook As Excel.Workbook) As String
        Dim xlWorksheet As Excel.Worksheet
        xlWorksheet = Workbook.GetWorksheetByName(xlBook, "DsScheduleProperties")
        If xlWorksheet Is Nothing Then
            LoadPropertyTable = "Unable to find 'DsScheduleProperties' WorkSheet Tab"
            Exit Function
        End If

        'Iterate all rows on the sheet
        Dim rctUsed As Rectangle
        rctUsed = Worksheet.GetUsedArea(xlWorksheet)

        Dim intRow As Integer
        For intRow = rctUsed.Top To rctUsed.Bottom
            Dim strName As String
            ' Trimmed so a name padded with spaces still matches; segments are compared in lower
            ' case, so Data.FirstRowNumber and DATA.firstrownumber are treated alike.
            strName = Cell.GetCellStringValue(xlWorksheet, intRow, 1).Trim
            If strName <> "" Then
                'Property name exists
                Dim vntName As String()
                vntName = strName.Split("."c)

                Select Case vntName(0).ToLower
                    Case "data"
                        Select Case vntName(1).ToLower()
                            Case "firstrownumber"
                                Me.DataFirstRowNumber = CInt(Cell.GetCellIntegerValue(xlWorksheet, intRow, 2))
                            Case "lastcolumnnumber"
                                Me.DataLastColumnNumber = CInt(Cell.GetCellIntegerValue(xlWorksheet, intRow, 2))
                            Case "autolookuppartdetail"
                                Me.DataAutoLookupPartDetail = Cell.GetCellBooleanValue(xlWorksheet, intRow, 2)
                            Case Else
                        End Select
                    Case "fields"
                        ' The field name keeps the sheet's spelling and becomes the collection
                        ' key, so all rows naming the same field update one DsScheduleField: rows
                        ' Fields.PartNo.ColumnNumber = 3 and Fields.PartNo.Format = 0.00 yield a
                        ' single field PartNo with column 3 and that format.
                        Dim strFieldName As String = vntName(1)
                        Dim objField As DsScheduleField
                        ' The string indexer returns Nothing for an unknown key, which is what
                        ' triggers creating and registering a new field below.
                        objField = Fields(strFieldName)
                        If objField Is Nothing Then
                            objField = New DsScheduleField
                            objField.FieldName = strFieldName
                            Fields.Add(objField, strFieldName)
                        End If

                        Select Case vntName(2).ToLower()
                            Case "columnnumber"
                                objField.ColumnNumber = CInt(Cell.GetCellIntegerValue(xlWorksheet, intRow, 2))
                            Case "rownumber"
                                objField.RowNumber = Cell.GetCellIntegerValue(xlWorksheet, intRow, 2)
                            Case "populateonlookup"
                                objField.PopulateOnLookup = Cell.GetCellBooleanValue(xlWorksheet, intRow, 2)
                            Case "format"
                                objField.Format = Cell.GetCellStringValue(xlWorksheet, intRow, 2)
                            Case Else
                        End Select
                    Case Else
                        'Ignore
                End Select
            End If
        Next intRow
        'Finished

        LoadPropertyTable = String.Empty
    End Function

    ''' <summary>
    ''' Overwrites column B of the first row whose trimmed column A equals strPropertyName exactly
    ''' and returns True; returns False without adding a row when no name matches. The Boolean and
    ''' Integer overloads do the same for their value types.
    ''' </summary>
    Public Function SetPropertyValue(ByVal xlPropertyWorksheet As Excel.Worksheet, _
                                 ByVal strPropertyName As String, _
                                 ByVal strValue As String) As Boolean
        Dim rctUsed As Rectangle
        Dim intRow As Integer

        'Iterate all of the rows
        rctUsed = Aldenor.Office.SwExcel.Worksheet.GetUsedArea(xlPropertyWorksheet)
        For intRow = rctUsed.Top To rctUsed.Bottom
            ' The full dotted name is matched, such as Data.FirstRowNumber, not just its last
            ' segment.
            If strPropertyName = Aldenor.Office.SwExcel.Cell.GetCellStringValue(xlPropertyWorksheet, intRow, 1).Trim Then
                'Found it
                Aldenor.Office.SwExcel.Cell.SetCellValue(xlPropertyWorksheet, intRow, 2, strValue)
                SetPropertyValue = True
                Exit Function
            End If
        Next intRow
        SetPropertyValue = False
    End Function

    Public Function SetPropertyValue(ByVal xlPropertyWorksheet As Excel.Worksheet, _
                             ByVal strPropertyName As String, _
                             ByVal boolValue As Boolean) As Boolean
        Dim rctUsed As Rectangle
        Dim intRow As Integer

        'Iterate all of the rows
        rctUsed = Aldenor.Office.SwExcel.Worksheet.GetUsedArea(xlPropertyWorksheet)
        For intRow = rctUsed.Top To rctUsed.Bottom
            If strPropertyName = Aldenor.Office.SwExcel.Cell.GetCellStringValue(xlPropertyWorksheet, intRow, 1).Trim Then
                'Found it
                Aldenor.Office.SwExcel.Cell.SetCellValue(xlPropertyWorksheet, intRow, 2, boolValue)
                SetPropertyValue = True
                Exit Function
            End If
        Next intRow
        SetPropertyValue = False
    End Function

    Public Function SetPropertyValue(ByVal xlPropertyWorksheet As Excel.Worksheet, _
                 ByVal strPropertyName As String, _
                 ByVal intValue As Integer) As Boolean
        Dim rctUsed As Rectangle
        Dim intRow As Integer

        'Iterate all of the rows
        rctUsed = Aldenor.Office.SwExcel.Worksheet.GetUsedArea(xlPropertyWorksheet)
        For intRow = rctUsed.Top To rctUsed.Bottom
            If strPropertyName = Aldenor.Office.SwExcel.Cell.GetCellStringValue(xlPropertyWorksheet, intRow, 1).Trim Then
                'Found it
                Aldenor.Office.SwExcel.Cell.SetCellValue(xlPropertyWorksheet, intRow, 2, intValue, False)
                SetPropertyValue = True
                Exit Function
            End If
        Next intRow
        SetPropertyValue = False
    End Function
End Class
