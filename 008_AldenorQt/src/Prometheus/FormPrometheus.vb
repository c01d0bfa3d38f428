' Builds a bill-of-materials part list from a spreadsheet or an XML file, fills blank part details
' from a parts database, and writes the list back out as XML or as an Excel report pasted into a
' Word document. LoadFromExcel reads qualifying rows of the "Part List" sheet into items, runs
' UpdatePartInfoFromDatabase on each item and nests any alternative parts as a child list on that
' item. FromXml and ToXml are matched pairs at both list and item level, and they recurse through
' Alternatives. Every new item takes its ID from one shared counter. VeltaLiaPrometheusSLinkInfo
' is a separate property holder with no link to the part list code.
Imports Aldenor.Xml
Imports Aldenor.Office
Imports Aldenor.Data
Imports Aldenor.Data.Expressions
Imports Aldenor.Types
Imports Aldenor.Util
Imports Aldenor.Drawing
Imports System.Windows.Forms
Namespace Prometheus
''' <summary>
''' One part on the list: its identity, its BOM data, the condition expressions that decide whether
''' it applies, and a nested list of alternative parts.
''' </summary>
Public Class VeltaLiaPrometheusPartListItem
#Region "---------- Delcarations and Accessors ---------------------------------------------------------------"
    ''' <summary>
    ''' ToXml stores the member name rather than the number, so renaming a member changes which
    ''' stored values FromXml can parse.
    ''' </summary>
    Enum PartSourceTypes
        Unknown = 0
        AutoSelected = 1
        UserAdded = 2
    End Enum

    ''' <summary>
    ''' Values are implicit, so Unknown is 0; LoadFromExcel passes 0 as its parse fallback, while
    ''' FromXml falls back to Generic.
    ''' </summary>
    Enum PartClassTypes
        Unknown
        Generic
        Valve
        Sensor
    End Enum

    ''' <summary>
    ''' Shared by all instances and raised by each constructor call, so IDs are unique only within
    ''' one running process.
    ''' </summary>
    Private Shared LastPartListItemID As Integer
    ''' <summary>
    ''' Not written by ToXml, so an item read back through FromXml gets a fresh ID and any IDs held
    ''' from before the save no longer match.
    ''' </summary>
    Public PartListItemID As Integer
    Public PartSource As PartSourceTypes
    Public PartClass As PartClassTypes
    Public MfgPartNumber As String
    Public MfgID As String
    ''' <summary>
    ''' Expression strings that EvaluateConditions combines with a logical AND; LoadFromExcel puts
    ''' the first condition column's text first.
    ''' </summary>
    Public Conditions As New List(Of String)
    Public PartFindPropertyValues As New SwParameterCollection

    ''' <summary>
    ''' Nested list of the same type; FromXml replaces this instance when an Alternatives element is
    ''' present.
    ''' </summary>
    Public Alternatives As New VeltaLiaPrometheusPartList
    Public BomTag As String
    Public Device As String
    Public Qty As Double

    Public DescriptionShort As String   ' DONT FORGET to add new items to the CloneForAlternativePartList method!
    Public MfgListPrice As Double
    Public VendorPrice As Double
    Public PdfSubmittal As String

    Public ShowOnBom As Boolean
    Public IsNotTypical As Boolean
    ''' <summary>
    ''' Set only by EvaluateConditions and not serialized, so it stays False after loading until
    ''' conditions are evaluated.
    ''' </summary>
    Public IsConditionTrue As Boolean

#End Region '---------Delcarations and Accessors --------------------------------------------------------------

#Region "---------- Constructors -----------------------------------------------------------------------------"
    ''' <summary>
    ''' Each construction, including those inside FromXml and CloneForAlternativePartList, consumes
    ''' the next number from the shared counter.
    ''' </summary>
    Sub New()
        LastPartListItemID += 1
        PartListItemID = LastPartListItemID
    End Sub

    ''' <summary>
    ''' Any code that turns an item into text gets the part number, which is Nothing on a freshly
    ''' constructed item.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return MfgPartNumber
    End Function
    ''' <summary>
    ''' Rebuilds one item from a PrometheusPartListItem element written by ToXml; attributes that
    ''' are missing get empty strings, zero or False.
    ''' </summary>
    Public Shared Function FromXml(ByVal xmlNode As System.Xml.XmlElement) As VeltaLiaPrometheusPartListItem
        Dim item As New VeltaLiaPrometheusPartListItem()

        ' Enum text is parsed by name, with Unknown and Generic passed as the defaults for source
        ' and class.
        item.PartSource = SwEnum(Of PartSourceTypes).Parse(SwXml.GetAttributeValue(xmlNode, "PartSource", ""), PartSourceTypes.Unknown)
        item.PartClass = SwEnum(Of PartClassTypes).Parse(SwXml.GetAttributeValue(xmlNode, "PartClass", ""), PartClassTypes.Generic)
        item.BomTag = SwXml.GetAttributeString(xmlNode, "BomTag", "")
        item.Device = SwXml.GetAttributeString(xmlNode, "Device", "")
        item.Qty = SwXml.GetAttributeDouble(xmlNode, "Qty", 0)

        item.MfgPartNumber = SwXml.GetAttributeString(xmlNode, "MfgPartNumber", "")
        item.MfgID = SwXml.GetAttributeString(xmlNode, "MfgID", "")
        item.DescriptionShort = SwXml.GetAttributeString(xmlNode, "DescriptionShort", "")
        item.MfgListPrice = SwXml.GetAttributeDouble(xmlNode, "MfgListPrice", 0)
        item.PdfSubmittal = SwXml.GetAttributeString(xmlNode, "PdfSubmittal", "")

        item.ShowOnBom = SwXml.GetAttributeBoolean(xmlNode, "ShowOnBom", False)
        item.IsNotTypical = SwXml.GetAttributeBoolean(xmlNode, "IsNotTypical", False)

        ' Only Condition children with a non-empty Condition attribute are kept, so blank entries
        ' vanish on a round trip.
        Dim xmlConditions As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlNode, "Conditions", False)
        If xmlConditions IsNot Nothing Then
            For Each xmlRow As System.Xml.XmlElement In xmlConditions.ChildNodes
                If xmlRow.Name = "Condition" Then
                    Dim strCondition As String = SwXml.GetAttributeString(xmlRow, "Condition", "")
                    If strCondition <> String.Empty Then
                        item.Conditions.Add(strCondition)
                    End If
                End If
            Next
        End If

        ' The property setter ignores its value, so this read does not change the item;
        ' alternatives come only from the Alternatives element below.
        item.AlternativePartNumbers = SwXml.GetAttributeString(xmlNode, "AlternativePartNumbers", "")
        Dim xmlAlternatives As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlNode, "Alternatives", False)
        If xmlAlternatives IsNot Nothing Then
            item.Alternatives = VeltaLiaPrometheusPartList.FromXml(xmlAlternatives)
        End If


        ' When the element is absent the empty collection from the field initializer stays, so the
        ' value is never Nothing after loading.
        Dim xmlPartFindPropertyValues As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlNode, "PartFindPropertyValues", False)
        If xmlPartFindPropertyValues IsNot Nothing Then
            item.PartFindPropertyValues = SwParameterCollection.ParseXml(xmlPartFindPropertyValues, String.Empty, "Parameter")
        End If

        Return item
    End Function

    ''' <summary>
    ''' Writes scalar fields as attributes, then Conditions, alternatives and find values as child
    ''' elements; PartListItemID and IsConditionTrue are not stored.
    ''' </summary>
    Public Function ToXml(ByVal xmlDoc As System.Xml.XmlDocument) As System.Xml.XmlElement
        Dim xmlNode As System.Xml.XmlElement = xmlDoc.CreateElement("PrometheusPartListItem")

        SwXml.SetAttributeValue(xmlNode, "PartSource", PartSource.ToString(), True)
        SwXml.SetAttributeValue(xmlNode, "PartClass", PartClass.ToString(), True)
        SwXml.SetAttributeValue(xmlNode, "BomTag", BomTag, True)
        SwXml.SetAttributeValue(xmlNode, "Device", Device, True)
        SwXml.SetAttributeValue(xmlNode, "Qty", Qty.ToString(), True)

        SwXml.SetAttributeValue(xmlNode, "MfgPartNumber", MfgPartNumber, True)
        SwXml.SetAttributeValue(xmlNode, "MfgID", MfgID, True)
        SwXml.SetAttributeValue(xmlNode, "DescriptionShort", DescriptionShort, True)
        SwXml.SetAttributeValue(xmlNode, "MfgListPrice", MfgListPrice.ToString(), True)
        SwXml.SetAttributeValue(xmlNode, "PdfSubmittal", PdfSubmittal, True)

        SwXml.SetAttributeValue(xmlNode, "ShowOnBom", ShowOnBom.ToString(), True)
        SwXml.SetAttributeValue(xmlNode, "IsNotTypical", IsNotTypical.ToString(), True)

        ' The Conditions element is always written, even when it has no children; FromXml reads
        ' both cases back as an empty list.
        Dim xmlConditions As System.Xml.XmlElement = xmlDoc.CreateElement("Conditions")
        xmlNode.AppendChild(xmlConditions)
        Dim strCondition As String
        For Each strCondition In Conditions
            Dim xmlCondition As System.Xml.XmlElement = xmlDoc.CreateElement("Condition")
            SwXml.SetAttributeValue(xmlCondition, "Condition", strCondition, True)
            xmlConditions.AppendChild(xmlCondition)
        Next

        ' The getter rebuilds the semicolon-joined text from Alternatives at this moment, so the
        ' attribute always matches the nested list being written.
        Dim strAlternativePartNumbers As String = AlternativePartNumbers ' Refresh the list
        If strAlternativePartNumbers <> String.Empty Then SwXml.SetAttributeValue(xmlNode, "AlternativePartNumbers", strAlternativePartNumbers, True)
        ' Recurses through VeltaLiaPrometheusPartList.ToXml, so alternatives that have their own
        ' alternatives nest further.
        If Alternatives.Count > 0 Then xmlNode.AppendChild(Alternatives.ToXml(xmlDoc, "Alternatives"))

        If PartFindPropertyValues.Count > 0 Then xmlNode.AppendChild(PartFindPropertyValues.ToXml(xmlDoc, "PartFindPropertyValues", "Parameter"))

        Return xmlNode
    End Function

    ''' <summary>
    ''' Copies identity, quantity, BOM tag and catalogue fields only; Device, Conditions,
    ''' Alternatives, find values and flags are left at their defaults, and the copy gets a new ID.
    ''' </summary>
    Public Function CloneForAlternativePartList() As VeltaLiaPrometheusPartListItem
        Dim item As New VeltaLiaPrometheusPartListItem
        item.BomTag = BomTag
        item.Qty = Qty

        item.PartSource = PartSource
        item.PartClass = PartClass

        item.MfgPartNumber = MfgPartNumber
        item.MfgID = MfgID ' Need this for lookup

        item.DescriptionShort = DescriptionShort
        item.MfgListPrice = MfgListPrice
        item.PdfSubmittal = PdfSubmittal

        Return item
    End Function

    ''' <summary>
    ''' ANDs together the Boolean value of every condition; with no conditions the result stays
    ''' True, and the result is also cached in IsConditionTrue.
    ''' </summary>
    Public Function EvaluateConditions(ByVal evalParams As SwExpressionEvaluateParameters) As Boolean
        Dim strCondition As String
        Dim boolIsConditionTrue As Boolean = True

        For Each strCondition In Conditions
            ' Uses And rather than AndAlso, so every condition is still evaluated after one has
            ' come out False; for conditions "A" and "B" with A False the result is False but B is
            ' still evaluated.
            boolIsConditionTrue = boolIsConditionTrue And SwExpression.Evaluate(strCondition, evalParams).CastTo(SwVariantType.vtBoolean, "", -1, -1).ValBoolean
        Next

        Me.IsConditionTrue = boolIsConditionTrue
        Return boolIsConditionTrue
    End Function

    ''' <summary>
    ''' Looks up the first matching parts row and fills blank fields from it; returns an error
    ''' message, or an empty string when the query succeeds whether or not a row was found.
    ''' </summary>
    Public Function UpdatePartInfoFromDatabase(ByVal cmdParts As SwDbCommand) As String
        Dim strError As String = String.Empty
        Dim strSql As String
        ' With a manufacturer ID the match needs both ID and part number; without one, the first
        ' row with that part number wins even if several manufacturers share it.
        If MfgID <> String.Empty Then
            strSql = "SELECT TOP 1 * FROM qryParts WHERE MfgID = " & SwString.StrSql(MfgID) & " AND MfgPartNumber = " & SwString.StrSql(MfgPartNumber)
        Else
            strSql = "SELECT TOP 1 * FROM qryParts WHERE MfgPartNumber = " & SwString.StrSql(MfgPartNumber)
        End If

        Dim drParts As System.Data.DataRow = cmdParts.ExecuteDataRow(strSql, "Parts", strError)
        ' A query error is wrapped together with the SQL text, and no fields are changed.
        If strError <> String.Empty Then
            strError = SwString.StrSqlErrorMsg("Error looking up part '" & MfgPartNumber & "'", strError, strSql)
        ElseIf drParts IsNot Nothing Then
            ' Fill in fields that are empty from the database...
            MfgID = SwDataRow.GetStringValue(drParts, "MfgID", "", "")
            ' MfgID above is replaced by the row's value unconditionally, whereas the other fields
            ' change only when blank.
            If DescriptionShort = String.Empty Then DescriptionShort = SwDataRow.GetStringValue(drParts, "DescriptionShort", "", "")
            ' Zero counts as blank, so a list price of 0 from the sheet is replaced by the
            ' database price, e.g. 12.5, while a sheet price of 3 stays 3.
            If MfgListPrice = 0 Then MfgListPrice = SwDataRow.GetDoubleValue(drParts, "MfgListPrice", 0, 0) ' Default to 0 if not found.
            If PdfSubmittal = String.Empty Then PdfSubmittal = SwDataRow.GetStringValue(drParts, "PdfSubmittal", "", "")
        End If

        Return strError
    End Function

    ''' <summary>
    ''' Getter joins the alternatives' part numbers with semicolons, e.g. items "P1" and "P2" give
    ''' "P1;P2", and an empty list gives an empty string.
    ''' </summary>
    Public Property AlternativePartNumbers() As String
        Get
            Dim strAlternativePartNumbers As String = String.Empty
            For Each item As VeltaLiaPrometheusPartListItem In Alternatives
                If strAlternativePartNumbers.Length > 0 Then strAlternativePartNumbers += ";"
                strAlternativePartNumbers += item.MfgPartNumber
            Next

            Return strAlternativePartNumbers
        End Get
        Set(ByVal Value As String)
            ' Do nothing, goes right through to AlternativeParts collection (PrometheusPartList)
        End Set
    End Property

#End Region '---------- Constructors --------------------------------------------------------------------------

End Class

''' <summary>
''' Ordered collection of part items with lookup helpers plus loading from XML or Excel and output
''' as XML, an Excel report or an embedded Word picture.
''' </summary>
Public Class VeltaLiaPrometheusPartList : Inherits List(Of VeltaLiaPrometheusPartListItem)
#Region "---------- Accessors --------------------------------------------------------------------------------"

    ''' <summary>
    ''' Linear scan that returns the first match, or Nothing; IDs are unique only within the current
    ''' process run.
    ''' </summary>
    Public Function FindByPartListItemID(ByVal intPartListItemID As Integer) As VeltaLiaPrometheusPartListItem
        For Each item As VeltaLiaPrometheusPartListItem In Me
            If item.PartListItemID = intPartListItemID Then Return item
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Exact, case-sensitive comparison; with duplicate part numbers only the first is returned,
    ''' and Nothing when none match.
    ''' </summary>
    Public Function FindByMfgPartNumber(ByVal strMfgPartNumber As String) As VeltaLiaPrometheusPartListItem
        For Each item As VeltaLiaPrometheusPartListItem In Me
            If item.MfgPartNumber = strMfgPartNumber Then Return item
        Next

        Return Nothing
    End Function

#End Region '---------- Accessors -----------------------------------------------------------------------------

#Region "---------- Constructors -----------------------------------------------------------------------------"

    ''' <summary>
    ''' Returns an empty list when the file cannot be loaded, with strError left for the caller to
    ''' inspect.
    ''' </summary>
    Public Shared Function FromXml(ByVal strXmlDocumentName As String, ByRef strError As String) As VeltaLiaPrometheusPartList
        Dim partList As New VeltaLiaPrometheusPartList()

        Dim xmlDoc As System.Xml.XmlDocument = SwXml.Load(strXmlDocumentName, strError)
        If xmlDoc Is Nothing Then
            Return partList
        End If

        ' Reads the first child of the document element, matching the
        ' PrometheusPartListDocument/PrometheusPartList layout written by the file-saving ToXml.
        Return VeltaLiaPrometheusPartList.FromXml(SwXml.GetFirstChildElement(xmlDoc.DocumentElement))
    End Function

    ''' <summary>
    ''' Only children named PrometheusPartListItem become items; other element names are skipped.
    ''' </summary>
    Public Shared Function FromXml(ByVal xmlPartListRoot As System.Xml.XmlElement) As VeltaLiaPrometheusPartList
        Dim partList As New VeltaLiaPrometheusPartList()

        Dim xmlNode As System.Xml.XmlElement
        For Each xmlNode In xmlPartListRoot.ChildNodes
            If xmlNode.Name = "PrometheusPartListItem" Then
                Dim item As VeltaLiaPrometheusPartListItem = VeltaLiaPrometheusPartListItem.FromXml(xmlNode)
                If item IsNot Nothing Then partList.Add(item)
            End If
        Next

        Return partList
    End Function

    ''' <summary>
    ''' Wraps the list in a PrometheusPartListDocument root; the file is saved only when a path is
    ''' given, and the document is returned either way.
    ''' </summary>
    Public Function ToXml(ByVal strSaveFileAs As String, ByRef strError As String) As System.Xml.XmlDocument
        Dim xmlDoc As New System.Xml.XmlDocument
        Dim xmlRoot As System.Xml.XmlElement = xmlDoc.CreateElement("PrometheusPartListDocument")
        xmlDoc.AppendChild(xmlRoot)

        Dim xmlPartList As System.Xml.XmlElement = ToXml(xmlDoc, "PrometheusPartList")
        If xmlPartList IsNot Nothing Then xmlRoot.AppendChild(xmlPartList)

        If strSaveFileAs <> String.Empty Then strError = SwXml.Save(xmlDoc, strSaveFileAs)

        Return xmlDoc
    End Function

    ''' <summary>
    ''' The node name lets the same method write a top-level list or an item's Alternatives child.
    ''' </summary>
    Public Function ToXml(ByVal xmlDoc As System.Xml.XmlDocument, Optional ByVal strNodeName As String = "PrometheusPartList") As System.Xml.XmlElement
        Dim xmlNode As System.Xml.XmlElement = xmlDoc.CreateElement(strNodeName)

        For Each item As VeltaLiaPrometheusPartListItem In Me
            xmlNode.AppendChild(item.ToXml(xmlDoc))
        Next

        Return xmlNode
    End Function

    ''' <summary>
    ''' Opens the system data workbook, delegates to the workbook overload, then quits Excel; the
    ''' result is Nothing when the workbook cannot be opened.
    ''' </summary>
    Public Shared Function LoadFromExcel(ByVal frm As VeltaLiaFormPrometheus, ByRef strError As String) As VeltaLiaPrometheusPartList
        Dim partList As VeltaLiaPrometheusPartList = Nothing

        Dim xlBook As Microsoft.Office.Interop.Excel.Workbook _
             = Aldenor.Office.SwExcel.Application.OpenWorkbook(frm.SystemDataXlsFile, True, strError)
        If xlBook Is Nothing Then
        Else
            partList = LoadFromExcel(frm, xlBook, strError)
        End If
        ' Quitting here and then killing dead instances keeps no Excel process alive after
        ' loading, whether or not parsing succeeded.
        If xlBook IsNot Nothing Then
            xlBook.Application.Quit()
            xlBook = Nothing
        End If
        Aldenor.Office.SwExcel.Application.KillAllDeadInstances()

        Return partList
    End Function

    ''' <summary>
    ''' Builds items from the "Part List" sheet between the preprocessed row bounds; errors return
    ''' what has been built so far, with strError set.
    ''' </summary>
    Public Shared Function LoadFromExcel(ByVal frm As VeltaLiaFormPrometheus _
       , ByVal xlBook As Microsoft.Office.Interop.Excel.Workbook _
       , ByRef strError As String _
    ) As VeltaLiaPrometheusPartList
        Dim partList As New VeltaLiaPrometheusPartList()
        Dim item As VeltaLiaPrometheusPartListItem
        Dim strConditionColumnValue As String
        Dim strAlternativePartNumbers As String
        Dim strPartFindPropertyValues As String

        Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet = Aldenor.Office.SwExcel.Workbook.GetWorksheetByName(xlBook, "Part List")
        ' A missing sheet returns an empty list without setting strError.
        If xlSheet Is Nothing Then Return partList

        Dim spreadsheetParams As VeltaLiaPrometheusSpreadsheet.SpreadsheetParameters _
           = VeltaLiaPrometheusSpreadsheet.PreProcessSpreadsheet(xlSheet, strError)
        If strError <> String.Empty Then Return partList

        ' The database is opened once for the whole sheet and shared by every lookup, including
        ' those for alternatives.
        Dim dbCon As New Aldenor.Data.SwDbConnection(frm.PartsDatabaseFile)
        Dim cmdParts As SwDbCommand = dbCon.Open(strError)
        If strError <> String.Empty Then
            strError = "Unable to open parts database: " & strError
            dbCon.Close()
            Return partList
        End If

        ' The first condition column decides whether a row is used at all; PreProcessSpreadsheet
        ' must report at least one condition column.
        Dim intConditionsColumn As Integer = spreadsheetParams.ConditionColumns(0)
        Dim arrPartNumbers As String()
        Dim i As Integer


        ' Rows after RowTop up to RowBottom inclusive are read.
        For i = spreadsheetParams.RowTop + 1 To spreadsheetParams.RowBottom
            Dim strMfgPartNumber As String = spreadsheetParams.ReadCellValue(xlSheet, i, "Parts.MfgPartNumber").Trim
            strConditionColumnValue = SwExcel.Cell.GetCellStringValue(xlSheet, i, intConditionsColumn).Trim
            Dim strBomTag As String = spreadsheetParams.ReadCellValue(xlSheet, i, "Parts.BomTag").Trim
            ' A row is used when it has a part number or a BOM tag and its first condition is
            ' neither blank nor "false" in any case; "FALSE" skips the row, while "Zone > 2" keeps
            ' it.
            If (strMfgPartNumber <> String.Empty Or strBomTag <> String.Empty) _
               AndAlso strConditionColumnValue <> String.Empty _
                     AndAlso strConditionColumnValue.ToLower <> "false" Then

                ' Items from the sheet are marked AutoSelected and shown on the BOM.
                item = New VeltaLiaPrometheusPartListItem
                item.PartSource = VeltaLiaPrometheusPartListItem.PartSourceTypes.AutoSelected
                item.ShowOnBom = True

                item.MfgPartNumber = strMfgPartNumber
                item.MfgID = spreadsheetParams.ReadCellValue(xlSheet, i, "Parts.MfgID").Trim
                item.BomTag = strBomTag
                item.Device = spreadsheetParams.ReadCellValue(xlSheet, i, "Device").Trim
                item.DescriptionShort = spreadsheetParams.ReadCellValue(xlSheet, i, "Parts.DescriptionShort").Trim
                item.PdfSubmittal = spreadsheetParams.ReadCellValue(xlSheet, i, "Parts.PdfSubmittal").Trim

                ' Cells that do not parse as numbers give 0, which later lets the database lookup
                ' fill the price.
                item.MfgListPrice = SwDouble.Parse(spreadsheetParams.ReadCellValue(xlSheet, i, "Parts.MfgListPrice"), 0)
                item.Qty = SwDouble.Parse(spreadsheetParams.ReadCellValue(xlSheet, i, "Qty"), 0)

                item.Conditions.Add(strConditionColumnValue)

                Dim intConditionsColumnIndex As Integer
                ' Further condition columns add their text only when non-empty, so a row can carry
                ' one or more conditions.
                For intConditionsColumnIndex = 1 To spreadsheetParams.ConditionColumns.Count - 1
                    strConditionColumnValue = SwExcel.Cell.GetCellStringValue(xlSheet, i, spreadsheetParams.ConditionColumns(intConditionsColumnIndex)).Trim
                    If strConditionColumnValue <> String.Empty Then item.Conditions.Add(strConditionColumnValue)
                Next

                ' An unparsable or empty class cell falls back to 0, which is
                ' PartClassTypes.Unknown.
                item.PartClass = CType(SwEnum.Parse(GetType(VeltaLiaPrometheusPartListItem.PartClassTypes), spreadsheetParams.ReadCellValue(xlSheet, i, "PartClass"), 0), VeltaLiaPrometheusPartListItem.PartClassTypes)

                ' The lookup runs after the sheet values are read, so sheet values win and the
                ' database only fills blanks. strError keeps the first lookup error from any row.
                Dim strLookupError As String = item.UpdatePartInfoFromDatabase(cmdParts)
                If strError = String.Empty Then strError = strLookupError

                strAlternativePartNumbers = spreadsheetParams.ReadCellValue(xlSheet, i, "AlternativePartNumbers").Trim
                ' The item's own clone is added first, so "A;B" yields three alternatives: the
                ' original part, A and B.
                If strAlternativePartNumbers <> String.Empty Then
                    item.Alternatives.Add(item.CloneForAlternativePartList())

                    arrPartNumbers = strAlternativePartNumbers.Split(";"c)
                    For Each strAlternativePartNumber As String In arrPartNumbers
                        Dim itemAlternative As VeltaLiaPrometheusPartListItem
                        itemAlternative = New VeltaLiaPrometheusPartListItem
                        itemAlternative.PartSource = VeltaLiaPrometheusPartListItem.PartSourceTypes.AutoSelected
                        itemAlternative.MfgPartNumber = strAlternativePartNumber.Trim
                        itemAlternative.Device = item.Device
                        itemAlternative.BomTag = item.BomTag
                        itemAlternative.Qty = item.Qty
                        ' The lookup result is not kept here, so only errors from main items reach
                        ' strError.
                        itemAlternative.UpdatePartInfoFromDatabase(cmdParts)
                        item.Alternatives.Add(itemAlternative)
                    Next
                End If

                strPartFindPropertyValues = spreadsheetParams.ReadCellValue(xlSheet, i, "PartFindPropertyValues").Trim
                If strPartFindPropertyValues <> String.Empty Then
                    ' The cell holds name=value pairs separated by semicolons, e.g.
                    ' "Size=2;Type=NC".
                    item.PartFindPropertyValues = SwParameterCollection.FromString(strPartFindPropertyValues, ";", "=")
                End If

                partList.Add(item)
            End If
        Next

        ' Reached only after the database was opened successfully, since the earlier failure path
        ' closes it itself.
        If Not dbCon Is Nothing Then dbCon.Close()

        Return partList
    End Function

    ''' <summary>
    ''' Runs the part list report template over the rows whose ShowOnBom is True and returns the
    ''' open workbook.
    ''' </summary>
    Public Shared Function GeneratePartListReport(ByVal frm As VeltaLiaFormPrometheus _
       , ByVal dtParts As System.Data.DataTable _
       , ByVal boolShowExcel As Boolean _
    ) As Microsoft.Office.Interop.Excel.Workbook
        Dim strError As String = String.Empty
        Dim strTemplate As String = frm.ResourcesPath & "General.Part List.Report Template.xls"
        ' TypicalOf comes from the form's symbol values and is floored at 1, so 0 or -3 both
        ' become 1 in the report.
        Dim intTypicalOf As Integer = Math.Max(frm.GetSymbolValues()("TypicalOf").CastTo(SwVariantType.vtInteger, "", -1, -1).ValInteger, 1)
        ' The filter assumes dtParts has a Boolean ShowOnBom column.
        Dim dvPartsItems As New DataView(dtParts, "ShowOnBom = True", "", DataViewRowState.CurrentRows)
        Dim report As New Aldenor.Office.DseReports.DseReport(strTemplate, dvPartsItems)
        report.DataExtraValues.Add("TypicalOf", intTypicalOf.ToString())

        ' Starts with no flags; PreviewInExcel is added only when the caller wants Excel shown.
        Dim partListReportFlags As Aldenor.Office.DseReports.DseReportFlags = CType(0, Aldenor.Office.DseReports.DseReportFlags)
        If boolShowExcel Then partListReportFlags = partListReportFlags Or Aldenor.Office.DseReports.DseReportFlags.PreviewInExcel

        Dim xlBook As Microsoft.Office.Interop.Excel.Workbook = report.RunReport(partListReportFlags)
        ' When no preview is wanted, Excel is hidden but left running, so the caller owns the
        ' returned workbook.
        If boolShowExcel = False Then xlBook.Application.Visible = False
        Aldenor.Office.SwExcel.Application.KillAllDeadInstances()

        If strError <> String.Empty Then
            MessageBox.Show(strError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return Nothing
        End If

        Return xlBook
    End Function

    ''' <summary>
    ''' Renders the part list through Excel and pastes it as a metafile picture in place of a
    ''' placeholder paragraph in the Word document; returns True when strError ends up empty.
    ''' </summary>
    Public Shared Function GenerateEmbeddedPartList(ByVal frm As VeltaLiaFormPrometheus _
       , ByVal wordDoc As Microsoft.Office.Interop.Word.Document _
       , ByVal strPlaceHolderTag As String _
       , ByVal dtParts As System.Data.DataTable _
       , ByRef strError As String _
    ) As Boolean
        frm.StatusText = "Generating Embedded Part List..."

        ' Always requests the Excel preview, since the used range is selected and copied through
        ' the running application.
        Dim xlBook As Microsoft.Office.Interop.Excel.Workbook = _
              GeneratePartListReport(frm, dtParts, True)
        ' A non-empty strError passed in by the caller also counts as failure here.
        If xlBook Is Nothing OrElse strError <> String.Empty Then
            strError = "Unable to generate Part List Report: " & strError
            GoTo Quits
        End If
        Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet = Aldenor.Office.SwExcel.Workbook.GetActiveWorksheet(xlBook)
        ' Gridlines are turned off before copying so they do not show in the pasted picture.
        xlSheet.PageSetup.PrintGridlines = False
        xlSheet.UsedRange.Select()
        Aldenor.Office.SwExcel.Worksheet.GetSelection(xlSheet).Copy()

        Dim placeHolderTag As Microsoft.Office.Interop.Word.Paragraph _
            = VeltaLiaPrometheusDocument.FindPlaceHolderTag(wordDoc, strPlaceHolderTag, strError)
        If placeHolderTag Is Nothing Then
            strError = "Unable to find placeholder tag '" & strPlaceHolderTag & "' in destination document"
            GoTo Quits
        End If
        ' Inserts an empty paragraph after the tag, so the picture pasted over the tag stays apart
        ' from the text that follows.
        placeHolderTag.Range.InsertParagraphAfter()

        ' Selecting the tag's range makes the paste replace the tag text with the picture.
        placeHolderTag.Range.Select()
        ' Pasting as an inline metafile embeds a static picture that keeps no link to the
        ' workbook.
        wordDoc.Application.Selection.PasteSpecial(, , Microsoft.Office.Interop.Word.WdOLEPlacement.wdInLine, , Microsoft.Office.Interop.Word.WdPasteDataType.wdPasteMetafilePicture)

        ' DisplayAlerts is turned off so Quit does not stop on a save prompt; any error while
        ' quitting is ignored.
        Try
            xlBook.Application.DisplayAlerts = False
            xlBook.Application.Quit()
        Catch ex As Exception
        End Try
' Every path, including early failures, ends here to clear leftover Excel processes and the status
' text.
Quits:
        Aldenor.Office.SwExcel.Application.KillAllDeadInstances()

        frm.StatusText = String.Empty
        Return strError = String.Empty
    End Function

#End Region '--------- Constructors ---------------------------------------------------------------------------
End Class

''' <summary>
''' Plain holder of an ID, part name, part number and a list of point names; the class has no
''' behaviour of its own.
''' </summary>
Public Class VeltaLiaPrometheusSLinkInfo
#Region "---------- Delcarations and Accessors ---------------------------------------------------------------"
#Region " Auto-Generated Properties"
    Private mvarSLinkID As Integer
    Public Overridable Property SLinkID() As Integer
        Get
            Return mvarSLinkID
        End Get
        Set(ByVal Value As Integer)
            mvarSLinkID = Value
        End Set
    End Property

    Private mvarPartName As String
    Public Overridable Property PartName() As String
        Get
            Return mvarPartName
        End Get
        Set(ByVal Value As String)
            mvarPartName = Value
        End Set
    End Property

    Private mvarPartNumber As String
    Public Overridable Property PartNumber() As String
        Get
            Return mvarPartNumber
        End Get
        Set(ByVal Value As String)
            mvarPartNumber = Value
        End Set
    End Property

    Private mvarPointNames As List(Of PointName)
    Public Overridable Property PointNames() As List(Of PointName)
        Get
            Return mvarPointNames
        End Get
        Set(ByVal Value As List(Of PointName))
            mvarPointNames = Value
        End Set
    End Property

#End Region ' Auto-Generated Properties
#End Region ' --------- Delcarations and Accessors

#Region "---------- Constructors -----------------------------------------------------------------------------"
    ''' <summary>
    ''' Starts with an empty list so that PointNames is not Nothing until a caller assigns Nothing.
    ''' </summary>
    Sub New()
        PointNames = New List(Of PointName)
    End Sub
#End Region ' --------- Constructors

End Class
End Namespace
