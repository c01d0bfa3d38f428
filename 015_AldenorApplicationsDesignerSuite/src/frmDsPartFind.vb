' Loads parts into a data grid and lets the user narrow them, pick one, view its PDF or copy its
' values. Rows come from the parts database, or from a table a derived form supplies. Rows are
' fetched once by QueryParts and then narrowed in memory by RefilterParts, which sets a DataView
' row filter built from the filter controls. Initialize must run before anything else: it creates
' the incremental-search wrapper, loads ini settings, loads the data and then clears Initializing,
' so filter events refilter only after that. Derived forms shape the behaviour through overridable
' hooks: GetQueryPartsInfo feeds GetQueryPartsSql and GetQueryPartsTableStyle, GetFilterConditions
' adds row-filter terms, and AddFilterControlListener connects their own controls to refiltering.
' A pick is reported through SelectButtonClicked, which a listener can cancel to keep the form
' open.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic
Imports Aldenor.Applications.DesignerSuite.DsGlobals
Imports Aldenor.Data
Imports Aldenor.Data.SwDataColumn
Imports Aldenor.Data.SwDataRow
Imports Aldenor.Data.SwDataTable
Imports Aldenor.Data.SwDbTable
Imports Aldenor.DbManager
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Types.SmallTypes
Imports Aldenor.Types.SwArrayList
Imports Aldenor.Types.SwByte
Imports Aldenor.Types.SwDate
Imports Aldenor.Types.SwDouble
Imports Aldenor.Types.SwFileSize
Imports Aldenor.Types.SwInteger
Imports Aldenor.Types.SwSingle
Imports Aldenor.Types.SwString
Imports Aldenor.Windows.Forms
Imports Aldenor.Windows.Forms.SwMouse
Imports Aldenor.Windows.Forms.SwToolTip

Partial Public Class frmDsPartFind
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Declared WithEvents so its SelectedRowChanged and IncrementalSearchStringChanged events
    ''' reach the Handles methods below. It is created only in Initialize, so SelectedDataRow, the
    ''' EnableOkButton setter, RefilterParts and the copy menus must not run before Initialize.
    ''' </summary>
    Private WithEvents mvarDataGridIncrementalSearchWrapper As SwDataGridIncrementalSearchWrapper
    Private mvarDsGlobals As DsGlobals
    Public Property DsGlobals() As DsGlobals
        Get
            Return mvarDsGlobals
        End Get
        Set(ByVal Value As DsGlobals)
            mvarDsGlobals = Value
        End Set
    End Property

    Private mvarDbParts As PartsDb
    Private mvarDbPartProps As PartPropsDb
    Private mvarDsShape As DsShape
    Public Property Shape() As DsShape
        Get
            Return mvarDsShape
        End Get
        Set(ByVal Value As DsShape)
            mvarDsShape = Value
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
    ''' Nothing until QueryParts first binds a view to the grid; DirectCast throws if anything other
    ''' than a DataView is bound.
    ''' </summary>
    Public ReadOnly Property DataView() As DataView
        Get
            Return DirectCast(dgParts.DataSource, DataView)
        End Get
    End Property

    ''' <summary>
    ''' Starts True so that the checkbox and combobox changes made inside Initialize, which raise
    ''' their changed events, do not call RefilterParts before any data is loaded. It is cleared by
    ''' Initialize, or by the first successful load from btnRefresh_Click.
    ''' </summary>
    Private mvarInitializing As Boolean = True
    Public Property Initializing() As Boolean
        Get
            Return mvarInitializing
        End Get
        Set(ByVal Value As Boolean)
            mvarInitializing = Value
        End Set
    End Property

    ''' <summary>
    ''' Delegates to the search wrapper, so it returns the row under the grid's current selection as
    ''' the wrapper tracks it.
    ''' </summary>
    Public ReadOnly Property SelectedDataRow() As DataRow
        Get
            Return DataGridIncrementalSearchWrapper.SelectedDataRow
        End Get
    End Property

    'If BrowsePartsOnly is specified, then the Ok (selection) button of this form
    'is not visible and there is no way for the user to select a part and close the form.
    Private mvarBrowsePartsOnly As Boolean
    ''' <summary>
    ''' Setting True hides both dialog buttons, clears the tested-parts filter and moves the reset
    ''' button into the cancel button's place. Setting False restores none of these.
    ''' </summary>
    Public Property BrowsePartsOnly() As Boolean
        Get
            Return mvarBrowsePartsOnly
        End Get
        Set(ByVal Value As Boolean)
            mvarBrowsePartsOnly = Value
            If Value Then
                btnOk.Visible = False
                btnCancel.Visible = False
                ' Raises CheckedChanged, which refilters only if auto-refresh is on and
                ' initialization has finished.
                chkTestedParts.Checked = False
                ' Right-aligns the reset button with the hidden cancel button. For example, with
                ' Cancel at Left 300 and Width 75 and the reset button 90 wide, the reset button's
                ' Left becomes 285.
                btnResetFilters.Left = btnCancel.Left + btnCancel.Width - btnResetFilters.Width
            End If
        End Set
    End Property

    Public Property OkButtonVisible() As Boolean
        Get
            Return btnOk.Visible
        End Get
        Set(ByVal Value As Boolean)
            btnOk.Visible = Value
        End Set
    End Property
    'The value of mvarEnableOkButton is set to false when we are doing schedule management and the
    '   high-level form determines that the user has not selected a schedule.
    Private mvarEnableOkButton As Boolean = True
    ''' <summary>
    ''' Turning it off disables OK at once. Turning it back on does not simply enable OK; it enables
    ''' OK only when the wrapper reports a selected row (index 0 or more). OnSelectedRowChange also
    ''' ANDs this flag into every later enable decision.
    ''' </summary>
    Public Property EnableOkButton() As Boolean
        Get
            Return mvarEnableOkButton
        End Get
        Set(ByVal Value As Boolean)
            mvarEnableOkButton = Value
            If Not Value Then
                btnOk.Enabled = False
            Else
                Dim intSelectedRow As Integer = DataGridIncrementalSearchWrapper.SelectedRow
                btnOk.Enabled = intSelectedRow >= 0
            End If
        End Set
    End Property

    Private mvarScheduleManagerForm As frmDsScheduleManager
    Public Property ScheduleManagerForm() As frmDsScheduleManager
        Get
            Return mvarScheduleManagerForm
        End Get
        Set(ByVal Value As frmDsScheduleManager)
            mvarScheduleManagerForm = Value
        End Set
    End Property


    Private mvarFixedPropertyValues As SwParameterCollection
    Public Property FixedPropertyValues() As SwParameterCollection
        Get
            Return mvarFixedPropertyValues
        End Get
        Set(ByVal Value As SwParameterCollection)
            ' Each new collection calls ResetCustomFilterControls, which lets an override re-set
            ' its own filter controls; the base version does nothing.
            mvarFixedPropertyValues = Value
            ResetCustomFilterControls()
        End Set
    End Property

    Public Event InitializationComplete(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' The order matters. The wrapper must exist before RefilterParts resets its selection. DbParts
    ''' must be set before PopulateStaticListBoxes, which reads mvarDbParts. The checkboxes are set
    ''' while Initializing is still True, so they do not refilter early. If QueryParts fails, its
    ''' error is returned, Initializing stays True and InitializationComplete is not raised; the
    ''' grid then has no data source, so the Refresh button retries the full load.
    ''' </summary>
    Public Function Initialize(ByVal dsGlobals As DsGlobals) As String
        Initializing = True
        Me.DsGlobals = dsGlobals
        ' MfgPartNumber is the column the wrapper searches as the user types, and it is also the
        ' column the SQL orders by.
        DataGridIncrementalSearchWrapper = New Aldenor.Windows.Forms.SwDataGridIncrementalSearchWrapper(dgParts, "MfgPartNumber")

        LoadDialogParametersFromIni()
        DbPartProps = New PartPropsDb(dsGlobals)
        DbParts = Me.DsGlobals.Application.PartsDb
        PopulateStaticListBoxes()
        cbxPdfType.SelectedIndex = 0
        ' Any stored integer above 0 turns the filter on. A missing key reads as 0 and leaves it
        ' off.
        chkTopParts.Checked = (dsGlobals.Application.IniFile.ReadInteger("misc", "TopParts", 0) > 0)
        chkTestedParts.Checked = (dsGlobals.Application.IniFile.ReadInteger("misc", "TestedParts", 0) > 0)

        Dim strError As String
        strError = QueryParts()
        If strError <> "" Then Return strError
        RefilterParts()
        Initializing = False
        RaiseEvent InitializationComplete(Me, New EventArgs)
        Return strError
    End Function

    ''' <summary>
    ''' The helper saves the settings shared by all dialogs and returns this form's key prefix. Only
    ''' the auto-refresh setting is stored under that prefix here.
    ''' </summary>
    Private Sub SaveDialogParametersToIni()
        Dim strPrefix As String
        strPrefix = DsGlobals.SaveDialogParametersToIni(Me)
        With DsGlobals.Application.IniFile
            .WriteEntry("Dialogs", strPrefix & "AutoRefresh", chkAutoRefresh.Checked.ToString)
        End With

    End Sub

    ''' <summary>
    ''' Mirrors the save. The checkbox's current state is the default when no key has been stored
    ''' yet.
    ''' </summary>
    Private Sub LoadDialogParametersFromIni()
        Dim strPrefix As String
        strPrefix = DsGlobals.LoadDialogParametersFromIni(Me)
        With DsGlobals.Application.IniFile
            chkAutoRefresh.Checked = .ReadBoolean("Dialogs", strPrefix & "AutoRefresh", chkAutoRefresh.Checked)
        End With
    End Sub

    ''' <summary>
    ''' The Cancel button hides the form rather than closing it, which is why btnCancel_Click saves
    ''' the settings itself as well.
    ''' </summary>
    Private Sub frmDsPartFind_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        SaveDialogParametersToIni()
    End Sub

    Public Event SelectButtonClicked(ByVal sender As Object, ByVal e As CancelEventArgs)
    ''' <summary>
    ''' Setting DialogResult closes a modally shown form. Hide also covers a form shown modeless,
    ''' where DialogResult alone does not close it.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        'Raise the SelectButtonClicked event.  If the interested party wishes to stick around (needs more
        '       options selected), they will set e.Cancel 
        Dim ceTemp As New CancelEventArgs()
        RaiseEvent SelectButtonClicked(Me, ceTemp)
        If ceTemp.Cancel Then Return

        DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Acts as the OK button, but only when OK itself could be used: in browse-only mode or with OK
    ''' disabled, the double-click does nothing.
    ''' </summary>
    Private Sub dgParts_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgParts.DoubleClick
        If BrowsePartsOnly Then Return
        If Not btnOk.Enabled Then Return

        Dim ceTemp As New CancelEventArgs()
        RaiseEvent SelectButtonClicked(Me, ceTemp)
        If ceTemp.Cancel Then Return

        DialogResult = DialogResult.OK
        ' This condition returns only when a schedule manager form is set and its
        ' ShowScheduleManagerForm is False. In that case the form stays visible with DialogResult
        ' already OK. Without a schedule manager, or when the property is True, the form hides.
        ' btnOk_Click does not make this check.
        If Not (ScheduleManagerForm Is Nothing OrElse ScheduleManagerForm.ShowScheduleManagerForm) Then
            Return
        End If
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        SaveDialogParametersToIni()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The base version returns an empty query, so PopulateStaticListBoxes leaves cbxManufacturer
    ''' unfilled; overrides supply the query that fills it.
    ''' </summary>
    Public Overridable Function GetManufacturerListboxQuery() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' These helpers are for ResetCustomFilterControls overrides. A combobox goes back to its first
    ''' item, and is left as it is when it has no items.
    ''' </summary>
    Public Sub ResetFilterControl(ByVal cbx As ComboBox)
        If cbx.Items.Count > 0 Then cbx.SelectedIndex = 0
    End Sub
    Public Sub ResetFilterControl(ByVal chk As CheckBox)
        chk.Checked = False
    End Sub
    Public Sub ResetFilterControl(ByVal nud As NumericUpDown, ByVal decValue As Decimal)
        nud.Value = decValue
    End Sub
    Public Overridable Function PopulateCustomStaticListBoxes() As String
        Return String.Empty
    End Function

    Public Overridable Function ResetCustomFilterControls() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Assumes cbxManufacturer has at least one item. Each reset control raises its own changed
    ''' event, so with auto-refresh on the grid is refiltered once per control that actually
    ''' changes, not once overall.
    ''' </summary>
    Private Sub btnResetFilters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetFilters.Click
        cbxManufacturer.SelectedIndex = 0
        txtPartNumber.Text = ""
        chkTestedParts.Checked = False
        chkTopParts.Checked = False
        ResetCustomFilterControls()
    End Sub

    ''' <summary>
    ''' Returns the error string from PopulateCustomStaticListBoxes, which is empty in the base
    ''' version. The manufacturer fill itself reports nothing back.
    ''' </summary>
    Public Function PopulateStaticListBoxes() As String

        Dim strQuery As String
        strQuery = GetManufacturerListboxQuery()
        If strQuery <> "" Then
            mvarDbParts.PopulateComboboxWithMfg(cbxManufacturer, strQuery, PartsDb.PopulateComboboxEmptyText.Any)
        End If
        Return PopulateCustomStaticListBoxes()
    End Function

    ''' <summary>
    ''' Every filter change event ends up here. The grid is refiltered only when auto-refresh is on
    ''' and Initialize has finished; otherwise the user must press Refresh.
    ''' </summary>
    Public Sub OnFilterValueChanged()
        If chkAutoRefresh.Checked AndAlso Not Initializing Then
            RefilterParts()
        End If
    End Sub

    Public Event MfgSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Outside listeners run before the refilter. Any filter controls they change are therefore
    ''' already set when RefilterParts reads them, although those changes may trigger refilters of
    ''' their own.
    ''' </summary>
    Private Sub cbxManufacturer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxManufacturer.SelectedIndexChanged
        RaiseEvent MfgSelectedIndexChanged(sender, e)
        OnFilterValueChanged()
    End Sub

    ''' <summary>
    ''' The Refresh button is usable only while auto-refresh is off. Turning auto-refresh on
    ''' refreshes at once, so the grid catches up with filters changed while it was off. This does
    ''' not happen during the ini load in Initialize.
    ''' </summary>
    Private Sub chkAutoRefresh_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoRefresh.CheckedChanged
        btnRefresh.Enabled = Not chkAutoRefresh.Checked
        If chkAutoRefresh.Checked AndAlso Not Initializing Then btnRefresh_Click(Nothing, Nothing)
    End Sub

    Private Sub FilterControl_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        'This Private Sub will respond to filter change events for any
        '   user control that we call AddFilterControlListener() on.
        OnFilterValueChanged()
    End Sub
    ''' <summary>
    ''' Derived forms call these overloads for their extra filter controls. AddHandler attaches one
    ''' more handler on each call, so registering a control twice makes each change refilter twice.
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

    Private Sub chkTestedParts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTestedParts.CheckedChanged
        OnFilterValueChanged()
    End Sub


    Private Sub chkTopParts_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTopParts.CheckedChanged
        OnFilterValueChanged()
    End Sub

    ''' <summary>
    ''' Converted to the Boolean Display flag by the QueryPartsField constructor.
    ''' </summary>
    Public Enum QueryPartsDisplay
        Display
        DoNotDisplay
    End Enum

    ''' <summary>
    ''' PartsTable columns are selected as qryParts.&lt;field&gt;, and SubTable columns as
    ''' [SubTableName].&lt;field&gt;.
    ''' </summary>
    Public Enum QueryPartsFromTable
        PartsTable = 1
        SubTable = 2
    End Enum

    Public Enum QueryPartsJoinType
        None

        'Joins _PropertyValues_Integer on the sub table's field.
        'Adds a field <fieldName>DisplayText which is the PropertyDisplayText for this property value.
        IntegerPropertyValue

        'Calculated fields are selected using their Formula (0.0001 for a Double field without a Formula,
        '   an empty string for a String field).
        '   They do not appear in a WHERE clause or JOIN condition, or as ORDER BY fields.
        DoubleCalculated
        StringCalculated
    End Enum

    ''' <summary>
    ''' The constructor never assigns NullText, so it stays Nothing unless set afterwards. Formula
    ''' is read only for DoubleCalculated fields.
    ''' </summary>
    Public Structure QueryPartsField
        Public FieldName As String
        Public FromTable As QueryPartsFromTable
        Public Display As Boolean
        Public JoinType As QueryPartsJoinType
        Public Formula As String
        Public NullText As String
        ''' <summary>
        ''' Example: New QueryPartsField("Finish", SubTable, Display, IntegerPropertyValue) selects
        ''' [Sub].Finish plus PV_Finish.PropertyDisplayText AS FinishDisplayText. The grid column
        ''' for it is mapped to FinishDisplayText.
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
    ''' If DataTable is already filled, QueryParts skips the database and shows that table.
    ''' Otherwise GetQueryPartsSql builds the query from the other members. The For Each loops in
    ''' both GetQueryPartsSql and GetQueryPartsTableStyle require Fields to be non-Nothing.
    ''' </summary>
    Public Structure QueryPartsInfo
        Public Fields As ArrayList 'List of QueryPartsField objects
        Public SubTableName As String
        Public PartClassNames() As String 'Used to determine PropertyID of JOINed fields
        Public WhereClauses As ArrayList 'Strings
        Public DataTable As DataTable
    End Structure

    ''' <summary>
    ''' The base returns an empty structure whose Fields is Nothing, so a form that loads parts must
    ''' override this.
    ''' </summary>
    Public Overridable Function GetQueryPartsInfo() As QueryPartsInfo
        Return New QueryPartsInfo
    End Function

    Public Event QueryPartsComplete(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Loads the rows, rebuilds the grid's table style, and binds a fresh DataView with no row
    ''' filter; callers run RefilterParts afterwards to apply the filters. It returns an empty
    ''' string on success, or the error from opening the connection or running the query.
    ''' </summary>
    Public Function QueryParts() As String

        Dim strError As String = String.Empty
        Dim blnFindSucceeded As Boolean
        Debug.WriteLine(CStr(Now) & "  QueryParts(): Starting")
        Dim info As QueryPartsInfo
        info = GetQueryPartsInfo()

        If info.DataTable Is Nothing Then
            Dim strSQL As String = GetQueryPartsSql(info)
            ' Open returns Nothing and fills strError on failure. The flag it sets is handed back
            ' to Close so the close matches the open.
            Dim dbCommand As SwDbCommand = DbParts.PartsDbConnection.Open(blnFindSucceeded, strError)
            If dbCommand Is Nothing Then Return strError

            Me.Cursor = Cursors.WaitCursor
            Debug.WriteLine(CStr(Now) & "  QueryParts(): Executing Query")
            ' The table is named Parts because the table style's MappingName is Parts, and a
            ' DataGrid applies a style only to the table with that name. A DataTable supplied by
            ' an override needs the same name.
            info.DataTable = dbCommand.ExecuteDataTable(strSQL, "Parts", strError)
            ' A failed query is only logged here. The cursor is restored and the connection closed
            ' before the Nothing check returns the error.
            If strError <> String.Empty Then Debug.WriteLine(CStr(Now) & "  QueryParts(): Executing Query - Error: " & StrSqlErrorMsg("", strError, strSQL))
            Debug.WriteLine(CStr(Now) & "  QueryParts(): Executing Query - Complete")
            Me.Cursor = Cursors.Default
            DbParts.PartsDbConnection.Close(blnFindSucceeded)
            If info.DataTable Is Nothing Then Return strError
        End If

        Debug.WriteLine(CStr(Now) & "  QueryParts(): Creating TableStyle")
        Dim tableStyle As DataGridTableStyle = GetQueryPartsTableStyle(info)

        ' Clears every old style, so the grid never holds two styles mapped to Parts.
        While dgParts.TableStyles.Count > 0
            dgParts.TableStyles.RemoveAt(0)
        End While
        dgParts.TableStyles.Add(tableStyle)
        Debug.WriteLine(CStr(Now) & "  QueryParts(): Autofitting Data")

        SwDataGrid.AutoFitDataGrid(dgParts, info.DataTable, 20, 0, 40)
        Debug.WriteLine(CStr(Now) & "  QueryParts(): Creating DataView")
        ' A new view is made on each load, so any earlier RowFilter is gone until RefilterParts
        ' runs again.
        Dim dv As New DataView(info.DataTable)
        Debug.WriteLine(CStr(Now) & "  QueryParts(): Binding DataView")
        dgParts.DataSource = dv
        lblMatchCount.Text = "Matches: " & dv.Count.ToString
        RaiseEvent QueryPartsComplete(Me, New EventArgs)
        Debug.WriteLine(CStr(Now) & "  QueryParts(): Done")
        Return strError
    End Function

    ''' <summary>
    ''' Builds SELECT, FROM, WHERE and ORDER BY from info. Calculated fields select a constant or a
    ''' formula. IntegerPropertyValue fields also add a joined display-text column. Every query
    ''' keeps only rows with VendorPartIsNotForSale = 0 and is ordered by qryParts.MfgPartNumber.
    ''' </summary>
    Public Overridable Function GetQueryPartsSql(ByVal info As QueryPartsInfo) As String

        Dim strWhereClause As String
        Dim strHeadSQL As String, strFromSQL As String

        Dim sbFieldList As New StringBuilder
        Dim strGroupSQL As String, strOrderSQL As String
        For Each field As QueryPartsField In info.Fields
            If sbFieldList.Length > 0 Then sbFieldList.Append(", ")
            ' Calculated fields skip the table prefix entirely. A Double with no Formula becomes
            ' the literal 0.0001, and a String becomes an empty literal. This gives each
            ' calculated field its column, with a value to fill in later.
            If field.JoinType = QueryPartsJoinType.DoubleCalculated Then
                If field.Formula = "" Then
                    sbFieldList.Append("0.0001 AS " & field.FieldName)
                Else
                    sbFieldList.Append(field.Formula & " AS " & field.FieldName)
                End If
            ElseIf field.JoinType = QueryPartsJoinType.StringCalculated Then
                sbFieldList.Append("'' AS " & field.FieldName)
            ElseIf field.FromTable = QueryPartsFromTable.PartsTable Then
                sbFieldList.Append("qryParts." & field.FieldName)
            ElseIf field.FromTable = QueryPartsFromTable.SubTable Then
                sbFieldList.Append("[" & info.SubTableName & "]." & field.FieldName)
            End If
            ' This is checked separately from the branch above, so a SubTable field with an
            ' integer join emits its raw value and then, after a comma, its DisplayText column.
            If field.JoinType = QueryPartsJoinType.IntegerPropertyValue Then
                sbFieldList.Append(", PV_" & field.FieldName & ".PropertyDisplayText AS " & field.FieldName & "DisplayText")
            End If

        Next
        strHeadSQL = "SELECT " & sbFieldList.ToString

        ' Collects the integer-joined fields once, because both the parenthesis count and the join
        ' list depend on them.
        Dim alJoinFields As New ArrayList
        For Each field As QueryPartsField In info.Fields
            If field.JoinType = QueryPartsJoinType.IntegerPropertyValue Then alJoinFields.Add(field)
        Next

        If info.SubTableName <> "" Then
            ' Uses nested-parenthesis join syntax. One "(" is opened for the sub-table join and
            ' one for each integer join, and each join closes one ")". For example, two integer
            ' joins give FROM (((Sub LEFT JOIN qryParts ON ...) LEFT JOIN ... AS PV_A ON ...) LEFT
            ' JOIN ... AS PV_B ON ...). The integer joins are written against the sub table, so
            ' they assume SubTableName is set.
            strFromSQL = " FROM " & StrRepeat("(", alJoinFields.Count + 1) _
                         & info.SubTableName & " LEFT JOIN qryParts ON [" & info.SubTableName & "].MfgID = qryParts.MfgID AND [" & info.SubTableName & "].MfgPartNumber = qryParts.MfgPartNumber)"
        Else
            strFromSQL = " FROM qryParts"
        End If

        strWhereClause = " WHERE VendorPartIsNotForSale = 0"
        For Each field As QueryPartsField In alJoinFields
            Dim strPropertyName As String
            Dim intPropertyId As Integer
            strPropertyName = field.FieldName
            ' The join matches on the value alone, which can pair a row with entries of several
            ' properties. The PropertyID test added to WHERE keeps only this property's entry.
            ' Because that test sits in WHERE, a row with no matching entry drops out of the
            ' result.
            strFromSQL &= " LEFT JOIN _PropertyValues_Integer AS PV_" & strPropertyName & _
                                        " ON [" & info.SubTableName & "]." & strPropertyName & _
                                            " = PV_" & strPropertyName & ".PropertyValue)"
            ' The property is looked up by field name within info.PartClassNames, so each
            ' integer-joined field name must be a property name of those classes.
            intPropertyId = DbParts.FindPropertyIdByName(info.PartClassNames, strPropertyName, "")
            strWhereClause &= " AND PV_" & strPropertyName & ".PropertyID = " & intPropertyId.ToString
        Next

        ' Extra clauses from the override are ANDed in as written. WhereClauses may be Nothing.
        If Not info.WhereClauses Is Nothing Then
            For Each strWhere As String In info.WhereClauses
                strWhereClause &= " AND " & strWhere
            Next
        End If
        strOrderSQL = " ORDER BY qryParts.MfgPartNumber"

        Dim strSql As String
        strSql = strHeadSQL & strFromSQL & strWhereClause & strOrderSQL
        Debug.WriteLine("" & vbTab & "GetQueryPartsSql():  IntegerProperty JOIN Count = " & alJoinFields.Count.ToString)
        Debug.Write("" & vbTab & "GetQueryPartsSql():  JOIN Fields: ")
        For Each field As QueryPartsField In alJoinFields
            Debug.Write(field.FieldName & "  ")
        Next
        Debug.WriteLine(String.Empty)
        Debug.WriteLine("" & vbTab & "GetQueryPartsSql():  SQL = " & strSql)
        Return strSql
    End Function

    ''' <summary>
    ''' Builds one read-only column per field whose Display flag is set. Hidden fields stay in the
    ''' DataTable, so row filters can still use them. Header, format and column kind come from the
    ''' library property found by field name within PartClassNames. A field with no such property
    ''' gets a plain text column with no caption set.
    ''' </summary>
    Public Overridable Function GetQueryPartsTableStyle(ByVal info As QueryPartsInfo) As DataGridTableStyle
        Dim gridTableStyle As New DataGridTableStyle
        gridTableStyle.MappingName = "Parts"
        gridTableStyle.RowHeadersVisible = False
        gridTableStyle.AlternatingBackColor = Color.FromArgb(245, 245, 245)
        For Each field As QueryPartsField In info.Fields
            If field.Display Then
                Dim dbPropertyName As String
                Dim dataGridColumn As DataGridColumnStyle
                Dim qProperty As QLibProperty
                dbPropertyName = field.FieldName
                ' Integer-joined fields show their joined text, not the stored integer.
                If field.JoinType = QueryPartsJoinType.IntegerPropertyValue Then
                    dbPropertyName &= "DisplayText"
                End If
                qProperty = DbParts.QLib.GetPropertyByFullName(info.PartClassNames, field.FieldName)

                If Not qProperty Is Nothing AndAlso qProperty.Type = SwVariantType.Boolean Then
                    dataGridColumn = New SwDataGridReadOnlyBooleanColumn
                Else
                    dataGridColumn = New SwDataGridReadOnlyColumn
                End If

                dataGridColumn.MappingName = dbPropertyName
                dataGridColumn.ReadOnly = True
                If Not qProperty Is Nothing Then
                    dataGridColumn.HeaderText = qProperty.Caption
                    ' The DirectCast assumes the plain read-only column derives from
                    ' DataGridTextBoxColumn. Single values get the property's format string, right
                    ' alignment, and " ." appended to the header.
                    If qProperty.Type = SwVariantType.Single Then
                        DirectCast(dataGridColumn, DataGridTextBoxColumn).Format = qProperty.FormatString
                        dataGridColumn.Alignment = HorizontalAlignment.Right
                        dataGridColumn.HeaderText = qProperty.Caption & " ."
                    End If
                End If
                gridTableStyle.GridColumnStyles.Add(dataGridColumn)
            End If
        Next
        Return gridTableStyle
    End Function

    ''' <summary>
    ''' An item whose ValueText is empty, such as an "any" entry, adds no term. Otherwise the
    ''' manufacturer ID is compared as a quoted string, for example MfgId = '12'.
    ''' </summary>
    Private Sub AddMfgRowFilterCondition(ByVal alRowFilters As ArrayList, ByVal cbx As ComboBox)
        Dim strManufacturerId As String
        Dim lbiItem As SwListBoxItem = cbx.SelectedItem
        If Not lbiItem Is Nothing Then
            strManufacturerId = lbiItem.ValueText
            If strManufacturerId <> String.Empty Then
                alRowFilters.Add("MfgId = '" & strManufacturerId & "'")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Text that does not parse becomes 0, and only values above 0 add a term, so 0, negatives,
    ''' blanks and text all mean no restriction. Example: ValueText "3" with property Color adds
    ''' Color = 3.
    ''' </summary>
    Public Sub AddRowFilterCondition(ByVal alRowFilters As ArrayList, ByVal cbx As ComboBox, ByVal strPropertyName As String)
        Dim intValue As Integer
        Dim lbiItem As SwListBoxItem = cbx.SelectedItem
        If Not lbiItem Is Nothing Then
            intValue = SwInteger.Parse(lbiItem.ValueText, 0, "")
            If intValue > 0 Then
                alRowFilters.Add(strPropertyName & " = " & intValue.ToString)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Like the overload above, but a positive value can be swapped for a whole expression taken
    ''' from strSpecialCases. Example: with strSpecialCases "5:Size IS NULL", choosing 5 adds Size
    ''' IS NULL, while choosing 3 adds Prop = 3.
    ''' </summary>
    Public Sub AddRowFilterCondition(ByVal alRowFilters As ArrayList, ByVal cbx As ComboBox, ByVal strPropertyName As String, ByVal strSpecialCases As String)
        Dim intValue As Integer
        Dim lbiItem As SwListBoxItem = cbx.SelectedItem
        If Not lbiItem Is Nothing Then
            Dim strValueAsStringOrEmpty As String
            intValue = SwInteger.Parse(lbiItem.ValueText, 0, "")
            strValueAsStringOrEmpty = GetRowFilterSpecialCase(strSpecialCases, intValue)
            If intValue > 0 Then
                If strValueAsStringOrEmpty <> String.Empty Then
                    alRowFilters.Add(strValueAsStringOrEmpty)
                Else
                    alRowFilters.Add(strPropertyName & " = " & intValue.ToString)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Splits the string on ";" between entries and ":" inside each entry, then looks up the
    ''' value's decimal text. It returns an empty string when there is no entry for that value.
    ''' </summary>
    Private Function GetRowFilterSpecialCase(ByVal strSpecialCases As String, ByVal intValue As Integer) As String
        Dim parmCollSpecialCases As SwParameterCollection
        parmCollSpecialCases = SwParameterCollection.FromString(strSpecialCases, ";", ":")
        Return parmCollSpecialCases.GetParameterString(intValue.ToString, "")
    End Function

    ''' <summary>
    ''' A checked box adds "= True". An unchecked box adds "= False" only when the flag asks for it;
    ''' otherwise it adds no term. RefilterParts passes False, so an unchecked Top Parts box shows
    ''' all parts, not only the other parts.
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
    ''' The switch combobox chooses which property the value combobox filters. Example: with A = 1
    ''' for MinWidth and B = 2 for MaxWidth, switch 2 with value 30 adds MaxWidth = 30. Any other
    ''' switch value adds nothing.
    ''' </summary>
    Public Sub AddRowFilterCondition(ByVal alRowFilters As ArrayList, ByVal cbxValue As ComboBox, ByVal cbxSwitchValue As ComboBox, ByVal intSwitchValueA As Integer, ByVal strPropertyNameA As String, ByVal intSwitchValueB As Integer, ByVal strPropertyNameB As String)
        Dim intSwitchValue As Integer
        intSwitchValue = GetFilterComboboxIntegerValue(cbxSwitchValue)
        If intSwitchValue = intSwitchValueA Then
            AddRowFilterCondition(alRowFilters, cbxValue, strPropertyNameA)
        ElseIf intSwitchValue = intSwitchValueB Then
            AddRowFilterCondition(alRowFilters, cbxValue, strPropertyNameB)
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 both when nothing is selected and when the text does not parse, which callers
    ''' treat as no filter.
    ''' </summary>
    Public Function GetFilterComboboxIntegerValue(ByVal cbx As ComboBox) As Integer

        Dim lbiItem As SwListBoxItem = cbx.SelectedItem
        If lbiItem Is Nothing Then Return 0
        Return SwInteger.Parse(lbiItem.ValueText, 0, "")
    End Function
    ''' <summary>
    ''' Same pattern for doubles: returns 0 when nothing is selected or the text does not parse.
    ''' </summary>
    Public Function GetFilterComboboxDoubleValue(ByVal cbx As ComboBox) As Double

        Dim lbiItem As SwListBoxItem = cbx.SelectedItem
        If lbiItem Is Nothing Then Return 0
        Return SwDouble.Parse(lbiItem.ValueText, 0)
    End Function
    ''' <summary>
    ''' The base adds nothing. Overrides append DataView RowFilter expressions, which RefilterParts
    ''' joins with AND.
    ''' </summary>
    Public Overridable Sub GetFilterConditions(ByVal alRowFilters As ArrayList)
    End Sub

    ''' <summary>
    ''' Narrows the bound rows in memory without querying the database again. For example,
    ''' manufacturer 12 with Top Parts checked gives MfgId = '12' AND IsTopPart = True. The columns
    ''' named here must exist in the loaded table. It returns String.Empty on every path.
    ''' </summary>
    Public Function RefilterParts() As String
        Dim strError As String = String.Empty
        Dim dv As DataView
        Dim strRowFilter As String
        Dim alRowFilters As ArrayList

        alRowFilters = New ArrayList
        AddMfgRowFilterCondition(alRowFilters, cbxManufacturer)
        AddRowFilterCondition(alRowFilters, chkTopParts, "IsTopPart", False)
        AddRowFilterCondition(alRowFilters, chkTestedParts, "IsTestedPart", False)

        'Do not filter on MarketingStatus or ProductionStatus, since we don't want to limit the creation of a schedule entry.
        'Filtering on MarketingStatus and ProductionStatus belongs in the High-Level product (The designer application)
        '   If the user is not using Designer.
        GetFilterConditions(alRowFilters)
        ' An empty list joins to an empty string, which clears the view's filter and shows every
        ' row.
        strRowFilter = String.Join(" AND ", SwArrayList.ToArrayOfString(alRowFilters))

        ' The view is Nothing before the first successful QueryParts; then only the selection
        ' reset below runs.
        dv = DirectCast(dgParts.DataSource, DataView)
        If Not dv Is Nothing Then
            Try
                ' A filter expression that fails, for example one naming a column missing from the
                ' query, is ignored. The match count below is still updated. The grid is unbound
                ' meanwhile and bound again: it takes the refiltered view as a new one (Mono's grid
                ' fails on a view going from no rows to some and then ignores every selection).
                dgParts.DataSource = Nothing
                dv.RowFilter = strRowFilter
            Catch ex As Exception
                'One of the fields is probably invalid
            End Try
            dgParts.DataSource = dv
            lblMatchCount.Text = "Matches: " & dv.Count.ToString
        End If
        ' Clears the selection after each refilter, because the earlier row index may now point at
        ' a different row or none.
        DataGridIncrementalSearchWrapper.SelectedRow = -1

        Return strError
    End Function

    Private Sub mvarDataGridWrapper_SelectedRowChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mvarDataGridIncrementalSearchWrapper.SelectedRowChanged
        OnSelectedRowChange()
    End Sub

    ''' <summary>
    ''' OK needs both a selected row and EnableOkButton. View PDF also needs a non-blank file name,
    ''' after the fallback in GetSelectedPdfFileName. Overrides can add their own enabling rules.
    ''' </summary>
    Public Overridable Sub OnSelectedRowChange()
        Dim intSelectedRow As Integer = DataGridIncrementalSearchWrapper.SelectedRow
        btnOk.Enabled = intSelectedRow >= 0 And EnableOkButton
        If Not SelectedDataRow Is Nothing Then
            Dim strPdfFileName As String
            strPdfFileName = GetSelectedPdfFileName()
            btnViewPdf.Enabled = (intSelectedRow >= 0) AndAlso (strPdfFileName.Trim <> "")
        Else
            btnViewPdf.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' This handler and the one below keep the search text and the textbox in step, each only while
    ''' its own control has focus. Typing in the grid updates the box without searching again, and
    ''' typing in the box searches the grid without overwriting the box from the grid's side.
    ''' </summary>
    Private Sub mvarDataGridWrapper_IncrementalSearchStringChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mvarDataGridIncrementalSearchWrapper.IncrementalSearchStringChanged
        If dgParts.Focused Then txtPartNumber.Text = DataGridIncrementalSearchWrapper.IncrementalSearchString
    End Sub

    Private Sub txtPartNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPartNumber.TextChanged
        If txtPartNumber.Focused Then DataGridIncrementalSearchWrapper.IncrementalSearchFind(txtPartNumber.Text)
    End Sub

    ''' <summary>
    ''' If no data was ever bound, because the first load failed or never ran, this repeats the full
    ''' initial load and completes initialization. Otherwise it only refilters the rows already
    ''' loaded.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Dim strError As String
        If dgParts.DataSource Is Nothing Then
            strError = QueryParts()
            If strError = "" Then
                RefilterParts()
                Initializing = False
                RaiseEvent InitializationComplete(Me, New EventArgs)
            End If
        Else
            strError = RefilterParts()
        End If
        If strError <> "" Then
            MessageBox.Show(strError)
        End If
    End Sub

    ''' <summary>
    ''' Picks the PDF column from the type combobox. A blank value, or an index outside 0 to 3,
    ''' falls back to the Pdf column. Example: with Submittal chosen and PdfSubmittal empty, the Pdf
    ''' value is returned.
    ''' </summary>
    Private Function GetSelectedPdfFileName() As String
        Dim strPdfFileName As String = String.Empty
        Select Case cbxPdfType.SelectedIndex
            Case 0 'Default PDF
                strPdfFileName = SwDataRow.GetStringValue(SelectedDataRow, "Pdf", "", "")
            Case 1 'Submittal PDF
                strPdfFileName = SwDataRow.GetStringValue(SelectedDataRow, "PdfSubmittal", "", "")
            Case 2 'Installation PDF
                strPdfFileName = SwDataRow.GetStringValue(SelectedDataRow, "PdfInstall", "", "")
            Case 3 'Other PDF
                strPdfFileName = SwDataRow.GetStringValue(SelectedDataRow, "PdfOther", "", "")
        End Select
        If strPdfFileName = String.Empty Then
            strPdfFileName = SwDataRow.GetStringValue(SelectedDataRow, "Pdf", "", "")
        End If

        Return strPdfFileName
    End Function
    Private Sub btnViewPdf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnViewPdf.Click
        Dim filePdf As New PdfView(DsGlobals)
        Dim strPdfFileName As String
        Dim strPdfPath As String
        Dim strError As String
        strPdfFileName = GetSelectedPdfFileName()
        If strPdfFileName = String.Empty Then Return

        ' With no PDF folders configured, the file could not be found, so the user is sent to the
        ' options instead.
        If filePdf.LocalPaths.Count = 0 Then
            MessageBox.Show("The location of the PDF Files is not specified.  Select Tools->Options to select the path, or refer to the User's Guide for more information.", DsGlobals.Application.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' DoEvents lets the wait cursor paint before the file search, which may take a while, and
        ' lets the normal cursor paint again after it.
        Me.Cursor = Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()
        strPdfPath = filePdf.FindPdfFile(strPdfFileName)
        Me.Cursor = Cursors.Default
        System.Windows.Forms.Application.DoEvents()

        ' An empty path means the file was not found in any of the configured locations.
        If strPdfPath = "" Then
            MessageBox.Show("Unable to locate PDF File '" & strPdfFileName & "'", DsGlobals.Application.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' ShowPdfFile reports failure as error text, not by throwing.
        strError = SwFile.ShowPdfFile(strPdfPath)
        If strError <> "" Then
            MessageBox.Show("Unable to show PDF File '" & strPdfPath & "': " & strError, DsGlobals.Application.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
    End Sub

    ''' <summary>
    ''' Builds a SQL WHERE fragment from the non-empty arguments, each as a parenthesised term
    ''' quoted by StrSql and joined by AND. With no arguments it returns True, so callers can AND
    ''' the result in unconditionally.
    ''' </summary>
    Public Shared Function GeneratePartNumberFilterWhereClause(ByVal strDatabaseName As String, ByVal strMfgID As String, ByVal strMfgPartNumberFilter As String, ByVal strPartLookupCodeFilter As String, ByVal strSoccBitmapFilter As String) As String
        Dim sb As New StringBuilder
        If strDatabaseName <> String.Empty Then sb.Append("(Parts.DatabaseName = " & StrSql(strDatabaseName) & ")")
        If strMfgID <> String.Empty Then
            If sb.Length > 0 Then sb.Append(" AND ")
            sb.Append("(MfgID = " & StrSql(strMfgID) & ")")
        End If
        If strMfgPartNumberFilter <> String.Empty Then
            If sb.Length > 0 Then sb.Append(" AND ")
            sb.Append("(MfgPartNumber LIKE " & StrSql(strMfgPartNumberFilter) & ")")
        End If
        If strPartLookupCodeFilter <> String.Empty Then
            If sb.Length > 0 Then sb.Append(" AND ")
            sb.Append("(DsPartLookupCode LIKE " & StrSql(strPartLookupCodeFilter) & ")")
        End If
        If strSoccBitmapFilter <> String.Empty Then
            If sb.Length > 0 Then sb.Append(" AND ")
            sb.Append("(SoccBitmap LIKE " & StrSql(strSoccBitmapFilter) & ")")
        End If

        If sb.Length > 0 Then
            Dim strWhere As String
            strWhere = sb.ToString
            ' The wildcard swap runs on the whole fragment, so * and ? in the ID arguments are
            ' converted too. Example: ("", "7", "AB*", "", "") gives ((MfgID = <quoted 7>) AND
            ' (MfgPartNumber LIKE <quoted AB%>)).
            strWhere = strWhere.Replace("*", "%")
            strWhere = strWhere.Replace("?", "_")
            Return "(" & strWhere & ")"
        Else
            Return "True"
        End If
    End Function

    ''' <summary>
    ''' Copies nothing when no row is selected. The menu handlers below pass the column whose text
    ''' is copied.
    ''' </summary>
    Private Sub CopyRowValueToClipboard(ByVal strFieldName As String)
        Dim dr As DataRow
        dr = DataGridIncrementalSearchWrapper.SelectedDataRow
        If dr Is Nothing Then Return

        Dim strValue As String
        strValue = SwDataRow.GetStringValue(dr, strFieldName, String.Empty, "")
        Clipboard.SetData(DataFormats.Text, strValue)

    End Sub

    ''' <summary>
    ''' A row with no String or Double values yields an empty string, and the clipboard is then left
    ''' unchanged.
    ''' </summary>
    Private Sub mnuCopyEntireRow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCopyEntireRow.Click
        Dim strData As String
        strData = CopyEntireRowToClipboardGetData(vbTab)
        If strData <> String.Empty Then
            Clipboard.SetData(DataFormats.Text, strData)
        End If

    End Sub

    ''' <summary>
    ''' Produces a row of text for pasting. Only String and Double values are kept; integers,
    ''' Booleans and DBNull values are skipped, so the output can have fewer fields than the row has
    ''' columns.
    ''' </summary>
    Private Function CopyEntireRowToClipboardGetData(ByVal strDelimiter As String) As String
        Dim dr As DataRow
        dr = DataGridIncrementalSearchWrapper.SelectedDataRow

        If Not dr Is Nothing Then
            Dim sb As StringBuilder
            sb = New StringBuilder
            Dim objValue As Object
            Dim strValue As String
            For Each objValue In dr.ItemArray
                If objValue.GetType Is GetType(String) Then
                    strValue = objValue.ToString
                    If sb.Length > 0 Then sb.Append(strDelimiter)
                    ' A string that contains a quote is wrapped in quotes, with each inner quote
                    ' doubled. For example, 6" Pipe becomes "6"" Pipe".
                    If InStr(strValue, """") > 0 Then strValue = """" & strValue.Replace("""", """""") & """"
                    sb.Append(strValue)
                ElseIf objValue.GetType Is GetType(Double) Then
                    Dim strCurrency As String
                    If sb.Length > 0 Then sb.Append(strDelimiter)
                    strCurrency = SwString.StrFormatCurrency(objValue)
                    sb.Append(strCurrency)
                End If
            Next
            Return sb.ToString
        End If
        Return String.Empty
    End Function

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

End Class
