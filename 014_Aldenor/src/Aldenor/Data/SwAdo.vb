' Works with ADO recordsets through the ADODB COM library. It can list and describe a recordset's
' fields, build a CREATE TABLE statement from them, copy rows into a table on another connection
' as literal INSERT statements, export rows to an Excel workbook through Office interop, and pull
' the DBQ path out of a DSN connection string. The structure dump, table creation and row copy all
' read the shared vbTypeTable, which InitTypeTable loads once before first use. CopyTable opens a
' source table and hands it to RecordsetCopyToTable, which may call RecordsetSqlCreateTable to
' build the destination first. The copy routines report failures from their SQL executes as a
' returned message string, with an empty string meaning success.
Imports System.Text
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Namespace Aldenor.Data

    <CLSCompliant(False)>
    Public Class SwAdo
        ''' <summary>
        ''' Maps ADO field types to display names, SQL column types and VariantType values. It stays
        ''' Nothing until InitTypeTable runs, so each member here that reads it calls InitTypeTable
        ''' first.
        ''' </summary>
        Public Shared vbTypeTable As SwVbTypeTable

        ''' <summary>
        ''' Loads the table from System\TypeTable.txt under the folder given by
        ''' SwFile.ApplicationPath(2), only on the first call; later calls find it already set and
        ''' do nothing. The returned empty string carries no information, and callers discard it.
        ''' </summary>
        Private Shared Function InitTypeTable() As String

            If vbTypeTable Is Nothing Then
                vbTypeTable = New SwVbTypeTable
                vbTypeTable.LoadFromText(IO.SwFile.ApplicationPath(2) & "\System\TypeTable.txt")
            End If

            Return String.Empty

        End Function

        ''' <summary>
        ''' Joins field names with bare commas in field order, e.g. ID,Name,Qty; a recordset with no
        ''' fields gives an empty string.
        ''' </summary>
        Public Shared Function RecordsetToFieldList(rs As ADODB.Recordset) As String
            Dim intField As Integer
            Dim sb As New StringBuilder

            For intField = 0 To rs.Fields.Count - 1
                If intField <> 0 Then sb.Append(",")
                sb.Append(rs.Fields(intField).Name)
            Next

            Return sb.ToString

        End Function
        ''' <summary>
        ''' Builds a fixed-width text table. It has a header line, then one line per field giving
        ''' its 1-based position, name, ADO type name, defined size, actual size, precision and
        ''' numeric scale, each padded by StrPad to the widths used in the header.
        ''' </summary>
        Public Shared Function RecordsetDumpStructure(ByRef rs As ADODB.Recordset) As String
            Dim fld As ADODB.Field
            Dim intLen As Integer
            Dim str As String
            Dim strAll As String

            InitTypeTable()

            str = Types.SwString.StrPad("Pos", 5) & _
                Types.SwString.StrPad("Field Name", 20) & "  " & _
                Types.SwString.StrPad("ADO Data Type", 16) & "  " & _
                Types.SwString.StrPad("DefSz", 6) & _
                Types.SwString.StrPad("ActSz", 6) & _
                Types.SwString.StrPad("Prc", 4) & _
                Types.SwString.StrPad("NmS", 4)

            strAll = str & vbNewLine

            Dim intCtr As Integer

            For Each fld In rs.Fields
                intCtr += 1

                ' If reading ActualSize throws, the field is listed with an actual size of 0
                ' instead of the dump being aborted.
                Try

                    intLen = fld.ActualSize

                Catch
                    intLen = 0

                End Try

                'make field type into string form
                str = Types.SwString.StrPad(intCtr, 5) & _
                    Types.SwString.StrPad(fld.Name, 20) & "  " & _
                    Types.SwString.StrPad(vbTypeTable.ADOStringName(fld.Type), 16) & "  " & _
                    Types.SwString.StrPad(fld.DefinedSize, 6) & _
                    Types.SwString.StrPad(intLen, 6) & _
                    Types.SwString.StrPad(fld.Precision, 4) & _
                    Types.SwString.StrPad(fld.NumericScale, 4)

                strAll = strAll & str & vbNewLine

            Next

            Return strAll

        End Function
        ''' <summary>
        ''' Each field becomes its bracketed name followed by the SQL type that vbTypeTable.Sql
        ''' derives from the field's ADO type, defined size and precision. For example, fields ID
        ''' and Name on table T give CREATE TABLE [T] ([ID] type, [Name] type).
        ''' </summary>
        Public Shared Function RecordsetSqlCreateTable(ByRef rs As ADODB.Recordset, ByRef strTableName As String) As String
            Dim fld As ADODB.Field
            Dim strSql As String
            Dim boolCommaNeeded As Boolean

            InitTypeTable()

            strSql = "CREATE TABLE [" & strTableName & "] ("

            For Each fld In rs.Fields
                If boolCommaNeeded Then strSql &= ", "

                strSql = strSql & "[" & fld.Name & "] " & vbTypeTable.Sql(fld.Type, fld.DefinedSize, fld.Precision)

                boolCommaNeeded = True

            Next

            strSql &= ")"

            ' A recordset with no fields would produce CREATE TABLE [T] (), so an empty string is
            ' returned instead, meaning there is nothing to create.
            If Not boolCommaNeeded Then
                strSql = ""
            End If

            Return strSql

        End Function
        ''' <summary>
        ''' Returns the exception message if the SELECT fails; otherwise it returns whatever
        ''' RecordsetCopyToTable returns, which is an empty string on success.
        ''' </summary>
        Public Shared Function CopyTable( _
                    ByVal connSrc As ADODB.Connection, _
                    ByVal strTableSrc As String, _
                    ByVal connDest As ADODB.Connection, _
                    ByVal strTableDest As String, _
                    Optional ByVal boolCreateTable As Boolean = False, _
                    Optional callback As RecordsetCopyToTableCallback = Nothing) As String
            Dim rs As ADODB.Recordset
            Dim strSql As String

            '* Open the recordset
            strSql = "SELECT * FROM [" & strTableSrc & "]"

            Try
                rs = connSrc.Execute(strSql)

            Catch ex As Exception
                Return ex.Message

            End Try

            ' The Finally closes the source recordset whether the copy returns normally, returns
            ' an error message or throws.
            Try
                Return RecordsetCopyToTable( _
                    rs, _
                    connDest, _
                    strTableDest, _
                    boolCreateTable, _
                    callback)
            Finally
                rs.Close()
            End Try

        End Function
        ''' <summary>
        ''' Reads rows from the recordset's current position up to EOF and sends each one as its own
        ''' INSERT. Values are written as SQL literals rather than parameters, so the literal
        ''' formats below must be ones the destination accepts.
        ''' </summary>
        Public Shared Function RecordsetCopyToTable(ByRef rsSrc As ADODB.Recordset, _
                                    ByRef connDest As ADODB.Connection, _
                                    ByRef strTableDest As String, _
                                    Optional ByRef boolCreateTable As Boolean = False, _
                                    Optional callback As RecordsetCopyToTableCallback = Nothing) As String
            Dim colSrc As ADODB.Field
            Dim strError As String

            strError = String.Empty

            InitTypeTable()

            Dim strSqlInsert As String
            Dim strSql As String

            ' The DROP runs under On Error Resume Next, so a destination table that does not exist
            ' yet does not stop the copy. The CREATE built from the source fields is then checked,
            ' and its error is returned.
            If boolCreateTable Then

                '* Remove and re-create the destination table
                strSql = "DROP TABLE [" & strTableDest & "]"
                On Error Resume Next
                connDest.Execute(strSql)
                On Error GoTo 0

                strSql = RecordsetSqlCreateTable(rsSrc, strTableDest)
                On Error Resume Next
                connDest.Execute(strSql)
                If Err.Number <> 0 Then
                    strError = "Unable to create table: " & Err.Description
                    Return strError
                End If
                On Error GoTo 0

            End If

            '* Start the INSERT statement with the table name and column names
            strSqlInsert = "INSERT INTO [" & strTableDest & "] ("

            Dim boolCommaNeeded As Boolean
            Dim intCtr As Integer

            ' Fields whose names start with NOT_ or equal AFTER_EIC_CHGS are left out. The value
            ' loop below applies the same test, so the column list and the VALUES list keep the
            ' same length and order.
            For Each colSrc In rsSrc.Fields
                If colSrc.Name.StartsWith("NOT_") Or colSrc.Name = "AFTER_EIC_CHGS" Then
                    Continue For
                End If

                If boolCommaNeeded Then strSqlInsert = strSqlInsert & ", "
                strSqlInsert = strSqlInsert & "[" & colSrc.Name & "]"
                boolCommaNeeded = True
            Next

            Do While Not rsSrc.EOF
                intCtr += 1
                ' The callback receives a 1-based count of rows processed and is raised before
                ' that row's INSERT is attempted.
                If callback IsNot Nothing Then
                    callback(intCtr)
                End If

                strSql = strSqlInsert & ") VALUES ("

                boolCommaNeeded = False
                For Each colSrc In rsSrc.Fields
                    If colSrc.Name.StartsWith("NOT_") Or colSrc.Name = "AFTER_EIC_CHGS" Then
                        Continue For
                    End If

                    If boolCommaNeeded Then strSql = strSql & ", "
                    ' DBNull becomes the keyword Null; other values are formatted according to the
                    ' in-memory type that vbTypeTable assigns to the field's ADO type.
                    If IsDBNull(colSrc.Value) Then
                        strSql = strSql & "Null"

                    Else
                        Select Case vbTypeTable.MemType(colSrc.Type)
                            Case VariantType.Integer, VariantType.Double, VariantType.Boolean
                                ' Invariant culture keeps a period as the decimal separator and
                                ' True/False for booleans, whatever the machine's regional
                                ' settings.
                                strSql = strSql & Convert.ToString(colSrc.Value, System.Globalization.CultureInfo.InvariantCulture)

                            Case VariantType.String
                                strSql = strSql & Types.SwString.StrSql(colSrc.Value)

                            Case VariantType.Date
                                ' Dates are written between # signs as month/day/year with a
                                ' 24-hour time in invariant culture, so the literal does not
                                ' follow the machine's date order.
                                strSql = strSql & "#" & CDate(colSrc.Value).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "#"

                            ' An unmapped type ends the copy at once; rows inserted before this
                            ' one stay in the destination.
                            Case Else
                                strError = "Unable to copy into table '" & strTableDest & "'.  Unexpected source type " & vbTypeTable.ADOStringName(colSrc.Type) & " in field '" & colSrc.Name & "'."
                                Return strError

                        End Select

                    End If
                    boolCommaNeeded = True
                Next

                strSql = strSql & ")"

                ' A failed INSERT stops the loop and returns the provider's message. Earlier rows
                ' are not rolled back, and the recordset is left on the failing row.
                On Error Resume Next
                connDest.Execute(strSql)
                If Err.Number <> 0 Then
                    strError = "Error copying data into table '" & strTableDest & "'. " & Err.Description
                    Exit Do
                End If
                On Error GoTo 0

                rsSrc.MoveNext()

            Loop

            Return strError

        End Function
        ''' <summary>
        ''' Starts a new Excel instance, writes the field names in row 1 and one record per row from
        ''' row 2, and saves to strFileName. It then leaves Excel visible for the user and returns
        ''' the file name.
        ''' </summary>
        Public Shared Function RecordsetCopyToExcel(ByRef rs As ADODB.Recordset, strFileName As String, Optional ByRef lblStatus As Label = Nothing) As String
            '
            '   Copy an ADO recordset to Excel
            '
            InitTypeTable()

            Dim fld As ADODB.Field
            Dim intField As Integer
            Dim xls As New Microsoft.Office.Interop.Excel.Application
            Dim ws As Microsoft.Office.Interop.Excel.Worksheet

            xls.Workbooks.Add()
            ws = xls.ActiveSheet

            Dim intRow As Integer = 1

            'Write column headings
            For intField = 0 To rs.Fields.Count - 1
                fld = rs.Fields.Item(intField)
                ws.Cells(intRow, intField + 1) = fld.Name
            Next

            Do Until rs.EOF
                intRow += 1
                ' The label shows the 1-based record number, and DoEvents lets the form repaint
                ' during the long COM loop.
                If lblStatus IsNot Nothing Then
                    lblStatus.Text = "Exporting Record #" & intRow - 1
                    System.Windows.Forms.Application.DoEvents()
                End If

                For intField = 0 To rs.Fields.Count - 1
                    fld = rs.Fields.Item(intField)
                    ' If a cell cannot be written, control jumps to CantWriteField, which ends the
                    ' export at that point; the rows written so far are still saved.
                    On Error GoTo CantWriteField
                    ws.Cells(intRow, intField + 1) = fld.Value
                    On Error GoTo 0
                Next

                rs.MoveNext()

            Loop

' Normal completion also falls through this label, so both paths reach the save.
CantWriteField:
            On Error GoTo 0

            '
            '   Made it to the end
            '

            xls.ActiveWorkbook.SaveAs(strFileName)
            xls.Visible = True

            If lblStatus IsNot Nothing Then
                lblStatus.Text = "Done."
                System.Windows.Forms.Application.DoEvents()
            End If

            Return strFileName

        End Function
        ''' <summary>
        ''' Returns the text between DBQ= and the next semicolon, or an empty string when there is
        ''' no DBQ= or no semicolon after it.
        ''' </summary>
        Public Shared Function FilenameFromDsnConnection(conn As ADODB.Connection) As String

            Dim strConn As String
            Dim intPos As Integer
            Dim intFirstPos As Integer
            Dim intSecondPos As Integer
            Dim strDBQ As String

            strDBQ = String.Empty

            strConn = conn.ConnectionString
            '* strConn is in this format:
            '  Driver={Microsoft Text Driver (*.txt; *.csv)};DriverId=27;DefaultDir=C:\Temp;DBQ=C:\Temp;FIL=text;...
            intPos = InStr(strConn, "DBQ=")

            '* See if the DBQ value exists
            If intPos = 0 Then
                Return String.Empty

            Else
                ' InStr and Mid are 1-based. With ...;DBQ=C:\Temp;FIL=text, intFirstPos points at
                ' C and intSecondPos at the following semicolon, so Mid takes intSecondPos -
                ' intFirstPos characters and returns C:\Temp.
                intFirstPos = intPos + 4
                intSecondPos = InStr(intFirstPos + 1, strConn, ";")
                If intSecondPos = 0 Then
                    GoTo Error3300

                Else
                    strDBQ = Mid(strConn, intFirstPos, intSecondPos - intFirstPos)

                End If

            End If

            Return strDBQ
Error3300:
            Return String.Empty

        End Function

        ''' <summary>
        ''' Progress hook for RecordsetCopyToTable and CopyTable; the argument counts rows from 1.
        ''' </summary>
        Public Delegate Sub RecordsetCopyToTableCallback(intRecordNumber As Integer)
    End Class

End Namespace
