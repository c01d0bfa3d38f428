' Lets the user find a part by loading a parts query into a grid and then narrowing the rows in
' memory with DataView row filters. Derived controls describe the query through GetQueryPartsInfo,
' add filter expressions through GetFilterConditions, and act on a chosen row by handling
' SelectButtonClicked. Initialize must run first: it creates the grid search wrapper and database
' objects, fills the list boxes, runs QueryParts and then RefilterParts, and only then clears
' Initializing. Every filter change goes through OnFilterValueChanged, which refilters only when
' auto refresh is checked and initialization has finished.
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms
Imports Aldenor.Applications
Imports Aldenor.DbManager
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Public Class uctDsPartFind
    Inherits System.Windows.Forms.UserControl

#Region " Private Variables"
    ''' <summary>
    ''' Supplies the application objects used here: the INI settings, the shared PartsDb, the title
    ''' for message boxes, and the constructor arguments for PartPropsDb and PdfView.
    ''' </summary>
    Private mvarDsGlobals As DsGlobals
    Private mvarDbParts As PartsDb
    Private mvarDbPartProps As PartPropsDb
    Private mvarDsShape As DsShape
    ''' <summary>
    ''' Starts True so the CheckedChanged and SelectedIndexChanged events raised while Initialize
    ''' sets up controls do not trigger refilters. It is cleared only after a successful QueryParts,
    ''' in Initialize or btnRefresh_Click.
    ''' </summary>
    Private mvarInitializing As Boolean = True
    Private mvarBrowsePartsOnly As Boolean
    ''' <summary>
    ''' The caller's veto on btnAddPart. OnSelectedRowChange enables the button only when a row is
    ''' selected and this is True.
    ''' </summary>
    Private mvarEnableOkButton As Boolean = True

    Private mvarScheduleManagerForm As frmDsScheduleManager

    Private mvarFixedPropertyValues As SwParameterCollection
#End Region

#Region " Private Controls"
    ''' <summary>
    ''' Declared WithEvents so the SelectedRowChanged and IncrementalSearchStringChanged handlers
    ''' below attach when Initialize assigns the wrapper.
    ''' </summary>
    Private WithEvents mvarDataGridIncrementalSearchWrapper As SwDataGridIncrementalSearchWrapper
#End Region

#Region " Events"
    Public Event MfgSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event QueryPartsComplete(ByVal sender As Object, ByVal e As EventArgs)
    Public Event InitializationComplete(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Protected, so only derived classes can handle it. Both the Add button and a grid
    ''' double-click raise it with a CancelEventArgs.
    ''' </summary>
    Protected Event SelectButtonClicked(ByVal sender As Object, ByVal e As CancelEventArgs)
#End Region

#Region " Enums and Structures"
    ''' <summary>
    ''' Chooses the column prefix in GetQueryPartsSql: qryParts for PartsTable, or the bracketed
    ''' SubTableName for SubTable. Part is an alias of PartsTable.
    ''' </summary>
    Public Enum QueryPartsFromTable
        PartsTable = 1
        SubTable = 2
        Part = PartsTable
    End Enum
    ''' <summary>
    ''' Read only by the QueryPartsField constructor, which turns it into the Display Boolean.
    ''' Column and Hidden are aliases of Display and DoNotDisplay.
    ''' </summary>
    Public Enum QueryPartsDisplay
        Display = 0
        DoNotDisplay = 1
        Column = Display
        Hidden = DoNotDisplay
    End Enum
    ''' <summary>
    ''' Controls how GetQueryPartsSql emits a field. IntegerPropertyValue adds a joined display-text
    ''' column, DoubleCalculated emits Formula or a constant, and StringCalculated emits an empty
    ''' string literal.
    ''' </summary>
    Public Enum QueryPartsJoinType
        None = 0
        IntegerPropertyValue
        DoubleCalculated
        StringCalculated
    End Enum
    ''' <summary>
    ''' Describes one selected column of the parts query and whether the grid shows it.
    ''' </summary>
    Public Structure QueryPartsField
        Public FieldName As String
        Public FromTable As QueryPartsFromTable
        Public Display As Boolean
        Public JoinType As QueryPartsJoinType
        Public Formula As String
        Public NullText As String

        ''' <summary>
        ''' Display becomes True only for QueryPartsDisplay.Display. NullText is not set here.
        ''' </summary>
        Public Sub New(ByVal strFieldName As String, ByVal intFromTable As QueryPartsFromTable, ByVal intDisplayInGrid As QueryPartsDisplay, Optional ByVal intJoinType As QueryPartsJoinType = QueryPartsJoinType.None, Optional ByVal strFormula As String = "")
            FieldName = strFieldName
            FromTable = intFromTable
            Display = (intDisplayInGrid = QueryPartsDisplay.Display)
            JoinType = intJoinType
            Formula = strFormula
        End Sub
    End Structure

    ''' <summary>
    ''' Returned by GetQueryPartsInfo. Fields holds QueryPartsField values. When DataTable is
    ''' already filled, QueryParts skips SQL entirely and binds that table.
    ''' </summary>
    Public Structure QueryPartsInfo
        Public Fields As ArrayList
        Public SubTableName As String
        ''' <summary>
        ''' Passed to the property lookups (FindPropertyIdByName and QLib.GetPropertyByFullName)
        ''' that resolve property IDs and captions for fields.
        ''' </summary>
        Public PartClassNames() As String
        ''' <summary>
        ''' Raw SQL fragments that GetQueryPartsSql ANDs onto the WHERE clause without any change.
        ''' </summary>
        Public WhereClauses As ArrayList

        Public DataTable As DataTable
    End Structure

#End Region

#Region " Properties"
    Public Property DsGlobals() As DsGlobals
        Get
            Return mvarDsGlobals
        End Get
        Set(ByVal Value As DsGlobals)
            mvarDsGlobals = Value
        End Set
    End Property
    Public Property Shape() As DsShape
        Get
            Return mvarDsShape
        End Get
        Set(ByVal value As DsShape)
            mvarDsShape = value
        End Set
    End Property
    Public Property DbParts() As PartsDb
        Get
            Return mvarDbParts
        End Get
        Set(ByVal Value As PartsDb)
            mvarDbParts = Value
        End Set
    End Property
    Public Property DbPartProps() As PartPropsDb
        Get
            Return mvarDbPartProps
        End Get
        Set(ByVal Value As PartPropsDb)
            mvarDbPartProps = Value
        End Set
    End Property
    Public Property DataGridIncrementalSearchWrapper() As SwDataGridIncrementalSearchWrapper
        Get
            Return mvarDataGridIncrementalSearchWrapper
        End Get
        Set(ByVal Value As SwDataGridIncrementalSearchWrapper)
            mvarDataGridIncrementalSearchWrapper = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing until QueryParts has bound a DataView to the grid.
    ''' </summary>
    Public ReadOnly Property DataView() As DataView
        Get
            Return CType(dgParts.DataSource, DataView)
        End Get
    End Property

    Public Property Initializing() As Boolean
        Get
            Return mvarInitializing
        End Get
        Set(ByVal value As Boolean)
            mvarInitializing = value
        End Set
    End Property
    ''' <summary>
    ''' Delegates to the wrapper, so it needs Initialize to have created the wrapper.
    ''' </summary>
    Public ReadOnly Property SelectedDataRow() As DataRow
        Get
            Return DataGridIncrementalSearchWrapper.SelectedDataRow
        End Get
    End Property
    ''' <summary>
    ''' Setting True hides Add and unchecks tested parts, which may refilter through its handler.
    ''' Setting False does not show the button again. A grid double-click is ignored while this is
    ''' True.
    ''' </summary>
    Public Property BrowsePartsOnly() As Boolean
        Get
            Return mvarBrowsePartsOnly
        End Get
        Set(ByVal value As Boolean)
            mvarBrowsePartsOnly = value
            If value Then
                btnAddPart.Visible = False
                chkTestedParts.Checked = False
            End If
        End Set
    End Property
    Public Property OkButtonVisible() As Boolean
        Get
            Return btnAddPart.Visible
        End Get
        Set(ByVal value As Boolean)
            btnAddPart.Visible = value
        End Set
    End Property
    ''' <summary>
    ''' False disables Add immediately. True re-enables it only when a row is selected. Before
    ''' Initialize the wrapper is Nothing, so the button is left as it is.
    ''' </summary>
    Public Property EnableOkButton() As Boolean
        Get
            Return mvarEnableOkButton
        End Get
        Set(ByVal Value As Boolean)
            mvarEnableOkButton = Value
            If Not Value Then
                btnAddPart.Enabled = False
            ElseIf Not DataGridIncrementalSearchWrapper Is Nothing Then
                Dim intSelectedRow As Integer = DataGridIncrementalSearchWrapper.SelectedRow
                btnAddPart.Enabled = intSelectedRow >= 0
            End If
        End Set
    End Property

    Public Property ScheduleManagerForm() As frmDsScheduleManager
        Get
            Return mvarScheduleManagerForm
        End Get
        Set(ByVal Value As frmDsScheduleManager)
            mvarScheduleManagerForm = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter calls ResetCustomFilterControls so a derived class can reapply its filter
    ''' controls against the new values.
    ''' </summary>
    Public Property FixedPropertyValues() As SwParameterCollection
        Get
            Return mvarFixedPropertyValues
        End Get
        Set(ByVal value As SwParameterCollection)
            mvarFixedPropertyValues = value
            Me.ResetCustomFilterControls()
        End Set
    End Property
#End Region

#Region " Initialize"
    ''' <summary>
    ''' Order matters: the wrapper and DbParts must exist before PopulateStaticListBoxes (which uses
    ''' mvarDbParts) and QueryParts. The return value is the error text, and an empty string means
    ''' success.
    ''' </summary>
    Public Function Initialize(ByVal dsGlobals As DsGlobals) As String
        Me.Initializing = True
        Me.DsGlobals = dsGlobals
        Me.DataGridIncrementalSearchWrapper = New SwDataGridIncrementalSearchWrapper(dgParts, "MfgPartNumber")
        Me.DbPartProps = New PartPropsDb(dsGlobals)
        Me.DbParts = Me.DsGlobals.Application.PartsDb

        PopulateStaticListBoxes()

        ' Index 0 makes GetSelectedPdfFileName read the Pdf column.
        Me.cbxPdfType.SelectedIndex = 0
        ' Any stored value above 0 checks the box. The resulting CheckedChanged events do not
        ' refilter, because Initializing is still True.
        chkTopParts.Checked = (dsGlobals.Application.IniFile.ReadInteger("misc", "TopParts", 0) > 0)
        chkTestedParts.Checked = (dsGlobals.Application.IniFile.ReadInteger("misc", "TestedParts", 0) > 0)

        Dim strErrorMessage As String
        strErrorMessage = QueryParts()
        ' On failure the control stays Initializing, with no refilter and no
        ' InitializationComplete. btnRefresh_Click can retry, because the grid's DataSource is
        ' still Nothing.
        If strErrorMessage <> "" Then
            ' Do Nothing
        Else
            Me.RefilterParts()
            Me.Initializing = False
            RaiseEvent InitializationComplete(Me, New System.EventArgs)
        End If

        Return strErrorMessage
    End Function
#End Region

#Region " Invoke Derived Form "
    ''' <summary>
    ''' The selection itself is done by the derived class that handles SelectButtonClicked. This
    ''' control takes no further action.
    ''' </summary>
    Private Sub btnAddPart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddPart.Click
        Dim cancelArgs As New CancelEventArgs
        RaiseEvent SelectButtonClicked(Me, cancelArgs)
        If cancelArgs.Cancel Then
            Return
        End If
    End Sub

    ''' <summary>
    ''' A double-click counts as Add only when not in browse-only mode and when btnAddPart is
    ''' enabled, that is, a row is selected and EnableOkButton is True.
    ''' </summary>
    Private Sub dgParts_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgParts.DoubleClick
        If Me.BrowsePartsOnly Then
        ElseIf Not btnAddPart.Enabled Then
        Else
            Dim cancelArgs As New CancelEventArgs
            RaiseEvent SelectButtonClicked(Me, cancelArgs)
            If cancelArgs.Cancel Then
                Return
            End If
        End If
    End Sub
#End Region

#Region " PopulateStaticListBoxes"
    ''' <summary>
    ''' An empty string means PopulateStaticListBoxes leaves cbxManufacturer unfilled.
    ''' </summary>
    Public Overridable Function GetManufacturerListboxQuery() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' An empty combo is skipped, because setting SelectedIndex to 0 on it would throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub ResetFilterControl(ByVal cbx As ComboBox)
        If cbx.Items.Count > 0 Then
            cbx.SelectedIndex = 0
        End If
    End Sub

    Public Sub ResetFilterControl(ByVal chk As CheckBox)
        chk.Checked = False
    End Sub

    ''' <summary>
    ''' decValue must lie within the control's Minimum and Maximum, or setting Value throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub ResetFilterControl(ByVal nud As NumericUpDown, ByVal decValue As Decimal)
        nud.Value = decValue
    End Sub

    Public Overridable Function PopulateCustomStaticListBoxes() As String
        ' Override in derived class
        Return String.Empty
    End Function


    ''' <summary>
    ''' Called from btnResetFilters_Click and from the FixedPropertyValues setter.
    ''' </summary>
    Public Overridable Function ResetCustomFilterControls() As String
        ' Override in derived class
        Return String.Empty
    End Function

    ''' <summary>
    ''' Each control reset can raise its change event, so with auto refresh on, one click may
    ''' refilter several times.
    ''' </summary>
    Private Sub btnResetFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetFilters.Click
        If cbxManufacturer.Items.Count > 0 Then
            cbxManufacturer.SelectedIndex = 0
        End If
        txtPartNumber.Text = String.Empty
        chkTestedParts.Checked = False
        chkTopParts.Checked = False
        Me.ResetCustomFilterControls()
    End Sub

    ''' <summary>
    ''' Returns the derived class's result, so an error from the custom list boxes passes through to
    ''' the caller.
    ''' </summary>
    Public Function PopulateStaticListBoxes() As String
        Dim strQuery As String = Me.GetManufacturerListboxQuery()
        If strQuery <> "" Then
            mvarDbParts.PopulateComboboxWithMfg(cbxManufacturer, strQuery, PartsDb.PopulateComboboxEmptyText.Any)
        End If

        Return Me.PopulateCustomStaticListBoxes()
    End Function
#End Region

#Region " Filter Controls - Register EventHandlers and provide base handler for OnFilterValueChanged"
    ''' <summary>
    ''' The single gate for every filter handler. With auto refresh off, changes wait for
    ''' btnRefresh.
    ''' </summary>
    Public Sub OnFilterValueChanged()
        If chkAutoRefresh.Checked AndAlso Not Me.Initializing Then
            Me.RefilterParts()
        End If
    End Sub

    ''' <summary>
    ''' MfgSelectedIndexChanged listeners run before the refilter.
    ''' </summary>
    Private Sub cbxManufacturer_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbxManufacturer.SelectedIndexChanged
        RaiseEvent MfgSelectedIndexChanged(sender, e)
        OnFilterValueChanged()
    End Sub

    ''' <summary>
    ''' Refresh is useful only when updating manually. Turning auto refresh on refreshes at once: a
    ''' full query if nothing is bound yet, otherwise just a refilter.
    ''' </summary>
    Private Sub chkAutoRefresh_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles chkAutoRefresh.CheckedChanged
        btnRefresh.Enabled = Not chkAutoRefresh.Checked
        If chkAutoRefresh.Checked AndAlso Not Me.Initializing Then
            btnRefresh_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The shared handler for derived-class controls registered through AddFilterControlListener.
    ''' </summary>
    Private Sub FilterControl_Changed(ByVal sender As Object, ByVal e As EventArgs)
        OnFilterValueChanged()
    End Sub

    ''' <summary>
    ''' Derived classes call these overloads for their own filter controls. Each call adds another
    ''' handler, so registering a control twice refilters twice per change.
    ''' </summary>
    Public Sub AddFilterControlListener(ByVal cbx As ComboBox)
        AddHandler cbx.SelectedIndexChanged, AddressOf FilterControl_Changed
    End Sub
    Public Sub AddFilterControlListener(ByVal chk As CheckBox)
        AddHandler chk.CheckedChanged, AddressOf FilterControl_Changed
    End Sub
    Public Sub AddFilterControlListener(ByVal opt As RadioButton)
        AddHandler opt.CheckedChanged, AddressOf FilterControl_Changed
    End Sub
    Public Sub AddFilterControlListener(ByVal txt As TextBox)
        AddHandler txt.TextChanged, AddressOf FilterControl_Changed
    End Sub
    Public Sub AddFilterControlListener(ByVal nud As NumericUpDown)
        AddHandler nud.ValueChanged, AddressOf FilterControl_Changed
    End Sub

    Private Sub chkTestedParts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTestedParts.CheckedChanged
        OnFilterValueChanged()
    End Sub
    Private Sub chkTopParts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTopParts.CheckedChanged
        OnFilterValueChanged()
    End Sub

#End Region

#Region " GetQueryPartsInfo"
    ''' <summary>
    ''' The default has Fields Nothing, so GetQueryPartsSql returns an empty string and QueryParts
    ''' returns success without binding anything.
    ''' </summary>
    Public Overridable Function GetQueryPartsInfo() As QueryPartsInfo
        Return New QueryPartsInfo
    End Function
#End Region

#Region " QueryParts"
    ''' <summary>
    ''' Gets the query description, fetches the table unless one is supplied, then replaces the
    ''' grid's table style, autofits and binds a new DataView. Returns error text, which is empty on
    ''' success.
    ''' </summary>
    Public Function QueryParts() As String
        Dim strErrorMessage As String = String.Empty

        Debug.WriteLine(Now & "  QueryParts(): Starting")
        Dim info As QueryPartsInfo = Me.GetQueryPartsInfo
        If info.DataTable Is Nothing Then
            Dim strMasterSql As String = GetQueryPartsSql(info)
            ' An empty SQL string is treated as success, and RefilterParts then finds no DataView
            ' and only resets the selection.
            If strMasterSql = String.Empty Then Return String.Empty

            Dim blnOpenedConnection As Boolean
            ' The flag filled in by Open is handed back to Close below, so each Open is paired
            ' with a matching Close.
            Dim dbCmdQuery As SwDbCommand = Me.DbParts.PartsDbConnection.Open(blnOpenedConnection, strErrorMessage)
            If dbCmdQuery Is Nothing Then
                ' Unable to open database
                Return strErrorMessage
            Else

                '    !!!!! freeze up form and show a wait cursor !!!!!!

                Me.Cursor = Cursors.WaitCursor
                Debug.WriteLine(Now & "  QueryParts(): Executing Query")
                ' The table is named "Parts", which must match the MappingName in
                ' GetQueryPartsTableStyle, or the grid ignores the style.
                info.DataTable = dbCmdQuery.ExecuteDataTable(strMasterSql, "Parts", strErrorMessage)
                ' The error is only logged. If a table still came back, binding continues and the
                ' message is returned to the caller.
                If strErrorMessage <> String.Empty Then
                    Debug.WriteLine(Now & "  QueryParts(): Executing Query - Error: " & SwString.StrSqlErrorMsg("", strErrorMessage, strMasterSql))
                End If
                Debug.WriteLine(Now & "  QueryParts(): Executing Query - Complete")
                Me.Cursor = Cursors.Default

                ' Unfreeze the screen and turn off the wait cursor here

                Me.DbParts.PartsDbConnection.Close(blnOpenedConnection)

                If info.DataTable Is Nothing Then
                    Return strErrorMessage
                End If
            End If
        End If

        Debug.WriteLine(Now & "  QueryParts(): Creating TableStyle")
        Dim tblStyle As DataGridTableStyle = GetQueryPartsTableStyle(info)
        ' All old styles are removed first, because the collection would reject a second style
        ' with the same "Parts" mapping name.
        Do Until dgParts.TableStyles.Count = 0
            dgParts.TableStyles.RemoveAt(0)
        Loop
        dgParts.TableStyles.Add(tblStyle)

        Debug.WriteLine(Now & "  QueryParts(): Autofitting Data")
        SwDataGrid.AutoFitDataGrid(dgParts, info.DataTable, 20, 0, 40)

        Debug.WriteLine(Now & "  QueryParts(): Creating DataView")
        ' A fresh view drops any earlier RowFilter, which is why callers run RefilterParts after
        ' QueryParts.
        Dim dvParts As DataView = New DataView(info.DataTable)

        Debug.WriteLine(Now & "  QueryParts(): Binding DataView")
        dgParts.DataSource = dvParts
        ' This count is unfiltered, and RefilterParts rewrites it.
        lblMatchCount.Text = "Matches: " & dvParts.Count.ToString
        RaiseEvent QueryPartsComplete(Me, New System.EventArgs)
        Debug.WriteLine(Now & "  QueryParts(): Done")
        Return strErrorMessage
    End Function

    ''' <summary>
    ''' Builds SELECT, FROM, WHERE and ORDER BY from info. For example, SubTableName "Valves" with
    ''' one IntegerPropertyValue field Color gives FROM ((Valves LEFT JOIN qryParts ON ...) LEFT
    ''' JOIN _PropertyValues_Integer AS PV_Color ON [Valves].Color = PV_Color.PropertyValue) WHERE
    ''' True AND PV_Color.PropertyID = id.
    ''' </summary>
    Public Overridable Function GetQueryPartsSql(ByVal info As QueryPartsInfo) As String
        If info.Fields Is Nothing Then Return String.Empty

        Dim sbSelectStmt As New StringBuilder
        For Each field As QueryPartsField In info.Fields
            If sbSelectStmt.Length > 0 Then sbSelectStmt.Append(", ")

            ' The calculated join types take precedence over FromTable. Without a Formula,
            ' DoubleCalculated yields a constant 0.0001 column under the field name.
            If field.JoinType = QueryPartsJoinType.DoubleCalculated Then
                If field.Formula = String.Empty Then
                    sbSelectStmt.Append("0.0001 AS " & field.FieldName)
                Else
                    sbSelectStmt.Append(field.Formula & " AS " & field.FieldName)
                End If
            ElseIf field.JoinType = QueryPartsJoinType.StringCalculated Then
                ' StringCalculated always yields an empty string literal, and its Formula is
                ' ignored.
                sbSelectStmt.Append("'' AS " & field.FieldName)

            ElseIf field.FromTable = QueryPartsFromTable.PartsTable Then
                sbSelectStmt.Append("qryParts." & field.FieldName)

            ElseIf field.FromTable = QueryPartsFromTable.SubTable Then
                sbSelectStmt.Append("[" & info.SubTableName & "]." & field.FieldName)
            End If

            ' Keeps the stored integer column and also adds FieldName+"DisplayText" from the
            ' joined alias. GetQueryPartsTableStyle binds the grid to that DisplayText column.
            If field.JoinType = QueryPartsJoinType.IntegerPropertyValue Then
                sbSelectStmt.Append(", PV_" & field.FieldName & ".PropertyDisplayText AS " & field.FieldName & "DisplayText")
            End If
        Next
        Dim colGetInfo As String = "SELECT " & sbSelectStmt.ToString

        Dim alIntegerPropertyJoins As New ArrayList
        For Each field As QueryPartsField In info.Fields
            If field.JoinType = QueryPartsJoinType.IntegerPropertyValue Then
                alIntegerPropertyJoins.Add(field)
            End If
        Next

        '  Get "FROM" clause
        Dim colFromClause As String
        If info.SubTableName <> "" Then
            ' The opening parentheses number one per property join plus one. The sub-table join
            ' closes one, and each property join below closes another, so they balance in the
            ' nested JOIN form.
            colFromClause = " FROM " & SwString.StrRepeat("(", alIntegerPropertyJoins.Count + 1) & _
               info.SubTableName & " LEFT JOIN qryParts" & _
               " ON [" & info.SubTableName & "].MfgID = qryParts.MfgID" & _
               " AND [" & info.SubTableName & "].MfgPartNumber = qryParts.MfgPartNumber" & _
               ")"
        Else
            colFromClause = " FROM qryParts"
        End If
        ' field2 is reused as the loop variable for both the FROM loop and the WHERE loop.
        Dim field2 As QueryPartsField = New QueryPartsField
        For Each field2 In alIntegerPropertyJoins
            Dim strField As String = field2.FieldName
            colFromClause = colFromClause & " LEFT JOIN _PropertyValues_Integer AS PV_" & strField & _
              " ON [" & info.SubTableName & "]." & strField & " = PV_" & strField & ".PropertyValue)"
        Next

        Dim colWhereClause As String = " WHERE True"
        ' Each joined alias is restricted to the matching property's ID. Because this test is in
        ' WHERE, rows whose LEFT JOIN found no value have a null PropertyID and are excluded.
        For Each field2 In alIntegerPropertyJoins
            Dim strField As String = field2.FieldName

            ' Add left join to Property Values & Parts Properties Table
            Dim intKeyPropertyIdForMfgID As Integer = DbParts.FindPropertyIdByName(info.PartClassNames, strField, "")

            colWhereClause = colWhereClause & " AND PV_" & strField & ".PropertyID" & " = " & intKeyPropertyIdForMfgID.ToString
        Next

        If Not info.WhereClauses Is Nothing Then
            Dim strWhereClause As String
            For Each strWhereClause In info.WhereClauses
                colWhereClause = colWhereClause & " AND " & strWhereClause
            Next
        End If

        ' Rows are always ordered by part number, whatever the fields.
        Dim colOrderBy As String = " ORDER BY qryParts.MfgPartNumber"

        Dim strMasterSql As String = colGetInfo & colFromClause & colWhereClause & colOrderBy

        Debug.WriteLine(vbTab & "GetQueryPartsSql():  IntegerProperty JOIN Count = " & alIntegerPropertyJoins.Count.ToString)
        Debug.Write(vbTab & "GetQueryPartsSql():  JOIN Fields: ")
        For Each field As QueryPartsField In alIntegerPropertyJoins
            Debug.Write(field.FieldName & "  ")
        Next
        Debug.WriteLine(String.Empty)
        Debug.WriteLine(vbTab & "GetQueryPartsSql():  SQL = " & strMasterSql)

        Return strMasterSql
    End Function

    ''' <summary>
    ''' Only fields with Display set get columns. The caption and type come from QLib when the
    ''' property is found: Boolean properties get the Boolean column type, and Double properties get
    ''' right alignment, the property's format string and a " ." header suffix.
    ''' </summary>
    Public Overridable Function GetQueryPartsTableStyle(ByVal info As QueryPartsInfo) As DataGridTableStyle
        Dim tblStyle As New DataGridTableStyle
        ' Must equal the name of the bound table. A DataTable supplied through info must also be
        ' named "Parts" for this style to apply.
        tblStyle.MappingName = "Parts"
        tblStyle.RowHeadersVisible = False
        tblStyle.AlternatingBackColor = Color.FromArgb(&HF5, &HF5, &HF5)
        For Each field As QueryPartsField In info.Fields
            If field.Display Then
                Dim strMappingName As String = field.FieldName
                If field.JoinType = QueryPartsJoinType.IntegerPropertyValue Then
                    strMappingName = strMappingName & "DisplayText"
                End If

                Dim propQLib As QLibProperty = DbParts.QLib.GetPropertyByFullName(info.PartClassNames, field.FieldName)

                Dim colColumn As DataGridColumnStyle
                If Not propQLib Is Nothing AndAlso propQLib.Type = SwVariantType.swVariantBoolean Then
                    colColumn = New SwDataGridReadOnlyBooleanColumn
                Else
                    colColumn = New SwDataGridReadOnlyColumn
                End If
                colColumn.MappingName = strMappingName
                colColumn.ReadOnly = True
                If Not propQLib Is Nothing Then
                    colColumn.HeaderText = propQLib.Caption
                    If propQLib.Type = SwVariantType.swVariantDouble Then
                        ' The cast relies on a non-Boolean column being an
                        ' SwDataGridReadOnlyColumn usable as a DataGridTextBoxColumn.
                        CType(colColumn, DataGridTextBoxColumn).Format = propQLib.FormatString
                        colColumn.Alignment = HorizontalAlignment.Right
                        colColumn.HeaderText = propQLib.Caption & " ."
                    End If
                End If
                tblStyle.GridColumnStyles.Add(colColumn)
            End If
        Next
        Return tblStyle
    End Function
#End Region

#Region " RefilterParts"
    ''' <summary>
    ''' An empty ValueText, as on an "any" entry, adds no condition. Single quotes are doubled for
    ''' the filter literal, so O'Neil becomes MfgId = 'O''Neil'.
    ''' </summary>
    Private Sub AddMfgRowFilterCondition(ByVal alRowFilters As ArrayList, ByVal cbx As ComboBox)
        Dim liSelectedManufacturer As SwListBoxItem = CType(cbx.SelectedItem, SwListBoxItem)
        If Not liSelectedManufacturer Is Nothing Then
            Dim strMfg As String = liSelectedManufacturer.ValueText
            If strMfg <> String.Empty Then
                alRowFilters.Add("MfgId = '" & strMfg.Replace("'", "''") & "'")
            End If
        End If
    End Sub
    ''' <summary>
    ''' A ValueText that is not a number parses to 0. Values of 0 or less add no condition, so "3"
    ''' gives Prop = 3 and "" gives nothing.
    ''' </summary>
    Public Sub AddRowFilterCondition(ByVal alRowFilters As ArrayList, ByVal cbx As ComboBox, ByVal strPropertyName As String)
        Dim liSelectedProperty As SwListBoxItem = CType(cbx.SelectedItem, SwListBoxItem)
        If Not liSelectedProperty Is Nothing Then
            Dim intValue As Integer = SwInteger.Parse(liSelectedProperty.ValueText, 0, "")
            If intValue > 0 Then
                alRowFilters.Add(strPropertyName & " = " & intValue.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' strSpecialCases holds value:filter entries separated by ';'. With "2:Size &gt; 10" and a
    ''' selected value of 2, the filter Size &gt; 10 replaces Prop = 2. Special cases apply only to
    ''' values above 0.
    ''' </summary>
    Public Sub AddRowFilterCondition(ByVal alRowFilters As ArrayList, ByVal cbx As ComboBox, ByVal strPropertyName As String, ByVal strSpecialCases As String)
        Dim liSelectedProperty As SwListBoxItem = CType(cbx.SelectedItem, SwListBoxItem)
        If Not liSelectedProperty Is Nothing Then
            Dim intValue As Integer = SwInteger.Parse(liSelectedProperty.ValueText, 0, "")
            Dim strSpecialFilter As String = GetRowFilterSpecialCase(strSpecialCases, intValue)
            If intValue > 0 Then
                If strSpecialFilter <> String.Empty Then
                    alRowFilters.Add(strSpecialFilter)
                Else
                    alRowFilters.Add(strPropertyName & " = " & intValue.ToString)
                End If
            End If
        End If
    End Sub

    Private Function GetRowFilterSpecialCase(ByVal strSpecialCases As String, ByVal intValue As Integer) As String
        Dim prmCollection As SwParameterCollection = SwParameterCollection.FromString(strSpecialCases, ";", ":")
        Return prmCollection.GetParameterString(intValue.ToString, "")
    End Function

    ''' <summary>
    ''' Checked adds "= True". Unchecked adds "= False" only when the flag is set. RefilterParts
    ''' passes False, so an unchecked top or tested box places no restriction.
    ''' </summary>
    Public Sub AddRowFilterCondition(ByVal alRowFilters As ArrayList, ByVal chk As CheckBox, ByVal strPropertyName As String, Optional ByVal boolIfUncheckedThenPropertyValueMustBeFalse As Boolean = False)
        If chk.Checked Then
            alRowFilters.Add(strPropertyName & " = True")
        ElseIf boolIfUncheckedThenPropertyValueMustBeFalse Then
            alRowFilters.Add(strPropertyName & " = False")
        End If
    End Sub

    Public Sub AddRowFilterCondition(ByVal alRowFilters As ArrayList, ByVal opt As RadioButton, ByVal strPropertyName As String)
        If opt.Checked Then
            alRowFilters.Add(strPropertyName & " = True")
        End If
    End Sub

    ''' <summary>
    ''' cbxSwitchValue decides which property name the value in cbxValue filters. If it matches
    ''' neither A nor B, nothing is added.
    ''' </summary>
    Public Sub AddRowFilterCondition(ByVal alRowFilters As ArrayList, ByVal cbxValue As ComboBox, ByVal cbxSwitchValue As ComboBox, ByVal intSwitchValueA As Integer, ByVal strPropertyNameA As String, ByVal intSwitchValueB As Integer, ByVal strPropertyNameB As String)
        Dim intSelectedValue As Integer = GetFilterComboboxIntegerValue(cbxSwitchValue)
        If intSelectedValue = intSwitchValueA Then
            AddRowFilterCondition(alRowFilters, cbxValue, strPropertyNameA)
        ElseIf intSelectedValue = intSwitchValueB Then
            AddRowFilterCondition(alRowFilters, cbxValue, strPropertyNameB)
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when nothing is selected or the text does not parse.
    ''' </summary>
    Public Function GetFilterComboboxIntegerValue(ByVal cbx As ComboBox) As Integer
        Dim liSelectedProperty As SwListBoxItem = CType(cbx.SelectedItem, SwListBoxItem)
        If liSelectedProperty Is Nothing Then
            Return 0
        Else
            Return SwInteger.Parse(liSelectedProperty.ValueText, 0, "")
        End If
    End Function
    Public Function GetFilterComboboxDoubleValue(ByVal cbx As ComboBox) As Double
        Dim liSelectedProperty As SwListBoxItem = CType(cbx.SelectedItem, SwListBoxItem)
        If liSelectedProperty Is Nothing Then
            Return 0
        Else
            Return SwDouble.Parse(liSelectedProperty.ValueText, 0)
        End If
    End Function
    ''' <summary>
    ''' The override hook for derived filters: add DataView RowFilter expressions to the list, and
    ''' they are ANDed with the base conditions.
    ''' </summary>
    Public Overridable Sub GetFilterConditions(ByVal alRowFilters As ArrayList)
    End Sub
    ''' <summary>
    ''' ANDs all collected conditions into one RowFilter. An empty list gives an empty filter, which
    ''' shows every row. Always returns an empty string.
    ''' </summary>
    Public Function RefilterParts() As String
        Dim strErrorMessage As String = String.Empty
        Dim alRowFilters As New ArrayList
        AddMfgRowFilterCondition(alRowFilters, cbxManufacturer)
        AddRowFilterCondition(alRowFilters, chkTopParts, "IsTopPart", False)
        AddRowFilterCondition(alRowFilters, chkTestedParts, "IsTestedPart", False)
        Me.GetFilterConditions(alRowFilters)
        Dim strRowFilter As String = String.Join(" AND ", SwArrayList.ToArrayOfString(alRowFilters))

        Dim dvParts As DataView = CType(dgParts.DataSource, DataView)
        If Not dvParts Is Nothing Then
            ' If the view rejects the expression, the exception is swallowed, and the count below
            ' reflects whatever filter the view then holds.
            Try
                dvParts.RowFilter = strRowFilter
            Catch ex As System.Exception

            End Try
            lblMatchCount.Text = "Matches: " & dvParts.Count.ToString
        End If

        ' The selection is cleared because row positions change under a new filter.
        Me.DataGridIncrementalSearchWrapper.SelectedRow = -1

        Return strErrorMessage
    End Function
#End Region

#Region " DataGridWrapper event handlers"
    Private Sub mvarDataGridWrapper_SelectedRowChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mvarDataGridIncrementalSearchWrapper.SelectedRowChanged
        OnSelectedRowChange()
    End Sub
    ''' <summary>
    ''' Add needs a selected row and EnableOkButton. View PDF needs a selected row with a non-blank
    ''' file name for the current PDF type.
    ''' </summary>
    Public Overridable Sub OnSelectedRowChange()
        Dim intSelectedRow As Integer = DataGridIncrementalSearchWrapper.SelectedRow
        btnAddPart.Enabled = intSelectedRow >= 0 And EnableOkButton
        If Not Me.SelectedDataRow Is Nothing Then
            Dim strPdfFileName As String = GetSelectedPdfFileName()
            btnViewPdf.Enabled = (intSelectedRow >= 0) AndAlso (strPdfFileName.Trim <> "")
        Else
            btnViewPdf.Enabled = False
        End If
    End Sub

    Private Sub mvarDataGridWrapper_IncrementalSearchStringChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mvarDataGridIncrementalSearchWrapper.IncrementalSearchStringChanged
        ' The focus checks here and in txtPartNumber_TextChanged stop the grid search and the text
        ' box from driving each other in a loop.
        If dgParts.Focused Then
            txtPartNumber.Text = Me.DataGridIncrementalSearchWrapper.IncrementalSearchString
        End If
    End Sub

    Private Sub txtPartNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPartNumber.TextChanged
        If txtPartNumber.Focused Then
            Me.DataGridIncrementalSearchWrapper.IncrementalSearchFind(txtPartNumber.Text)
        End If
    End Sub

    ''' <summary>
    ''' A Nothing DataSource means the first query never succeeded, so this repeats the end of
    ''' Initialize. chkAutoRefresh also calls this with Nothing arguments.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnRefresh.Click
        Dim strErrorMessage As String
        If dgParts.DataSource Is Nothing Then
            strErrorMessage = Me.QueryParts()
            If strErrorMessage = "" Then
                Me.RefilterParts()
                Me.Initializing = False
                RaiseEvent InitializationComplete(Me, New System.EventArgs)
            End If
        Else
            strErrorMessage = RefilterParts()
        End If
        If strErrorMessage <> "" Then
            MessageBox.Show(strErrorMessage)
        End If
    End Sub
#End Region

#Region " View PDF"
    ''' <summary>
    ''' Maps cbxPdfType indexes 0 to 3 to the Pdf, PdfSubmittal, PdfInstall and PdfOther columns,
    ''' falling back to Pdf when the chosen one is empty. For example, a blank PdfInstall uses Pdf.
    ''' </summary>
    Private Function GetSelectedPdfFileName() As String
        Dim strPdfFileName As String = String.Empty

        Select Case cbxPdfType.SelectedIndex
            Case 0
                strPdfFileName = SwDataRow.GetStringValue(Me.SelectedDataRow, "Pdf", "", "")
            Case 1
                strPdfFileName = SwDataRow.GetStringValue(Me.SelectedDataRow, "PdfSubmittal", "", "")
            Case 2
                strPdfFileName = SwDataRow.GetStringValue(Me.SelectedDataRow, "PdfInstall", "", "")
            Case 3
                strPdfFileName = SwDataRow.GetStringValue(Me.SelectedDataRow, "PdfOther", "", "")
        End Select

        If strPdfFileName = String.Empty Then strPdfFileName = SwDataRow.GetStringValue(Me.SelectedDataRow, "Pdf", "", "")

        Return strPdfFileName
    End Function
    Private Sub btnViewPdf_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnViewPdf.Click
        Dim objPdfView As PdfView = New PdfView(DsGlobals)
        Dim strPdfFileNameOnly As String = GetSelectedPdfFileName()
        If strPdfFileNameOnly = String.Empty Then
            ' no pdf file set
            Exit Sub
        End If

        Dim strPdfFilePath As String
        ' With no configured local paths there is nowhere to search, so the user is told to set
        ' them.
        If objPdfView.LocalPaths.Count = 0 Then
            MessageBox.Show("The location of the PDF Files is not specified.  Select Tools->Options to select the path, or refer to the User's Guide for more information.", DsGlobals.Application.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        Else
            Me.Cursor = Cursors.WaitCursor
            ' DoEvents lets the wait cursor paint before the possibly slow file search, and
            ' restores it afterwards.
            System.Windows.Forms.Application.DoEvents()
            strPdfFilePath = objPdfView.FindPdfFile(strPdfFileNameOnly)
            Me.Cursor = Cursors.Default
            System.Windows.Forms.Application.DoEvents()

            If strPdfFilePath = "" Then
                MessageBox.Show("Unable to locate PDF File '" & strPdfFileNameOnly & "'", DsGlobals.Application.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If

        Dim errMsg As String
        errMsg = SwFile.ShowPdfFile(strPdfFilePath)
        If errMsg <> "" Then
            MessageBox.Show("Unable to show PDF File '" & strPdfFilePath & "': " & errMsg, DsGlobals.Application.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
    End Sub
#End Region

#Region " Generate filter where clause"
    ''' <summary>
    ''' Builds a SQL condition from the non-empty arguments only. Wildcards are then translated on
    ''' the whole clause: * becomes % and ? becomes _, inside the database name and MfgID too. With
    ''' every argument empty it returns "True", so callers can always AND it.
    ''' </summary>
    Public Shared Function GeneratePartNumberFilterWhereClause(ByVal strDatabaseName As String, ByVal strMfgID As String, ByVal strMfgPartNumberFilter As String, ByVal strPartLookupCodeFilter As String, ByVal strSoccBitmapFilter As String) As String
        Dim sbWhereClause As New StringBuilder
        If strDatabaseName <> String.Empty Then
            sbWhereClause.Append("(Parts.DatabaseName = " & SwString.StrSql(strDatabaseName) & ")")
        End If
        If strMfgID <> String.Empty Then
            If sbWhereClause.Length > 0 Then sbWhereClause.Append(" AND ")
            sbWhereClause.Append("(MfgID = " & SwString.StrSql(strMfgID) & ")")
        End If
        If strMfgPartNumberFilter <> String.Empty Then
            If sbWhereClause.Length > 0 Then sbWhereClause.Append(" AND ")
            sbWhereClause.Append("(MfgPartNumber LIKE " & SwString.StrSql(strMfgPartNumberFilter) & ")")
        End If
        If strPartLookupCodeFilter <> String.Empty Then
            If sbWhereClause.Length > 0 Then sbWhereClause.Append(" AND ")
            sbWhereClause.Append("(DsPartLookupCode LIKE " & SwString.StrSql(strPartLookupCodeFilter) & ")")
        End If
        If strSoccBitmapFilter <> String.Empty Then
            If sbWhereClause.Length > 0 Then sbWhereClause.Append(" AND ")
            sbWhereClause.Append("(SoccBitmap LIKE " & SwString.StrSql(strSoccBitmapFilter) & ")")
        End If
        If sbWhereClause.Length > 0 Then
            Dim strWhereClause As String = sbWhereClause.ToString
            strWhereClause = strWhereClause.Replace("*", "%")
            strWhereClause = strWhereClause.Replace("?", "_")
            Return "(" & strWhereClause & ")"
        Else
            Return "True"
        End If
    End Function
#End Region

#Region " Copy To Clipboard"
    ''' <summary>
    ''' Copies one named column of the selected row as text. Nothing happens when no row is
    ''' selected.
    ''' </summary>
    Private Sub CopyRowValueToClipboard(ByVal strFieldName As String)
        Dim oSelectedDataRow As DataRow = Me.DataGridIncrementalSearchWrapper.SelectedDataRow
        If Not oSelectedDataRow Is Nothing Then
            Dim strText As String = SwDataRow.GetStringValue(oSelectedDataRow, strFieldName, "", "")
            Clipboard.SetData(DataFormats.Text, strText)
        End If
    End Sub

    Private Sub mnuCopyEntireRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyEntireRow.Click
        Dim strData As String = Me.CopyEntireRowToClipboardGetData(vbTab)
        If strData <> String.Empty Then
            Clipboard.SetData(DataFormats.Text, strData)
        End If
    End Sub

    ''' <summary>
    ''' Only String and Double values are included. Other types, such as integers, Booleans or
    ''' DBNull, are skipped without a delimiter, so positions shift. A string containing quotes is
    ''' wrapped and its quotes doubled, so a"b becomes "a""b". Doubles are currency-formatted.
    ''' </summary>
    Private Function CopyEntireRowToClipboardGetData(ByVal strDelimiter As String) As String
        Dim drSelectedDataRow As DataRow = Me.DataGridIncrementalSearchWrapper.SelectedDataRow
        If Not drSelectedDataRow Is Nothing Then
            Dim sbText As New StringBuilder
            For Each field As Object In drSelectedDataRow.ItemArray
                If field.GetType Is GetType(String) Then
                    Dim strField As String = field.ToString
                    If sbText.Length > 0 Then
                        sbText.Append(strDelimiter)
                    End If
                    If InStr(strField, """") > 0 Then
                        strField = """" & strField.Replace("""", """""") & """"
                    End If
                    sbText.Append(strField)

                ElseIf field.GetType Is GetType(Double) Then
                    If sbText.Length > 0 Then
                        sbText.Append(strDelimiter)
                    End If
                    Dim strValue As String = SwString.StrFormatCurrency(field)
                    sbText.Append(strValue)
                End If
            Next
            Return sbText.ToString()
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Each menu item copies a fixed column of the selected row.
    ''' </summary>
    Private Sub mnuCopyPartNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyPartNumber.Click
        CopyRowValueToClipboard("MfgPartNumber")
    End Sub

    Private Sub mnuCopyDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyDescription.Click
        CopyRowValueToClipboard("Description")
    End Sub
    Private Sub mnuCopyMfgPrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyMfgPrice.Click
        CopyRowValueToClipboard("MfgListPrice")
    End Sub
    Private Sub mnuCopyVendorPrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyVendorPrice.Click
        CopyRowValueToClipboard("VendorPrice")
    End Sub
#End Region

End Class
