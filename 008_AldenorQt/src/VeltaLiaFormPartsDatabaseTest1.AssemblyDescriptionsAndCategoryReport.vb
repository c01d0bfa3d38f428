' Builds two maintenance reports for a parts database form. For valve assemblies, it looks up each
' assembly's body and actuator rows and rebuilds the 30- and 60-character descriptions and a coded
' SOCC bitmap from lookup maps and actuator fields. It then writes a CSV that compares these with
' the stored values. Small helpers turn actuator fields into description text and bitmap letters,
' and mark where two bitmaps differ position by position. For categories, a button handler picks a
' report; the category report counts parts per category class and opens the counts in Excel.
' Errors travel back through a shared error string that is shown or returned at the end.
Imports System
Imports System.ComponentModel
Imports System.Text
Imports System.Data
Imports System.Windows.Forms
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

Imports Aldenor
Imports Aldenor.Types
Imports Aldenor.Office
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Windows.Forms



Partial Public Class VeltaLiaFormPartsDatabaseTest1
    Inherits System.Windows.Forms.Form

    '' GENERATE VALVE ASSEMBLY DESCRIPTIONS
    Private Function GenerateValveAssemblyDescriptions(ByVal dtAssemblies As DataTable, ByVal ltValveBodies As SwLookupTable, ByVal ltActuators As SwLookupTable, ByVal maps As GenerateValvePartDescriptionLists, ByVal boolExceptionsOnly As Boolean) As String
        ' Every FindRow call receives this string, and the function returns it, so the caller sees
        ' the error text those lookups leave in it.
        Dim strError As String = String.Empty
        ' These abbreviations of "assembly" are ordered by length and indexed below, so the chosen
        ' word plus a space fills the D30 line out to exactly 30 characters.
        Dim strSpaces As String() = {"ASSY", "ASMBY", "ASMBLY", "ASSMBLY", "ASSEMBLY"}
        Dim strCsv As New StringBuilder

        strCsv.Append("MfgPartNumber,Current D30,New D30,Len,(D30),Current D60,New D60,Len,(D60),SoccBitmap" & vbCrLf)

        ' The bar advances once per assembly, including skipped ones. DoEvents lets the form
        ' repaint during the loop.
        Me.pbStatus.Value = 0 : Me.pbStatus.Maximum = dtAssemblies.Rows.Count

        For Each drAssembly As DataRow In dtAssemblies.Rows
            Me.pbStatus.Value += 1 : Application.DoEvents()
            Dim strAssemblyMfgPartNumber As String = SwDataRow.GetStringValue(drAssembly, "MfgPartNumber")
            Dim strValvePartNumber As String = SwDataRow.GetStringValue(drAssembly, "ValvePartBody")
            Dim strActuatorPartNumber As String = SwDataRow.GetStringValue(drAssembly, "ValvePartActuator")

            ' An assembly whose body or actuator part number is not found in the lookup tables is
            ' skipped and gets no CSV row.
            Dim drValveBody As DataRow = ltValveBodies.FindRow("MfgPartNumber", strValvePartNumber, strError)
            Dim drActuator As DataRow = ltActuators.FindRow("MfgPartNumber", strActuatorPartNumber, strError)
            If drValveBody Is Nothing OrElse drActuator Is Nothing Then Continue For

            Dim intBodySize As Integer = SwDataRow.GetIntegerValue(drValveBody, "ValveBodySize")
            Dim intBodySizeUnits As Integer = SwDataRow.GetIntegerValue(drValveBody, "ValveBodySizeUnits")
            Dim strBodySize As String
            ' Unit code 2 marks a metric size, which is stored with 100 added; size 105 reads
            ' entry 5 of the metric list. Every other unit code indexes the English list directly.
            If intBodySizeUnits = 2 Then
                strBodySize = maps.strBodySizeMetric(intBodySize - 100)
            Else
                strBodySize = maps.strBodySizeEnglish(intBodySize)
            End If

            Dim dblCv As Double = SwDataRow.GetDoubleValue(drValveBody, "ValveCvRating")
            ' The Cv rating is formatted with up to two decimals and then cut to five characters.
            ' For example, 1234.56 becomes "1234.", so "CV=1234." ends in a period and becomes
            ' "CV=1234".
            Dim strCv As String = "CV=" & SwString.StrLeft(SwDouble.Format(dblCv, "0.##"), 5)
            ' Remove trailing period if necessary
            If strCv.EndsWith(".") Then strCv = SwString.StrLeftBeforeString(strCv, ".")

            '' REMOVED required spaces between size characteristics around the actuator part number, 8/31/2008
            Dim strRequiredSpacesAroundActuator As String = String.Empty
            ' This counts the three description parts plus the two spaces that separate them.
            Dim intUsedCharacterCount As Integer = strBodySize.Length + strActuatorPartNumber.Length + strCv.Length + 2
            If intUsedCharacterCount <= 25 Then
                ' The index is 25 minus the larger of the count and 21. A count of 21 or less
                ' picks "ASSEMBLY" (index 4); a count of 23 picks "ASMBLY" (index 2), and 23 + 7 =
                ' 30. Counts above 25 add no word.
                strRequiredSpacesAroundActuator = strSpaces(30 - Math.Max(intUsedCharacterCount, 21) - 5) & " "
            End If
            Dim strNewDescriptionShort As String = strBodySize & " " & strRequiredSpacesAroundActuator & strActuatorPartNumber & " " & strCv
            ' The D60 base is not length-checked. The optional signal, SR/NSR and power-source
            ' parts are appended in that priority order, each only if it and its space keep the
            ' total at or under 60. A later, shorter part can still be added after an earlier one
            ' was dropped.
            Dim strNewDescription As String = SwDataRow.GetStringValue(drValveBody, "NewDescriptionShort") & " " & _
                maps.strProductLines60(SwDataRow.GetIntegerValue(drActuator, "ActuatorProductLine")) & " " & strActuatorPartNumber
            Dim strActuatorSignalString As String = ActuatorSignalString(drActuator)
            If strActuatorSignalString.Length > 0 AndAlso strNewDescription.Length + strActuatorSignalString.Length + 1 <= 60 Then
                strNewDescription &= " " & strActuatorSignalString
            End If
            ' The actuator's fail-safe flag chooses SR; otherwise the part is NSR.
            Dim strSr As String = SwString.IIf(SwDataRow.GetBooleanValue(drActuator, "ActuatorHasFailSafe"), "SR", "NSR")
            If strNewDescription.Length + strSr.Length + 1 <= 60 Then strNewDescription &= " " & strSr
            ' A pneumatic actuator, or one with an unknown power source, yields an empty string
            ' here. Appending it leaves a lone trailing space, which the Trim below removes.
            Dim strActuatorPowerSource As String = ActuatorPowerSourceString(drActuator)
            If strNewDescription.Length + strActuatorPowerSource.Length + 1 <= 60 Then strNewDescription &= " " & strActuatorPowerSource

            Dim strSoccBitmapCurrent As String = SwDataRow.GetStringValue(drAssembly, "SoccBitmap")
            ' Mid is one-based and returns "" when the current bitmap is shorter than 12
            ' characters, which triggers the fallback from the valve body's liquid flag.
            Dim strMediumCode As String = Mid(strSoccBitmapCurrent, 12, 1)
            If strMediumCode = "" Then
                ' 6/4/2008 - If there is no Medium Code yet, set it from the valve body
                If SwDataRow.GetBooleanValue(drValveBody, "ValveMediumLiquid") Then
                    strMediumCode = "B"
                Else
                    strMediumCode = "C"
                End If
            End If

            Dim strNoFailSafe As String
            ' When the assembly has no fail-safe, the fail-safe slot is "F". Otherwise the
            ' assembly's fail-safe position indexes the map.
            If Not SwDataRow.GetBooleanValue(drAssembly, "ValveHasFailSafe") Then
                strNoFailSafe = "F"
            Else
                strNoFailSafe = maps.strSoccValveAssemblyFailSafePosition(SwDataRow.GetIntegerValue(drAssembly, "ValveFailSafePosition"))
            End If


            ' The body size is re-read and its 100 offset is stripped by value, not by the unit
            ' flag. Both 105 and 5 give map entry 5.
            Dim intBodySizeCode As Integer = SwDataRow.GetIntegerValue(drValveBody, "ValveBodySize")
            If intBodySizeCode > 100 Then intBodySizeCode = intBodySizeCode - 100

            '' CONSTRUCT NEW DS8 SOCC BITMAP and compare it to old one....
            Dim strActuatorPowerSupplyCode As String = SoccActuatorPowerSupplyCode(drActuator, Mid(strSoccBitmapCurrent, 7, 1))
            Dim strActuatorSignalCode As String = SoccActuatorSignalCode(drActuator, Mid(strSoccBitmapCurrent, 8, 1))

            ' Positions 7, 8 and 12 of this bitmap hold power, signal and medium, the same slots
            ' read from the current bitmap, provided each mapped code is one character. The bitmap
            ' ends with eight dashes and "PDF".
            Dim strSoccBitmapNew As String = _
                "01" & _
                maps.strSoccValveBodyPattern(SwDataRow.GetIntegerValue(drValveBody, "ValvePattern")) & _
                strNoFailSafe & _
                maps.strSoccActuatorType(SwDataRow.GetIntegerValue(drActuator, "ActuatorType")) & _
                maps.strSoccValveBodyStyle(SwDataRow.GetIntegerValue(drValveBody, "ValveBodyStyle")) & _
                strActuatorPowerSupplyCode & _
                strActuatorSignalCode & _
                maps.strSoccValveBodyConnection(SwDataRow.GetIntegerValue(drValveBody, "ValveConnection")) & _
                maps.strSoccValveBodyMaterial(SwDataRow.GetIntegerValue(drValveBody, "ValveBodyMaterial")) & _
                maps.strSoccValveBodyRating(SwDataRow.GetIntegerValue(drValveBody, "ValveBodyRating")) & _
                strMediumCode & _
                maps.strSoccValveBodySize(intBodySizeCode) & _
                maps.strSoccValveBodyFlowCharacteristics(SwDataRow.GetIntegerValue(drValveBody, "ValveFlowCharacteristics")) & _
                "--------" & _
                "PDF"

            ' Parts Database D30/D60 Descriptions - Current and New
            strNewDescriptionShort = strNewDescriptionShort.Trim
            ' Trimming before the comparison keeps empty pieces, such as an empty power source,
            ' from making an otherwise equal description count as DIFFERENT.
            strNewDescription = strNewDescription.Trim

            Dim strCurrentDescriptionShort As String = SwDataRow.GetStringValue(drAssembly, "DescriptionShort")
            Dim strCurrentDescription As String = SwDataRow.GetStringValue(drAssembly, "Description")

            Dim boolNewDescriptionMatchesCurrent30 As Boolean = (strCurrentDescriptionShort = strNewDescriptionShort)
            Dim boolNewDescriptionMatchesCurrent60 As Boolean = (strCurrentDescription = strNewDescription)

            ' In exceptions-only mode, a row is written only when at least one of the two
            ' descriptions differs from the stored one.
            If boolExceptionsOnly AndAlso (boolNewDescriptionMatchesCurrent30 AndAlso boolNewDescriptionMatchesCurrent60) Then
                Continue For
            Else
                ' Description fields are quoted with embedded quotes doubled, so commas inside
                ' them stay in one CSV cell. The part number and bitmaps are unquoted. After the
                ' bitmaps come the two one-way difference strings and an empty trailing field.
                strCsv.Append( _
                    strAssemblyMfgPartNumber & ",""" & _
                    strCurrentDescriptionShort.Replace("""", """""") & """,""" & _
                    strNewDescriptionShort.Replace("""", """""") & """," & _
                    strNewDescriptionShort.Length.ToString() & "," & _
                    SwString.IIf(strCurrentDescriptionShort = strNewDescriptionShort, "same", "DIFFERENT") & ",""" & _
                    strCurrentDescription.Replace("""", """""") & """,""" & _
                    strNewDescription.Replace("""", """""") & """," & _
                    strNewDescription.Length.ToString() & "," & _
                    SwString.IIf(strCurrentDescription = strNewDescription, "same", "DIFFERENT") & "," & _
                    strSoccBitmapCurrent & "," & _
                    strSoccBitmapNew & "," & _
                    CompareSoccBitmaps(strSoccBitmapCurrent, strSoccBitmapNew) & "," & _
                    CompareSoccBitmaps(strSoccBitmapNew, strSoccBitmapCurrent) & "," & _
                    "" & vbCrLf _
                    )
            End If

        Next drAssembly

        ' The file is written to this fixed path even when only the heading row was produced.
        Dim strCsvFilePath As String = "C:\Temp\Valve Assembly Descriptions.csv"
        SwFile.FileWriteAll(strCsvFilePath, strCsv.ToString())
        MessageBox.Show("Wrote Assembly descriptions to " & strCsvFilePath)

        Return strError

    End Function
    ''' <summary>
    ''' A signal of 0 or 3, or a subtype with no case, returns an empty string; the caller then
    ''' appends nothing. Under signal 2, subtype 3 maps to empty, and any subtype other than 3, 4 or
    ''' 5 gives "MOD".
    ''' </summary>
    Private Function ActuatorSignalString(ByVal drActuator As DataRow) As String
        Dim intActuatorSignal As Integer = SwDataRow.GetIntegerValue(drActuator, "ActuatorSignal")
        Dim intActuatorSignalSubType As Integer = SwDataRow.GetIntegerValue(drActuator, "ActuatorSignalSubType")
        Dim Result As String = String.Empty
        Select Case intActuatorSignal
            Case 0

            Case 1
                Select Case intActuatorSignalSubType
                    Case 1
                        Result = "FLT"
                    Case 2
                        Result = "2 POS"
                End Select

            Case 2
                Select Case intActuatorSignalSubType
                    Case 3
                        Result = ""
                    Case 4
                        Result = "ELEC"
                    Case 5
                        Result = "135o"
                    Case Else
                        Result = "MOD"
                End Select

            Case 3

            Case 4
                Select Case intActuatorSignalSubType
                    Case 6
                        Result = "FLT/ELC"
                End Select
        End Select
        Return Result
    End Function
    ''' <summary>
    ''' This turns the stored semicolon-separated display text into the shorter slash form used in
    ''' the D60 description, so "24 VAC; 24 VDC" becomes "24 VAC/VDC".
    ''' </summary>
    Private Function ActuatorPowerSourceString(ByVal drActuator As DataRow) As String
        Dim Result As String = String.Empty
        Dim strActuatorPowerSourceDisplay As String = SwDataRow.GetStringValue(drActuator, "ActuatorPowerSourceDisplay")
        Select Case strActuatorPowerSourceDisplay
            Case "Pneumatic" : Result = ""
            Case "240 VAC" : Result = "240 VAC"
            Case "24 VAC; 24 VDC" : Result = "24 VAC/VDC"
            Case "24 VAC" : Result = "24 VAC"
            Case "230 VAC; 240 VAC" : Result = "230/240 VAC"
            Case "230 VAC" : Result = "230 VAC"
            Case "220 VAC; 230 VAC" : Result = "220/230 VAC"
            Case "208 VAC" : Result = "208 VAC"
            Case "120 VAC" : Result = "120 VAC"
            Case "110 VAC; 120 VAC" : Result = "110/120 VAC"
            Case "277 VAC" : Result = "277 VAC"
            Case Else
                ' The function is called once per assembly, so an unknown value shows a blocking
                ' message for every assembly that uses that actuator before returning empty.
                MessageBox.Show("Unknown mapping for Actuator Power Source '" & strActuatorPowerSourceDisplay & "': " & SwDataRow.GetStringValue(drActuator, "MfgPartNumber"))
                Return String.Empty
        End Select
        Return Result
    End Function
    ''' <summary>
    ''' Only the first true flag in this order counts. An actuator marked both pneumatic and 24 VAC
    ''' gets "B".
    ''' </summary>
    Private Function SoccActuatorPowerSupplyCode(ByVal drActuator As DataRow, ByVal strOldSoccBitmapLetterCode As String) As String
        Dim strResult As String = strOldSoccBitmapLetterCode
        If SwDataRow.GetBooleanValue(drActuator, "ActuatorPowerSourcePneumatic") Then
            strResult = "B"
        ElseIf SwDataRow.GetBooleanValue(drActuator, "ActuatorPowerSource12Vac") Then
            strResult = "C"
        ElseIf SwDataRow.GetBooleanValue(drActuator, "ActuatorPowerSource12Vdc") Then
            strResult = "C"
        ElseIf SwDataRow.GetBooleanValue(drActuator, "ActuatorPowerSource24Vac") Then
            strResult = "D"
        ElseIf SwDataRow.GetBooleanValue(drActuator, "ActuatorPowerSource24Vdc") Then
            strResult = "D"
        ElseIf SwDataRow.GetBooleanValue(drActuator, "ActuatorPowerSource110Vac") Then
            strResult = "E"
        ElseIf SwDataRow.GetBooleanValue(drActuator, "ActuatorPowerSource208Vac") Then
            strResult = "F"
        ElseIf SwDataRow.GetBooleanValue(drActuator, "ActuatorPowerSource220Vac") Then
            strResult = "F"
        ElseIf SwDataRow.GetBooleanValue(drActuator, "ActuatorPowerSource230Vac") Then
            strResult = "F"
        ElseIf SwDataRow.GetBooleanValue(drActuator, "ActuatorPowerSource240Vac") Then
            strResult = "F"
        End If
        Return strResult
    End Function
    Private Function SoccActuatorSignalCode(ByVal drActuator As DataRow, ByVal strOldSoccBitmapLetterCode As String) As String
        Dim strResult As String = strOldSoccBitmapLetterCode
        Dim intActuatorSignal As Integer = SwDataRow.GetIntegerValue(drActuator, "ActuatorSignal")
        Dim intActuatorSignalSubType As Integer = SwDataRow.GetIntegerValue(drActuator, "ActuatorSignalSubType")
        ' Subtypes 3, 4 and 1 are checked before the signal values, so signal 1 with subtype 1
        ' gives "D", not "I". Subtype 5 wins only when the signal is neither 3 nor 1.
        If intActuatorSignalSubType = 3 Then
            ' 135 Degrees Modulating
            strResult = "B"
        ElseIf intActuatorSignalSubType = 4 Then
            ' Electronic Modulating
            strResult = "C"
        ElseIf intActuatorSignalSubType = 1 Then
            ' Filtered ThPneumatic Open/Close
            strResult = "D"
        ElseIf intActuatorSignal = 3 Then
            ' Double Acting Non Fail Safe Pneumatic
            strResult = "G"
        ElseIf intActuatorSignal = 1 Then
            ' 2 Position Pneumatic
            strResult = "I"
        ElseIf intActuatorSignalSubType = 5 Then
            ' Fail Safe Pneumatic
            strResult = "J"
        End If
        Return strResult
    End Function
    ''' <summary>
    ''' This marks matching positions with "x" and keeps the display string's letter where they
    ''' differ. "01AB" against "01AC" gives "xxxB". Past the end of the display string, Mid returns
    ''' "" and nothing is appended, so the result is as long as the display string.
    ''' </summary>
    Private Function CompareSoccBitmaps(ByVal strSoccBitmapToDisplay As String, ByVal strSoccBitmapToCompare As String) As String
        Dim strResult As New StringBuilder
        For intLetterPosition As Integer = 1 To Math.Max(strSoccBitmapToDisplay.Length, strSoccBitmapToCompare.Length)
            Dim strDisplayLetter As String = Mid(strSoccBitmapToDisplay, intLetterPosition, 1)
            Dim strCompareLetter As String = Mid(strSoccBitmapToCompare, intLetterPosition, 1)
            If strDisplayLetter <> strCompareLetter Then strResult.Append(strDisplayLetter) Else strResult.Append("x")
        Next intLetterPosition
        Return strResult.ToString()
    End Function

    ''' <summary>
    ''' The labor-codes checkbox decides which of the two category reports runs.
    ''' </summary>
    Private Sub btnCategoriesReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCategoriesReport.Click
        If chkReportIncludeLaborCodes.Checked Then
            RunCategoryLaborReport()
        Else
            RunCategoryReport()
        End If
    End Sub
    Private Sub RunCategoryReport()
        Dim strError As String = String.Empty
        Dim dcFormDatabase As SwDbConnection
        Dim dtParts As DataTable
        Dim dvParts As DataView
        Dim dscCategories As VeltaLiaDsPartsCategoryList
        Dim dcCategoryClassesDb As SwDbConnection
        Dim dt As DataTable
        Dim strSql As String

        SwForm.HourglassOn(Me)

        ' Two separate connections come from PzConnection: one for the class list and one for the
        ' parts.
        dcFormDatabase = PzConnection()
        dscCategories = New VeltaLiaDsPartsCategoryList()

        '' LOAD CATEGORY CLASSES FROM DATABASE
        dcCategoryClassesDb = PzConnection()
        ' The sorted distinct classes fill the category list and also set the row order of the
        ' report.
        strSql = "SELECT DISTINCT CategoryClass FROM Pz_Parts WHERE CategoryClass <> '' ORDER BY CategoryClass"
        dt = dcCategoryClassesDb.ExecuteDataTable(strSql, "Parts", strError)
        If dt IsNot Nothing Then
            For Each drPdc As DataRow In dt.Rows
                Dim strPdcClass As String = SwDataRow.GetStringValue(drPdc, "CategoryClass")
                ' Debug.WriteLine has effect only in builds where DEBUG is defined.
                Debug.WriteLine(strPdcClass)
                dscCategories.GetOrCreateCategory(strPdcClass)
            Next drPdc

            '' GET ALL PARTS WITH NON-BLANK CATEGORY CLASSES  
            strSql = "SELECT * FROM Pz_Parts WHERE CategoryClass <> ''"
            ' All categorised parts load in one query and are then filtered per class in memory,
            ' instead of querying once per class.
            dtParts = dcFormDatabase.ExecuteDataTable(strSql, "Parts", strError)
            If dtParts IsNot Nothing Then

                '' CREATE CSV TEXT
                Dim strCsv As New StringBuilder
                strCsv.AppendLine("Category,Total,DS8,TacXls")
                dvParts = New DataView(dtParts)

                '' ENUMERATE CATEGORIES AND REPORT
                For Each drCategoryClass As DataRow In dt.Rows
                    Dim strCategoryClass As String = SwDataRow.GetStringValue(drCategoryClass, "CategoryClass")
                    ' Single quotes are doubled for the RowFilter expression, so O'Ring becomes
                    ' 'O''Ring'.
                    dvParts.RowFilter = "CategoryClass = '" & strCategoryClass.Replace("'", "''") & "'"
                    If dvParts.Count = 0 Then Continue For
                    Dim intParts As Integer = 0
                    Dim intLocale As Integer = 0
                    For Each drvPart As DataRowView In dvParts
                        Dim drPart As DataRow = drvPart.Row
                        ' intParts counts rows flagged in DS8 and intLocale counts rows flagged in
                        ' TacXls. The Total column is the filtered view's row count.
                        intParts += SwInteger.IIf(SwDataRow.GetBooleanValue(drPart, "LocaleInDs8"), 1, 0)
                        intLocale += SwInteger.IIf(SwDataRow.GetBooleanValue(drPart, "LocaleInTacXls"), 1, 0)
                    Next drvPart
                    strCsv.AppendLine(strCategoryClass & "," & dvParts.Count.ToString() & "," & intParts.ToString() & "," & intLocale.ToString())
                Next drCategoryClass

                '' CREATE CSV WORKSHEET IN NEW WORKBOOK AND SHOW WORKBOOK
                Dim xw As Excel.Workbook = SwExcel.Application.OpenCsvFromString(strCsv.ToString(), SwFile.ApplicationPathWithTrailingSlash() & "Temp\PartReport.csv", strError)
                Dim xs As Excel.Worksheet = SwExcel.Workbook.GetActiveWorksheet(xw)
                SwExcel.Workbook.DeleteDefaultWorksheets(xw)
                SwExcel.ManualReports.SetPageSetup(xs, Excel.XlPageOrientation.xlPortrait)
                xs.PageSetup.PaperSize = Excel.XlPaperSize.xlPaperLetter
                SwExcel.ManualReports.CsvBoldHeadingRow(xs, 1, True)
                ' Only the first three columns are auto-fitted.
                SwExcel.Range.AutoFitColumns(xs, 1, 3, 100)
                xw.Application.Visible = True
            End If
        End If
        ' If either query returned Nothing, the hourglass is still turned off and any error text
        ' gathered so far is shown once.
        SwForm.HourglassOff(Me)

        If strError <> String.Empty Then MessageBox.Show(strError)

    End Sub
End Class
