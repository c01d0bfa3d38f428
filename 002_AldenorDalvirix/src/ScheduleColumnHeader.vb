' Loads the schedule grid's column definitions from the ScheduleColumns table, filters them by the
' current region and builds one ScheduleColumnHeader per row. ScheduleColumnHeaderList holds these
' headers and offers lookups, removal and checked-state helpers over them. Each header keeps bit
' flags for the schedule tables and column sets it belongs to. DisplayHeader uses those flags to
' decide whether the header applies to a given table and set. GetDgvHeader turns a header into a
' configured DataGridView column and stores the header in the column's Tag.
Imports Aldenor.Data.SwDataRow

Public Class ScheduleColumnHeaderList
    Inherits List(Of ScheduleColumnHeader)

    ''' <summary>
    ''' Linear search that returns the first header whose ColumnId matches, or Nothing when none
    ''' does.
    ''' </summary>
    Public Function FindByColumnId(ByVal strColumnId As String) As ScheduleColumnHeader
        For Each colhdr As ScheduleColumnHeader In Me
            If colhdr.ColumnId = strColumnId Then
                Return colhdr
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches against Datasource, which GetDgvHeader also uses as the grid column's
    ''' DataPropertyName and Name, so a grid column name can be mapped back to its header.
    ''' </summary>
    Public Function FindByDataPropertyName(ByVal strDataPropertyName As String) As ScheduleColumnHeader
        For Each colhdr As ScheduleColumnHeader In Me
            If colhdr.Datasource = strDataPropertyName Then
                Return colhdr
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' When several headers share a Datasource, only the first match is removed; an unknown name
    ''' leaves the list unchanged.
    ''' </summary>
    Public Sub RemoveByDataPropertyName(ByVal strDataPropertyName As String)
        Dim colhdr As ScheduleColumnHeader = FindByDataPropertyName(strDataPropertyName)
        If colhdr Is Nothing Then
            Exit Sub
        End If
        Remove(colhdr)
    End Sub

    Public Shared Function LoadFromDatabase() As ScheduleColumnHeaderList
        Dim scheduleColumns As New ScheduleColumnHeaderList()
        ' Region rows are matched by substring, so a row whose Region text contains the current
        ' region name is included; ORDER BY DisplayOrder fixes the list order that callers see.
        Dim sql As String = "SELECT * FROM ScheduleColumns WHERE Region LIKE '%" & DalvirixGlobals.Current.Region.ToString & "%' ORDER BY DisplayOrder"
        Dim errMsg As String = String.Empty
        Dim dt As DataTable = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(sql, "ScheduleColumns", errMsg)
        ' When the query reports an error, no rows are read and an empty list is returned, not
        ' Nothing.
        If errMsg <> String.Empty Then
        Else
            For Each dr As DataRow In dt.Rows
                ' The double negative reduces to Region = AM, so the scheduleOutletPressure row is
                ' dropped only in the AM region and kept everywhere else.
                If GetStringValue(dr, "ColumnId", "", "") = "scheduleOutletPressure" AndAlso _
                Not DalvirixGlobals.Current.Region <> DalvirixRegion.AM Then
                    Continue For
                End If
                Dim schHeader As New ScheduleColumnHeader(dr)
                ' In the EU region, unit text is appended to flow and pressure headers; for
                ' example, a "Flow" header with unit text U becomes "Flow [U]".
                If DalvirixGlobals.Current.Region = DalvirixRegion.EU Then
                    Select Case schHeader.ColumnId
                        Case "scheduleFlowWater"
                            schHeader.DisplayText = schHeader.DisplayText & " [" & DalvirixGlobals.Current.FlowUnitsText & "]"
                        Case "scheduleDeltaP", "scheduleActualDeltaP", "scheduleInletPressure", _
                         "scheduleOutletPressure", "scheduleCloseOffPressure"
                            schHeader.DisplayText = schHeader.DisplayText & " [" & DalvirixGlobals.Current.PressureUnitsText & "]"
                    End Select
                End If
                scheduleColumns.Add(schHeader)
            Next
        End If
        Return scheduleColumns
    End Function

    ''' <summary>
    ''' Returns checked columns of the list
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCheckedColumns() As ScheduleColumnHeaderList
        ' The returned list is new, but it holds the same header objects, so changing a header
        ' through it also changes it in this list.
        Dim lstColhdrs As New ScheduleColumnHeaderList()
        For Each colhdr As ScheduleColumnHeader In Me
            If colhdr.Checked Then
                lstColhdrs.Add(colhdr)
            End If
        Next
        Return lstColhdrs
    End Function

    ''' <summary>
    ''' Uncheck all columns
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UncheckAll()
        For Each colhdr As ScheduleColumnHeader In Me
            colhdr.Checked = False
        Next
    End Sub
End Class


''' <summary>
''' Describes one schedule grid column: its identity, header text, data binding, editability,
''' display format and which tables and column sets it belongs to.
''' </summary>
Public Class ScheduleColumnHeader
    Private mvarColumnId As String
    Private mvarDisplayText As String
    Private mvarEuHeaderText As String
    ''' <summary>
    ''' Bit flags combined with Or in the DataRow constructor and tested with And in
    ''' HasScheduleTable.
    ''' </summary>
    Private mvarScheduleTables As ScheduleTableName
    ''' <summary>
    ''' Bit flags combined with Or in the DataRow constructor and tested with And in DisplayHeader.
    ''' </summary>
    Private mvarSets As ScheduleColumnSets
    Private mvarDatasource As String
    Private mvarAllowEdit As Boolean
    Private mvarId As Integer
    Private mvarDataGridColumnType As String
    Private mvarFormatString As String
    Private mvarAlignment As DataGridViewContentAlignment
    ''' <summary>
    ''' Selection state set at run time; nothing here reads it from the database row.
    ''' </summary>
    Private mvarChecked As Boolean

    Public Property Id() As Integer
        Get
            Return mvarId
        End Get
        Set(ByVal value As Integer)
            mvarId = value
        End Set
    End Property

    Public Property ColumnId() As String
        Get
            Return mvarColumnId
        End Get
        Set(ByVal value As String)
            mvarColumnId = value
        End Set
    End Property

    Public Property DisplayText() As String
        Get
            Return mvarDisplayText
        End Get
        Set(ByVal value As String)
            mvarDisplayText = value
        End Set
    End Property


    Public Property FormatString() As String
        Get
            Return mvarFormatString
        End Get
        Set(ByVal value As String)
            mvarFormatString = value
        End Set
    End Property

    Public Property AllowEdit() As Boolean
        Get
            Return mvarAllowEdit
        End Get
        Set(ByVal value As Boolean)
            mvarAllowEdit = value
        End Set
    End Property

    Public Property Datasource() As String
        Get
            Return mvarDatasource
        End Get
        Set(ByVal value As String)
            mvarDatasource = value
        End Set
    End Property

    Public Property Sets() As ScheduleColumnSets
        Get
            Return mvarSets
        End Get
        Set(ByVal value As ScheduleColumnSets)
            mvarSets = value
        End Set
    End Property

    Public Property ScheduleTables() As ScheduleTableName
        Get
            Return mvarScheduleTables
        End Get
        Set(ByVal value As ScheduleTableName)
            mvarScheduleTables = value
        End Set
    End Property

    Public Property Alignment() As DataGridViewContentAlignment
        Get
            Return mvarAlignment
        End Get
        Set(ByVal value As DataGridViewContentAlignment)
            mvarAlignment = value
        End Set
    End Property

    Public Property DataGridColumnType() As String
        Get
            Return mvarDataGridColumnType
        End Get
        Set(ByVal value As String)
            mvarDataGridColumnType = value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return mvarChecked
        End Get
        Set(ByVal value As Boolean)
            mvarChecked = value
        End Set
    End Property

    ''' <summary>
    ''' Reads one ScheduleColumns row and sets DataGridColumnType and Alignment to nothing, so they
    ''' keep their type defaults.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        ColumnId = GetStringValue(dr, "ColumnId", "", "")
        ' A translation looked up by ColumnId takes priority; the row's Default text is used only
        ' when that lookup returns an empty string.
        Dim strDisplayText As String = DalvirixTextTranslations.GetText(ColumnId, "")
        If strDisplayText = String.Empty Then
            strDisplayText = GetStringValue(dr, "Default", "", "")
        End If
        DisplayText = strDisplayText
        Datasource = GetStringValue(dr, "Datasource", "", "")

        ' Starts from Unknown, and each true flag column (Water, Steam, etc.) adds its bit, so one
        ' header can belong to several schedule tables.
        ScheduleTables = ScheduleTableName.Unknown
        If GetBooleanValue(dr, "Water") Then ScheduleTables = ScheduleTables Or ScheduleTableName.Water
        If GetBooleanValue(dr, "Steam") Then ScheduleTables = ScheduleTables Or ScheduleTableName.Steam
        If GetBooleanValue(dr, "PressureIndependent") Then ScheduleTables = ScheduleTables Or ScheduleTableName.PressureIndependent
        If GetBooleanValue(dr, "DamperActuator") Then ScheduleTables = ScheduleTables Or ScheduleTableName.DamperActuator
        If GetBooleanValue(dr, "Retrofit") Then ScheduleTables = ScheduleTables Or ScheduleTableName.Retrofit

        ' Every header starts with the Custom set, and the Technical and Ordering columns add to
        ' it.
        Sets = ScheduleColumnSets.Custom
        If GetBooleanValue(dr, "Technical") Then Sets = Sets Or ScheduleColumnSets.Technical
        If GetBooleanValue(dr, "Ordering") Then Sets = Sets Or ScheduleColumnSets.Ordering

        AllowEdit = GetBooleanValue(dr, "AllowEdit")
        FormatString = GetStringValue(dr, "FormatString", "", "")
    End Sub

    ''' <summary>
    ''' Used by Clone; it sets a TextColumn default that Clone then overwrites with the source's
    ''' value.
    ''' </summary>
    Public Sub New()
        DataGridColumnType = "TextColumn"
    End Sub

    Public Function DisplayHeader(ByVal intScheduleTableName As ScheduleTableName, ByVal intSet As ScheduleColumnSets) As Boolean
        ' Both tests are subset checks: every bit in the requested table and every bit in the
        ' requested set must be present. For example, asking for Technical Or Ordering fails for a
        ' header that has only Technical.
        Return HasScheduleTable(intScheduleTableName) AndAlso (Sets And intSet) = intSet
    End Function

    Public Function GetHeaderText() As String
        Return DisplayText
    End Function

    Public Function GetDgvHeader() As DataGridViewColumn
        Dim colHdr As DataGridViewColumn
        ' The DataRow constructor never sets this, so headers loaded from the database fall to
        ' Case Else and get a text box column.
        Select Case DataGridColumnType
            Case "Column"
                colHdr = New DataGridViewColumn
            Case "TextColumn"
                colHdr = New DataGridViewTextBoxColumn()
            Case "ComboBoxColumn"
                colHdr = New DataGridViewComboBoxColumn()
            Case Else
                colHdr = New DataGridViewTextBoxColumn()
        End Select

        Dim strHeaderText As String = GetHeaderText()

        ' Header text wraps, and sorting is disabled so clicking a header does not reorder the
        ' rows.
        colHdr.HeaderCell.Style.WrapMode = DataGridViewTriState.True
        colHdr.HeaderText = strHeaderText
        colHdr.DataPropertyName = Datasource
        colHdr.SortMode = DataGridViewColumnSortMode.NotSortable

        colHdr.DataPropertyName = Datasource
        colHdr.ReadOnly = Not AllowEdit
        colHdr.Name = Datasource
        ' Keeps a reference back to this header, so code holding only the grid column can reach
        ' its definition.
        colHdr.Tag = Me

        colHdr.DefaultCellStyle.Alignment = Alignment
        colHdr.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        ' Editable columns get a light green background so they stand out from read-only ones.
        If Not colHdr.ReadOnly Then colHdr.DefaultCellStyle.BackColor = Color.LightGreen
        ' An empty FormatString leaves the grid's default cell format in place.
        If FormatString <> String.Empty Then
            colHdr.DefaultCellStyle.Format = FormatString
        End If
        Return colHdr
    End Function

    Public Function HasScheduleTable(ByVal intScheduleTableName As ScheduleTableName) As Boolean
        ' Returns True only when every bit of the argument is set in ScheduleTables.
        Return (ScheduleTables And intScheduleTableName) = intScheduleTableName
    End Function

    Public Overrides Function ToString() As String
        Return GetHeaderText()
    End Function

    ''' <summary>
    ''' Copies all settings except Checked, so the copy starts with Checked False from the
    ''' parameterless constructor.
    ''' </summary>
    Public Function Clone() As ScheduleColumnHeader
        Dim colHdr As New ScheduleColumnHeader
        colHdr.Alignment = Alignment
        colHdr.AllowEdit = AllowEdit
        colHdr.ScheduleTables = ScheduleTables
        colHdr.ColumnId = ColumnId
        colHdr.DataGridColumnType = DataGridColumnType
        colHdr.Datasource = Datasource
        colHdr.DisplayText = DisplayText
        colHdr.FormatString = FormatString
        colHdr.Id = Id
        colHdr.Sets = Sets
        Return colHdr
    End Function
End Class
