' Drives a bill-of-materials dialog for a Visio BOM shape. It restores the dialog's choices from a
' custom property cell on the shape, writes them back in a backtick-separated form before each
' run, and turns them into a SQL query over the project database. The query result is held in form
' fields and read row by row by BomGetLine, which merges adjacent rows for the same part within a
' group, compresses consecutive tag indexes into ranges and flags group breaks.
' GenerateBomReportLines consumes those merged lines and either builds tab-separated text that
' btnRun_Click writes into the shape or, when given a DseReport, pastes and fills template
' sections of that report. BomGetLineInit must run on a fresh table before GenerateBomReportLines,
' because the read position, previous group keys and item counter live in shared fields.
Imports System.Text
Imports Visio = Microsoft.Office.Interop.Visio
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Types.SwString
Imports Aldenor.Windows.Forms.SwComboBox
Imports Aldenor.Types.SwDouble
Imports Aldenor.Types.SwInteger
Imports Aldenor.Types.SwBoolean
Imports Aldenor.Data.SwDataRow
Imports Aldenor.Office.DseReports

':Class:	frmBillOfMaterials
Public Class frmBillOfMaterials
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Wrapped Visio shape whose cells hold the saved settings and whose text receives the
    ''' generated BOM. When it is Nothing the dialog works without a drawing, and the query reads a
    ''' different view with no file, page or system filter.
    ''' </summary>
    Private mshpBomShape As DsShape
    Private mdsGlobals As DsGlobals

    ''' <summary>
    ''' Query result read by BomGetLine. mintBomPartsRow is the index of the next unread row; it
    ''' only moves forward until BomGetLineInit resets it.
    ''' </summary>
    Private mdtBomParts As DataTable
    Private mintBomPartsRow As Integer
    Private mintMaxBomWidth As Integer
    ''' <summary>
    ''' Group keys of the previous row, compared with each new row to detect breaks. The starting
    ''' value differs from ordinary keys, so the first row normally opens both heading levels.
    ''' </summary>
    Private mstrLevel1Key As String = "``"
    Private mstrLevel2Key As String = "``"

    ''' <summary>
    ''' Non-Nothing only during a report run. Every Append routine checks it to choose between
    ''' building shape text and pasting template sections.
    ''' </summary>
    Private mdseReport As DseReport
    Private mintOutputRowDest As Integer
    ''' <summary>
    ''' Running number given to each detail section pasted into a report, reset by BomGetLineInit.
    ''' </summary>
    Private mintItemNumber As Integer

    ''' <summary>
    ''' SaveParametersToBom3 stores the numeric values of these members in the shape cell, so
    ''' reordering or inserting members changes how existing drawings load.
    ''' </summary>
    Public Enum GroupByValues
        None
        System
        Trade
        SystemTrade
        SubSystem
        SubSystemTrade
    End Enum

    Public Property BomShape() As DsShape
        Get
            Return mshpBomShape
        End Get
        Set(ByVal Value As DsShape)
            mshpBomShape = Value
        End Set
    End Property

    Public Property DsGlobals() As DsGlobals
        Get
            Return mdsGlobals
        End Get
        Set(ByVal Value As DsGlobals)
            mdsGlobals = Value
        End Set
    End Property

    ''' <summary>
    ''' Overload for use without a drawing. BomShape stays unset, the page-scope options are hidden,
    ''' and the group-by box moves up into their place.
    ''' </summary>
    Public Function Initialize(ByVal dsGlobals As DsGlobals) As String
        ':Function:	Initialize
        ':Purpose:	Initialize the Bill of Materials dialog 

        Initialize = String.Empty
        Me.DsGlobals = dsGlobals

        grpPages.Visible = False
        grpGroupBy.Top = grpPages.Top
        btnRun.Text = "Run Report"
        btnCancel.Text = "Cancel"

    End Function

    Public Function Initialize(ByVal shpBomShape As Visio.Shape, ByVal dsGlobals As DsGlobals) As String
        ':Function:	Initialize
        ':Purpose:	Initialize the Bill of Materials dialog 

        Dim strErrorMsg As String = String.Empty
        Initialize = String.Empty

        ' Without a shape there is nothing to load from, so the dialog keeps its designed state
        ' and an empty message is returned.
        If shpBomShape Is Nothing Then
            Exit Function
        End If

        Me.BomShape = New DsShape(shpBomShape)
        Me.DsGlobals = dsGlobals

        Dim dtSystems As DataTable = Nothing

        Dim drSystem As DataRow
        cbxSystem.Items.Clear()
        ' Index 0 is the no-filter entry; GenerateSqlQuery adds a system filter only when a later
        ' index is selected.
        cbxSystem.Items.Add("All Systems")

        ' A failure here does not stop loading. The combo keeps only the first entry, the saved
        ' settings are still applied, and strErrorMsg is returned to the caller at the end.
        dtSystems = DsVisioDrawing.GetSystemList(shpBomShape.Document, strErrorMsg)
        If dtSystems IsNot Nothing Then
            For Each drSystem In dtSystems.Rows
                cbxSystem.Items.Add(GetStringValue(drSystem, "strSystem"))
            Next
        End If

        ' The newer Bom3 cell wins when both cells exist, and the legacy BOM1 cell is read only
        ' when Bom3 is absent. Neither cell is written until a run.
        If BomShape.CellExists("Prop.Bom3") Then
            LoadParametersFromBom3()

        ElseIf BomShape.CellExists("Prop.BOM1") Then
            LoadParametersFromBom1()

        End If

        Return strErrorMsg

    End Function

    Public Property GroupBy() As GroupByValues
        Get

            ' Reads whichever radio button is on; if none is checked, the result falls back to
            ' None.
            If optGroupByNone.Checked Then
                Return GroupByValues.None
            ElseIf optGroupBySystem.Checked Then
                Return GroupByValues.System
            ElseIf optGroupByTrade.Checked Then
                Return GroupByValues.Trade
            ElseIf optGroupBySystemTrade.Checked Then
                Return GroupByValues.SystemTrade
            ElseIf optGroupBySubSustem.Checked Then
                Return GroupByValues.SubSystem
            ElseIf optGroupBySubSystemTrade.Checked Then
                Return GroupByValues.SubSystemTrade
            Else
                Return GroupByValues.None
            End If

        End Get
        Set(ByVal Value As GroupByValues)

            ' Values outside the enum, such as a bad number read from the cell, also select None
            ' through Case Else.
            Select Case Value
                Case GroupByValues.None
                    optGroupByNone.Checked = True
                Case GroupByValues.System
                    optGroupBySystem.Checked = True
                Case GroupByValues.Trade
                    optGroupByTrade.Checked = True
                Case GroupByValues.SystemTrade
                    optGroupBySystemTrade.Checked = True
                Case GroupByValues.SubSystem
                    optGroupBySubSustem.Checked = True
                Case GroupByValues.SubSystemTrade
                    optGroupBySubSystemTrade.Checked = True
                Case Else
                    optGroupByNone.Checked = True
            End Select

        End Set
    End Property

    Public Sub LoadParametersFromBom1()
        ':Function:	LoadParametersFromBom1
        ':Purpose:	Loads from the legacy Bom1 cell.

        If BomShape Is Nothing Then
            Exit Sub
        End If

        ' The legacy layout is a comma-separated list of ten fields in fixed order. Successive
        ' StrStripValue calls on the same string read them one after another, so the sequence
        ' below must not change.
        Dim cellValue As String = BomShape.GetCellStringValue("Prop.BOM1")

        Dim intMaxBomWidth As Integer = 0
        Dim boolPagesThisPageOnly As Boolean = False
        Dim boolIncludePartsWithShowOnBomYes As Boolean = True
        Dim boolCombineAccessories As Boolean = True
        Dim boolVendor As Boolean = False
        Dim boolCombinePartNumber As Boolean = False
        Dim boolCombineMfg As Boolean = False
        Dim boolGroupByTrade As Boolean = True
        Dim boolSystem As Boolean = False
        Dim boolMasterTrade As Boolean = True
        Dim strSystem As String = "All Systems"

        ' A conversion error stops parsing at that field, because the Catch is empty. Fields
        ' already read keep their parsed values, and the rest keep the defaults declared above.
        Try
            'System Entries
            intMaxBomWidth = SwInteger.Parse(StrStripValue(cellValue, ","), 0)
            boolPagesThisPageOnly = CBool(StrStripValue(cellValue, ","))
            boolIncludePartsWithShowOnBomYes = CBool(StrStripValue(cellValue, ","))
            boolCombineAccessories = CBool(StrStripValue(cellValue, ","))
            'Column Selections
            boolVendor = CBool(StrStripValue(cellValue, ","))
            boolCombinePartNumber = CBool(StrStripValue(cellValue, ","))
            boolCombineMfg = CBool(StrStripValue(cellValue, ","))
            'Group By
            boolGroupByTrade = CBool(StrStripValue(cellValue, ","))
            boolSystem = CBool(StrStripValue(cellValue, ","))
            boolMasterTrade = CBool(StrStripValue(cellValue, ","))
            strSystem = StrStripValue(cellValue, ",")
        Catch
        End Try

        ' Both page-scope options are set from one flag, so exactly one of the pair ends up
        ' checked.
        optPagesThisPageOnly.Checked = boolPagesThisPageOnly
        optPagesAllPages.Checked = Not boolPagesThisPageOnly

        SetText(cbxSystem, strSystem)

        ' The two legacy flags map onto four group-by choices; for example, GroupByTrade True with
        ' MasterTrade False selects System. Legacy settings never select either SubSystem option.
        If boolGroupByTrade Then
            If boolMasterTrade Then
                optGroupBySystemTrade.Checked = True
            Else
                optGroupBySystem.Checked = True
            End If
        Else
            If boolMasterTrade Then
                optGroupByTrade.Checked = True
            Else
                optGroupByNone.Checked = True
            End If
        End If

        optShowManufacturer.Checked = boolVendor
        optShowVendor.Checked = Not boolVendor

        chkOverrideShowOnBomForParts.Checked = boolCombinePartNumber
        chkOverrideShowOnBomForAccessories.Checked = boolCombineMfg

    End Sub

    Public Function SaveParametersToBom3() As String
        ':Function:	SaveParametersToBom3
        ':Purpose:	Saves the Bom dialog settings to the Prop.Bom3 cell.

        If BomShape Is Nothing Then
            Return String.Empty
        End If

        Dim strSystemSettings As String
        ' Writes seven backtick-separated fields in the exact order LoadParametersFromBom3 reads
        ' them. The group-by is stored as its enum number, so SystemTrade is written as 3.
        strSystemSettings = optPagesThisPageOnly.Checked.ToString & "`" & _
                            cbxSystem.Text & "`" & _
                            CInt(GroupBy).ToString & "`" & _
                            optShowVendor.Checked.ToString & "`" & _
                            chkOverrideShowOnBomForParts.Checked.ToString & "`" & _
                            chkOverrideShowOnBomForAccessories.Checked.ToString & "`" & _
                            chkShowBomTag.Checked.ToString

        BomShape.SetCellStringValue("Prop.Bom3", strSystemSettings)

        Return String.Empty

    End Function

    Public Function LoadParametersFromBom3() As String
        ':Function:	LoadParametersFromBom3
        ':Purpose:	Loads from the Prop.BOM3 cell.

        If BomShape Is Nothing Then
            Return String.Empty
        End If

        Dim strSystemSettings As String

        strSystemSettings = BomShape.GetCellStringValue("Prop.Bom3")
        ' Fields are taken off the front of the string in the order SaveParametersToBom3 wrote
        ' them, so the two methods must change together.
        Dim boolPagesThisPageOnly As Boolean = SwBoolean.Parse(StrStripValue(strSystemSettings, "`"))
        Dim strSystem As String = StrStripValue(strSystemSettings, "`")
        Dim intGroupBy As Integer = SwInteger.Parse(StrStripValue(strSystemSettings, "`"), 0)
        Dim boolVendor As Boolean = SwBoolean.Parse(StrStripValue(strSystemSettings, "`"))
        Dim boolIncludePartsWithShowOnBomYes As Boolean = SwBoolean.Parse(StrStripValue(strSystemSettings, "`"))
        Dim boolCombineAccessories As Boolean = SwBoolean.Parse(StrStripValue(strSystemSettings, "`"))
        Dim boolShowBomTag As Boolean = SwBoolean.Parse(StrStripValue(strSystemSettings, "`"))

        optPagesThisPageOnly.Checked = boolPagesThisPageOnly
        optPagesAllPages.Checked = Not boolPagesThisPageOnly

        SetText(cbxSystem, strSystem)

        ' Goes through the GroupBy setter, so an out-of-range stored number ends up as None.
        Me.GroupBy = DirectCast(intGroupBy, GroupByValues)

        optShowVendor.Checked = boolVendor
        optShowManufacturer.Checked = Not boolVendor

        chkOverrideShowOnBomForParts.Checked = boolIncludePartsWithShowOnBomYes
        chkOverrideShowOnBomForAccessories.Checked = boolCombineAccessories
        chkShowBomTag.Checked = boolShowBomTag

        Return String.Empty

    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Cancel only hides the form. The shape text and the saved cell stay untouched, since
        ' settings are written only by a run.
        DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Builds the SELECT from the current dialog state; intVsdFileID is used only when a BomShape
    ''' is set.
    ''' </summary>
    Private Function GenerateSqlQuery(ByVal intVsdFileID As Integer) As String
        ':Function:		GenerateSqlQuery
        ':Purpose:		Creates the SQL Query for the Bom.

        Dim boolIncludeShowOnBomFieldEqTrue As Boolean = chkOverrideShowOnBomForParts.Checked AndAlso _
                                                         chkOverrideShowOnBomForAccessories.Checked

        Dim strQuery As String
        Dim strVsdPartsView As String
        Dim strWhereClause As String
        strWhereClause = " WHERE "
        ' With both override boxes on, ShowOnBom is ignored and every row except subtype 7 is
        ' kept. With one box on, rows whose subtype is in that box's list pass even when ShowOnBom
        ' is False. With neither box on, only ShowOnBom rows pass.
        If boolIncludeShowOnBomFieldEqTrue Then
            strWhereClause = strWhereClause & "DsShapeSubType <> 7"
        Else
            If chkOverrideShowOnBomForParts.Checked Then
                strWhereClause = strWhereClause & "(ShowOnBom = True OR DsShapeSubType = 1 OR DsShapeSubType = 4 OR DsShapeSubType = 5)"
            Else
                If chkOverrideShowOnBomForAccessories.Checked Then
                    strWhereClause = strWhereClause & "(ShowOnBom = True OR DsShapeSubType = 2 OR DsShapeSubType = 3 OR DsShapeSubType = 6)"
                Else
                    strWhereClause = strWhereClause & "ShowOnBom = True"
                End If
            End If

        End If

        ' Rows with zero or negative extended quantity are always dropped, whatever the override
        ' choices.
        strWhereClause = strWhereClause & " AND QuantityExtended > 0"

        If BomShape Is Nothing Then
            strVsdPartsView = "FROM qryVsdPartsForDsre "

        Else
            strVsdPartsView = "FROM qryVsdParts "
            strWhereClause &= " AND VsdFileID = " & intVsdFileID.ToString

            ' Page scope uses the ID of the page that contains the BOM shape, the same page
            ' btnRun_Click passes to the scan.
            If optPagesThisPageOnly.Checked Then strWhereClause &= " AND VisioPageID = " & CType(BomShape.Shape, Visio.IVShape).ContainingPage.ID.ToString
            If cbxSystem.SelectedIndex > 0 Then strWhereClause &= " AND SystemFullName = " & StrSql(cbxSystem.Text)
        End If

        Dim strOrderByClause As String = " ORDER BY"
        Dim strGroupLevel1 As String = String.Empty
        Dim strGroupLevel2 As String = String.Empty
        ' Group columns lead the ORDER BY so that rows sharing a group key are adjacent, because
        ' BomGetLine detects breaks only by comparing a row with the previous one. The same
        ' expressions become GroupLevel1Key and GroupLevel2Key; SystemTrade, for example, gives
        ' level 1 System and level 2 System:Trade, so a trade change inside one system is only a
        ' level-2 break.
        Select Case GroupBy
            Case DesignerSuite.frmBillOfMaterials.GroupByValues.None
                ' Constant empty keys mean that only the first row can start a group.
                strGroupLevel1 = "''"
                strGroupLevel2 = "''"

            Case DesignerSuite.frmBillOfMaterials.GroupByValues.System
                strOrderByClause = strOrderByClause & " System,"
                strGroupLevel1 = "System"
                strGroupLevel2 = "System"

            Case DesignerSuite.frmBillOfMaterials.GroupByValues.Trade
                strOrderByClause = strOrderByClause & " Trade,"
                strGroupLevel1 = "Trade"
                strGroupLevel2 = "Trade"

            Case DesignerSuite.frmBillOfMaterials.GroupByValues.SystemTrade
                strOrderByClause = strOrderByClause & " System, Trade,"
                strGroupLevel1 = "System"
                strGroupLevel2 = "[System] + ':' + [Trade]"

            Case DesignerSuite.frmBillOfMaterials.GroupByValues.SubSystem
                strOrderByClause = strOrderByClause & " SystemFullName,"
                strGroupLevel1 = "SystemFullName"
                strGroupLevel2 = "SystemFullName"

            Case DesignerSuite.frmBillOfMaterials.GroupByValues.SubSystemTrade
                strOrderByClause = strOrderByClause & " SystemFullName, Trade,"
                strGroupLevel1 = "SystemFullName"
                strGroupLevel2 = "[SystemFullName] + ':' + [Trade]"

        End Select

        ' Sorting by prefix, part number and then the numeric value of BomTagIndex keeps
        ' consecutive indexes of one part together, which BomGetLine needs to merge them into
        ' ranges such as 1-3. Val makes 10 sort after 9 rather than after 1.
        If chkShowBomTag.Checked Then
            strOrderByClause = strOrderByClause & " BomTagPrefix, PartNumber, Val(BomTagIndex)"
        Else
            ' With tags hidden, part number leads the sort, so all rows of one part within a group
            ' are adjacent and BomGetLine can total them into one line.
            strOrderByClause = strOrderByClause & " PartNumber, BomTagPrefix, Val(BomTagIndex)"
        End If

        ' The group expressions are selected under fixed aliases, so BomGetLine reads the keys the
        ' same way in every grouping mode.
        strQuery = "SELECT BomTagPrefix, BomTagIndex, System, SystemFullName, Trade, MfgName, VendorName, PartNumber, DescriptionShort, QuantityExtended, " & _
                    strGroupLevel1 & " AS GroupLevel1Key, " & _
                    strGroupLevel2 & " AS GroupLevel2Key " & _
                    strVsdPartsView & _
                    strWhereClause & _
                    strOrderByClause

        Return strQuery
    End Function

    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click
        ':Method:	btnRun_Click()
        ':Purpose:	Generates the report.

        Dim boolDbOpened As Boolean
        Dim intRet As Integer
        Dim dt As DataTable

        Dim strErrorMsg As String = String.Empty
        ' Settings are written to the shape first, so they are kept even if the scan or query
        ' below fails.
        SaveParametersToBom3()

        Me.Cursor = Cursors.WaitCursor
        ' Lets the wait cursor paint before the long scan and query start.
        Application.DoEvents()

        Dim projectDb As New ProjectDb(Me.DsGlobals)
        Dim db As SwDbCommand

        If BomShape IsNot Nothing Then
            Dim projectDbVsdFile As ProjectDbVsdFile = Nothing

            ' Stays -1 unless page scope is chosen. In that case the ID of the page holding the
            ' BOM shape is passed to the scan.
            Dim visioPageId As Integer = -1
            If optPagesThisPageOnly.Checked Then visioPageId = CType(Me.BomShape.Shape, Microsoft.Office.Interop.Visio.IVShape).ContainingPage.ID

            ' We scan the VSD file to make sure we have something to create the BOM with
            strErrorMsg = projectDb.ScanVsdFile(mshpBomShape.Shape.Document, True, _
                                                Nothing, projectDbVsdFile, visioPageId, True)
            ' Errors raised before the database is opened jump to End_Sub and skip DbClose,
            ' because no connection exists yet.
            If strErrorMsg <> "" Then
                GoTo End_Sub
            End If

            ' A scan that returns no file record leaves no FileID for the query's VsdFileID
            ' filter, so the run stops with an explanatory message.
            If projectDbVsdFile Is Nothing Then
                strErrorMsg = "This Visio drawing file is not in a folder that is marked for scanning " & _
                              "system drawing files.  The Bill of Material feature requires that it be " & _
                              "in order to update."
                GoTo End_Sub
            Else
                intRet = projectDbVsdFile.FileID
            End If

            projectDb.UpdateVsdPageScanTimestamp(projectDbVsdFile.FileID, mshpBomShape.Shape.Document.TimeSaved.AddSeconds(1))
        End If

        ' DbOpen reports through boolDbOpened whether it opened the connection, and that flag is
        ' handed back to DbClose at Connection_Cleanup.
        db = projectDb.DbOpen(boolDbOpened, strErrorMsg)

        If strErrorMsg <> "" Then
            GoTo Connection_Cleanup
        End If

        System.Diagnostics.Debug.WriteLine(Now() & " btnRun: Creating BOM Table")

        ' Fill the BOM table with the parts in the BOM
        Dim strSqlQuery As String
        ' intRet holds the FileID set above. It stays at 0 when there is no shape, and
        ' GenerateSqlQuery ignores it in that case.
        strSqlQuery = GenerateSqlQuery(intRet)
        dt = db.ExecuteDataTable(strSqlQuery, "BomParts", strErrorMsg)

        ' A failed query skips the shape update but still reaches DbClose.
        If dt Is Nothing Then GoTo Connection_Cleanup
        ' Resets the read position, group keys and report link before GenerateBomReportLines reads
        ' the new table.
        BomGetLineInit(dt)

        ' With a shape, the merged lines replace the shape's whole text, and the tab stops are set
        ' to match the chosen column layout.
        If BomShape IsNot Nothing Then
            Dim strBomTags As String = GenerateBomReportLines()
            mshpBomShape.Shape.Text = strBomTags
            UpdateBomShapeTabStops()
        End If

        System.Diagnostics.Debug.WriteLine(Now() & " btnRun: Done")

Connection_Cleanup:
        projectDb.DbClose(boolDbOpened)
End_Sub:
        Me.Cursor = Cursors.Default
        Application.DoEvents()

        ' Any message from the scan, open or query is shown and the dialog result becomes Cancel;
        ' otherwise the result is OK.
        If strErrorMsg <> "" Then
            MessageBox.Show("Unable to create Bill of Materials: " & strErrorMsg, "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Error)
            DialogResult = DialogResult.Cancel
        Else
            DialogResult = DialogResult.OK
        End If

        ' Only the dialog without a drawing is hidden here.
        If BomShape Is Nothing Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Reads the table loaded by BomGetLineInit, so that method must run first; mdtBomParts is
    ''' already needed for the progress bar maximum.
    ''' </summary>
    Public Function GenerateBomReportLines(Optional ByVal dseReport As DseReport = Nothing) As String
        ':Method:	GenerateBomReportLines()
        ':Purpose:	Generates the report.

        Dim strBomTable As StringBuilder

        strBomTable = New StringBuilder

        Dim progressBar As ProgressBar = Nothing

        ' Set after BomGetLineInit has cleared it, and kept until the next init, so the Append
        ' routines see the same report for the whole pass.
        mdseReport = dseReport
        If dseReport IsNot Nothing Then
            progressBar = dseReport.ProgressBar
            If progressBar IsNot Nothing Then
                progressBar.Maximum = mdtBomParts.Rows.Count
            End If
        End If

        Dim drPart As DataRow
        Dim strTotalBomTags As String = String.Empty
        Dim dblTotalQty As Double
        Dim boolLevel1Break As Boolean
        Dim boolLevel2Break As Boolean

        drPart = BomGetLine(strTotalBomTags, dblTotalQty, boolLevel1Break, boolLevel2Break)

        Dim boolPartsProcessed As Boolean
        While drPart IsNot Nothing
            If progressBar IsNot Nothing Then
                ' mintBomPartsRow already points past the rows merged into this line, so the bar
                ' can jump by several rows at once.
                progressBar.Value = mintBomPartsRow
                Application.DoEvents()
            End If

            ' Level-1 groups after the first are preceded by a blank line. In report mode the
            ' headings go to the report, and this text receives only these line breaks.
            If boolLevel1Break Then
                If boolPartsProcessed Then strBomTable.Append(vbNewLine & vbNewLine)
                BomAppendLevel1Heading(strBomTable, drPart)
            End If

            If boolLevel2Break Then
                ' A level-2 break that also starts a level-1 group needs no extra line break,
                ' because the level-1 heading already ended with one.
                If Not boolLevel1Break Then strBomTable.Append(vbNewLine)
                BomAppendLevel2Heading(strBomTable, drPart)
            End If

            ' 16 is the character width at which the tag list wraps in the shape text.
            BomAppendPart(strBomTable, drPart, strTotalBomTags, dblTotalQty, 16)

            drPart = BomGetLine(strTotalBomTags, dblTotalQty, boolLevel1Break, boolLevel2Break)
            boolPartsProcessed = True
        End While

        ' An empty table yields this message as the shape text instead of an empty string.
        If Not boolPartsProcessed Then Return "There are no Parts in the Bill of Material"
        Return strBomTable.ToString

    End Function

    ''' <summary>
    ''' Stop positions line up with the columns of BomAppendLevel1Heading: four stops for the five
    ''' tagged columns, with an R entry passed as alignment, and three stops for the four untagged
    ''' columns.
    ''' </summary>
    Private Sub UpdateBomShapeTabStops()
        If mshpBomShape IsNot Nothing Then
            If chkShowBomTag.Checked Then
                mshpBomShape.SetTabStops(New Double() {0.9, 1.0, 2.2, 3.8}, New String() {"R"})
            Else
                mshpBomShape.SetTabStops(New Double() {1.2, 1.4, 3.0}, Nothing)
            End If
        End If
    End Sub

    Private Sub BomGetLineInit(ByVal dtBomParts As DataTable)
        ':Method:		BomGetLineInit()
        ':Purpose:		This routine intialize variables used by routines in this module for bill of materials

        mdtBomParts = dtBomParts
        ' Starting at row 0 with the initial keys makes the first BomGetLine call normally report
        ' both breaks.
        mintBomPartsRow = 0

        mstrLevel1Key = "``"
        mstrLevel2Key = "``"
        mdseReport = Nothing
        mintOutputRowDest = 0
        mintItemNumber = 0

    End Sub

    Private Sub BomAppendLevel1Heading(ByVal strBomTable As StringBuilder, _
                                       ByVal drPart As DataRow)
        ':Method:		BomAppendLevel1Heading()
        ':Purpose:		This routine outputs the Level 1 heading

        If mdseReport Is Nothing Then

            ' In text mode the group title is System or SystemFullName for both the plain and the
            ' trade-combined modes, since the level-2 heading prints the trade.
            Select Case GroupBy
                Case frmBillOfMaterials.GroupByValues.None
                    ' Do nothing for no grouping
                Case frmBillOfMaterials.GroupByValues.Trade
                    strBomTable.Append(GetStringValue(drPart, "Trade") & vbNewLine)
                Case frmBillOfMaterials.GroupByValues.System, frmBillOfMaterials.GroupByValues.SystemTrade
                    strBomTable.Append(GetStringValue(drPart, "System") & vbNewLine)
                Case frmBillOfMaterials.GroupByValues.SubSystem, frmBillOfMaterials.GroupByValues.SubSystemTrade
                    strBomTable.Append(GetStringValue(drPart, "SystemFullName") & vbNewLine)
            End Select

            ' Column titles repeat under every level-1 heading and follow the order in which
            ' BomAppendPart writes the values.
            If chkShowBomTag.Checked Then
                strBomTable.Append("Device" & vbTab & "Qty" & vbTab & "Part Number")
            Else
                strBomTable.Append("Part Number" & vbTab & "Qty")
            End If
            strBomTable.Append(vbTab & "Description" & vbTab)

            If optShowManufacturer.Checked Then
                strBomTable.Append("Manufacturer" & vbNewLine)
            Else
                strBomTable.Append("Vendor" & vbNewLine)
            End If

            ' A fixed row of 148 dashes underlines the column titles.
            strBomTable.Append(StrRepeat("-", 148) & vbNewLine)
        Else
            Dim dseSectionHeader As DseSection = Nothing
            Dim colSectionValues As New Collection
            ' In report mode each grouping pastes a named template section. The SubSystem modes
            ' reuse the by-system template and override its System field with SystemFullName
            ' through the values collection.
            Select Case GroupBy
                Case frmBillOfMaterials.GroupByValues.None
                    ' Do nothing for no grouping
                Case frmBillOfMaterials.GroupByValues.Trade
                    dseSectionHeader = mdseReport.CopyAndPasteTemplateSection("T:H1-ByTrade")
                Case frmBillOfMaterials.GroupByValues.System, frmBillOfMaterials.GroupByValues.SystemTrade
                    dseSectionHeader = mdseReport.CopyAndPasteTemplateSection("T:H1-BySystem")
                Case frmBillOfMaterials.GroupByValues.SubSystem, frmBillOfMaterials.GroupByValues.SubSystemTrade
                    dseSectionHeader = mdseReport.CopyAndPasteTemplateSection("T:H1-BySystem")
                    colSectionValues.Add(GetStringValue(drPart, "SystemFullName"), "System")
            End Select

            ' Copy and paste the section
            If dseSectionHeader IsNot Nothing Then
                ' Fills the pasted section from the row and the extra named values, then moves
                ' past it so the next pasted section follows it.
                mdseReport.FillInFieldValues(dseSectionHeader, drPart, colSectionValues)
                mdseReport.MovePastSection(dseSectionHeader)
            End If

        End If
    End Sub

    Private Sub BomAppendLevel2Heading(ByVal strBomTable As StringBuilder, _
                                       ByVal drPart As DataRow)
        ':Method:		BomAppendLevel2Heading()
        ':Purpose:		This routine outputs the Level 2 heading

        If mdseReport Is Nothing Then

            ' Only the trade-combined modes have a second heading level; in the other modes a
            ' level-2 break adds nothing here.
            Select Case GroupBy
                Case frmBillOfMaterials.GroupByValues.SystemTrade, frmBillOfMaterials.GroupByValues.SubSystemTrade
                    strBomTable.Append(GetStringValue(drPart, "Trade") & vbNewLine)
            End Select


        Else
            Dim dseSectionHeader As DseSection = Nothing
            Dim colSectionValues As New Collection
            Select Case GroupBy
                Case frmBillOfMaterials.GroupByValues.SystemTrade
                    dseSectionHeader = mdseReport.CopyAndPasteTemplateSection("T:H2-ByTrade")
                ' SubSystemTrade uses the same trade template as SystemTrade but overrides System
                ' with the full subsystem name.
                Case frmBillOfMaterials.GroupByValues.SubSystemTrade
                    dseSectionHeader = mdseReport.CopyAndPasteTemplateSection("T:H2-ByTrade")
                    colSectionValues.Add(GetStringValue(drPart, "SystemFullName"), "System")
                Case frmBillOfMaterials.GroupByValues.SubSystem
                    colSectionValues.Add(GetStringValue(drPart, "SystemFullName"), "System")
            End Select

            ' Copy and paste the section
            If dseSectionHeader IsNot Nothing Then
                mdseReport.FillInFieldValues(dseSectionHeader, drPart, colSectionValues)
                mdseReport.MovePastSection(dseSectionHeader)
            End If

        End If
    End Sub

    Private Sub BomAppendPart(ByVal strBomTable As StringBuilder, _
                              ByVal drPart As DataRow, _
                              ByVal strBomTags As String, _
                              ByVal dblTotalQty As Double, _
                              ByVal intMaxBomWidth As Integer)
        ':Method:		BomAppendPart()
        ':Purpose:		This routine formats and output a part

        If mdseReport Is Nothing Then

            ' With tags shown, the first slice of the tag list that fits intMaxBomWidth leads the
            ' line, and ParseBomTags removes that slice from strBomTags so the rest can be printed
            ' below.
            If chkShowBomTag.Checked Then
                Dim strBomTag As String = ParseBomTags(strBomTags, intMaxBomWidth)
                strBomTable.Append(strBomTag & vbTab)
                ' The merged quantity is formatted with the 0 pattern, so fractional totals show
                ' without decimals.
                strBomTable.Append(Aldenor.Types.SwDouble.Format(dblTotalQty, "0") & vbTab)
                strBomTable.Append(SwDataRow.GetStringValue(drPart, "PartNumber", "", "") & vbTab)
            Else
                strBomTable.Append(SwDataRow.GetStringValue(drPart, "PartNumber", "", "") & vbTab)
                strBomTable.Append(Aldenor.Types.SwDouble.Format(dblTotalQty, "0") & vbTab)
            End If

            strBomTable.Append(GetStringValue(drPart, "DescriptionShort") & vbTab)

            If optShowManufacturer.Checked Then
                strBomTable.Append(GetStringValue(drPart, "MfgName") & vbNewLine)
            Else
                strBomTable.Append(GetStringValue(drPart, "VendorName") & vbNewLine)
            End If

            ' Remaining tags continue on their own lines, indented two spaces, each at most
            ' intMaxBomWidth characters long. With width 16, for example, a 40-character list
            ' takes the main line plus at least two continuation lines.
            If chkShowBomTag.Checked AndAlso strBomTags.Length > 0 Then
                Dim strBomTag As String
                While strBomTags.Length > 0
                    strBomTag = ParseBomTags(strBomTags, intMaxBomWidth)
                    strBomTable.Append("  " & strBomTag & vbNewLine)
                End While
            End If

        Else
            ' In report mode each merged line becomes one pasted detail section, and the item
            ' number counts only sections that were actually pasted.
            Dim dseSectionDetailRow As DseSection = mdseReport.CopyAndPasteTemplateSection("D")
            If dseSectionDetailRow IsNot Nothing Then
                mintItemNumber += 1
                Dim colSectionValues As New Collection
                ' The merged quantity and tag list are passed as named values because they are not
                ' columns of the row.
                colSectionValues.Add(dblTotalQty, "Qty")
                colSectionValues.Add(mintItemNumber, "ItemNumber")
                If chkShowBomTag.Checked Then
                    colSectionValues.Add(strBomTags, "BomTags")
                Else
                    colSectionValues.Add("", "BomTags")
                End If
                ' System and Trade are blanked for the levels the chosen mode does not group by.
                ' No override is added for grouped levels, except that the SubSystem modes put
                ' SystemFullName under System.
                Select Case GroupBy
                    Case frmBillOfMaterials.GroupByValues.None
                        colSectionValues.Add("", "System")
                        colSectionValues.Add("", "Trade")
                    Case frmBillOfMaterials.GroupByValues.System
                        colSectionValues.Add("", "Trade")
                    Case frmBillOfMaterials.GroupByValues.Trade
                        colSectionValues.Add("", "System")
                    Case frmBillOfMaterials.GroupByValues.SystemTrade
                        ' System and Trades should be defined in this section.
                    Case frmBillOfMaterials.GroupByValues.SubSystem
                        colSectionValues.Add(GetStringValue(drPart, "SystemFullName"), "System")
                        colSectionValues.Add("", "Trade")
                    Case frmBillOfMaterials.GroupByValues.SubSystemTrade
                        colSectionValues.Add(GetStringValue(drPart, "SystemFullName"), "System")
                        ' Trade should be defined
                End Select
                mdseReport.FillInFieldValues(dseSectionDetailRow, drPart, colSectionValues)
                mdseReport.AutofitRowHeights(dseSectionDetailRow)
                mdseReport.MovePastSection(dseSectionDetailRow)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the leading piece of strBomTags and removes it from the ByRef argument. When the
    ''' list already fits, the whole list is returned and the argument is emptied.
    ''' </summary>
    Private Function ParseBomTags(ByRef strBomTags As String, _
                                  ByVal intMaxWidth As Integer) As String
        ':Method:		ParseBomTags()
        ':Purpose:		This routine splits off the leading Bom Tags that fit in the given width

        If strBomTags.Length <= intMaxWidth Then
            Dim strBomTagsRet As String = strBomTags
            strBomTags = String.Empty
            Return strBomTagsRet
        End If

        Dim C As String
        Dim intColumn As Integer
        ' Scans back from the width limit for the last comma or hyphen and keeps that separator at
        ' the end of the piece. For example, "A1,A2,A3" with width 5 finds the comma at column 3,
        ' returns "A1," and leaves "A2,A3".
        For intColumn = intMaxWidth To 1 Step -1
            C = Mid(strBomTags, intColumn, 1)
            If C = "," Or C = "-" Then
                ParseBomTags = Aldenor.Types.SwString.StrLeft(strBomTags, intColumn)
                strBomTags = Mid(strBomTags, intColumn + 1)
                Exit Function
            End If
        Next

        ' With no separator inside the width, the text is cut at exactly intMaxWidth characters.
        ParseBomTags = Aldenor.Types.SwString.StrLeft(strBomTags, intMaxWidth)
        strBomTags = Mid(strBomTags, intMaxWidth + 1)
        Exit Function

    End Function

    ''' <summary>
    ''' Returns the first row of the next output line, or Nothing at the end. Through its ByRef
    ''' arguments it also returns that line's merged quantity, tag text and break flags, and it
    ''' advances mintBomPartsRow past every row it merges.
    ''' </summary>
    Private Function BomGetLine(ByRef strBomTags As String, _
                                ByRef dblTotalQty As Double, _
                                ByRef boolLevel1Break As Boolean, _
                                ByRef boolLevel2Break As Boolean) As DataRow

        ':Method:		BomGetLine() as DataRow
        ':Purpose:		This routine extracts the next line of the BOM Table

        Dim drPart As DataRow

        ' End of table is reported as Nothing, which ends the While loop in
        ' GenerateBomReportLines.
        If mintBomPartsRow >= mdtBomParts.Rows.Count Then
            Return Nothing
        End If

        drPart = mdtBomParts.Rows(mintBomPartsRow)
        ' The row is consumed before its keys are compared, so the same row is never returned
        ' twice.
        mintBomPartsRow += 1

        Dim strLevel1Key As String = GetStringValue(drPart, "GroupLevel1Key")
        Dim strLevel2Key As String = GetStringValue(drPart, "GroupLevel2Key")

        ' A level-1 change always brings a level-2 heading as well, so the level-2 flag is set in
        ' both changed cases.
        If strLevel1Key <> mstrLevel1Key Then
            boolLevel1Break = True
            boolLevel2Break = True
        Else
            If strLevel2Key <> mstrLevel2Key Then
                boolLevel1Break = False
                boolLevel2Break = True
            Else
                boolLevel1Break = False
                boolLevel2Break = False
            End If
        End If

        ' Keys are saved before merging, so the merge loops compare later rows with this row's
        ' level-2 group and never merge across a group boundary.
        mstrLevel1Key = strLevel1Key
        mstrLevel2Key = strLevel2Key

        ' Save the Qty of the first part
        dblTotalQty = GetDoubleValue(drPart, "QuantityExtended")

        ' Save the Bom Tags of the first part
        Dim strPartNumber As String = GetStringValue(drPart, "PartNumber")
        Dim strBomTagIndex As String = GetStringValue(drPart, "BomTagIndex")
        Dim strBomTagPrefix As String = GetStringValue(drPart, "BomTagPrefix")

        ' Rows that have a prefix but no index merge only with following rows that also lack an
        ' index and share the prefix, part number and level-2 key. The tag text is just the
        ' prefix; three such rows of quantity 1, for example, become one line with quantity 3.
        If chkShowBomTag.Checked AndAlso strBomTagIndex = "" Then
            ' No Bom Tag index, so the prefix alone is used
            strBomTags = strBomTagPrefix
            Dim boolUse_BomPartsNonSequentialTag As Boolean = False

            ' Accumulate Qty & AdditionalTags for matching parts
            Dim boolIdenticalPart As Boolean
            ' Stops at the first non-matching row; the sort in GenerateSqlQuery is what makes
            ' matching rows adjacent.
            While mintBomPartsRow < mdtBomParts.Rows.Count AndAlso Not boolUse_BomPartsNonSequentialTag
                ' Loop until end of part file
                Dim drPartI As DataRow = mdtBomParts.Rows(mintBomPartsRow)

                boolIdenticalPart = False
                If chkShowBomTag.Checked Then
                    If GetStringValue(drPartI, "BomTagPrefix") = strBomTagPrefix AndAlso _
                       GetStringValue(drPartI, "BomTagIndex") = "" AndAlso _
                       GetStringValue(drPartI, "PartNumber") = strPartNumber AndAlso _
                       GetStringValue(drPartI, "GroupLevel2Key") = mstrLevel2Key Then
                        boolIdenticalPart = True
                    End If
                End If

                If boolIdenticalPart Then
                    dblTotalQty += GetDoubleValue(drPartI, "QuantityExtended")
                    mintBomPartsRow += 1
                Else
                    boolUse_BomPartsNonSequentialTag = True
                End If
            End While
        Else
            ' Indexed tags, and every row when tags are hidden, merge here. With tags hidden, rows
            ' match on part number and level-2 key only; with tags shown, the prefix must match
            ' too.
            Dim intBomTagIndexStart As Integer = SwInteger.Parse(strBomTagIndex, 0)
            strBomTags = strBomTagPrefix & strBomTagIndex
            Dim intBomTagIndex As Integer = intBomTagIndexStart
            Dim intBomTagIndexLast As Integer = intBomTagIndexStart
            Dim strBomTagIndexLast As String = strBomTagIndex
            Dim intNewBomIndex As Integer

            Dim boolUse_BomPartsNonSequentialTag As Boolean = False

            ' Accumulate Qty & AdditionalTags for matching parts
            Dim boolIdenticalPart As Boolean
            While mintBomPartsRow < mdtBomParts.Rows.Count AndAlso Not boolUse_BomPartsNonSequentialTag
                ' Loop until end of part file
                Dim drPartI As DataRow = mdtBomParts.Rows(mintBomPartsRow)

                boolIdenticalPart = False
                If chkShowBomTag.Checked Then
                    If GetStringValue(drPartI, "BomTagPrefix") = strBomTagPrefix AndAlso _
                       GetStringValue(drPartI, "PartNumber") = strPartNumber AndAlso _
                       GetStringValue(drPartI, "GroupLevel2Key") = mstrLevel2Key Then
                        boolIdenticalPart = True
                    End If
                Else
                    If GetStringValue(drPartI, "PartNumber") = strPartNumber AndAlso _
                       GetStringValue(drPartI, "GroupLevel2Key") = mstrLevel2Key Then
                        boolIdenticalPart = True
                    End If
                End If

                If boolIdenticalPart Then
                    dblTotalQty += GetDoubleValue(drPartI, "QuantityExtended")
                    strBomTagIndex = GetStringValue(drPartI, "BomTagIndex")
                    intNewBomIndex = SwInteger.Parse(strBomTagIndex, 0)

                    ' Consecutive indexes extend the current run, repeated indexes are skipped,
                    ' and a gap closes the run. For example, prefix L with indexes 1,2,3,5,5,7
                    ' gives L1-3,5,7, with the quantity of all six rows.
                    If intNewBomIndex = intBomTagIndexLast + 1 Then
                        strBomTagIndexLast = strBomTagIndex
                        intBomTagIndexLast = intNewBomIndex
                    Else
                        If intNewBomIndex = intBomTagIndexLast Then
                            ' Duplicate BOM Tag skip
                        Else
                            ' A run of one index is closed with just a comma, and a longer run
                            ' with a hyphen and its last index; later indexes are added without
                            ' the prefix.
                            If intBomTagIndex = intBomTagIndexLast Then
                                strBomTags = strBomTags & ","
                            Else
                                strBomTags = strBomTags & "-" & strBomTagIndexLast & ","
                            End If
                            strBomTags = strBomTags & strBomTagIndex
                            intBomTagIndex = intNewBomIndex
                            intBomTagIndexLast = intNewBomIndex
                            strBomTagIndexLast = strBomTagIndex
                        End If
                    End If
                    mintBomPartsRow += 1
                Else
                    boolUse_BomPartsNonSequentialTag = True
                End If
            End While
            ' Closes a run that is still open when merging stops, so indexes 5 and 6 end as L5-6.
            If intBomTagIndexLast > intBomTagIndex Then strBomTags = strBomTags & "-" & strBomTagIndexLast
        End If

        Return drPart

    End Function

End Class
