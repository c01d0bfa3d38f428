' Holds the five schedule tables of a project (water, steam, pressure independent, damper actuator
' and retrofit) and the column headers that shape them. The constructor loads the header catalog
' from the database and derives a custom column list for each table, adjusted by ini settings. It
' then builds each DataTable from the headers plus fixed bookkeeping columns. Rows are added,
' deleted and renumbered through ScheduleRow wrappers over the table rows, which keep assembly
' positions dense. The tables are written to and read back from a project XML document, with
' catalog rows looked up again on load, and are summed for prices.
Imports Aldenor.Data
Imports System.Xml
Imports Aldenor.Xml
Imports Aldenor.Types
Imports Aldenor.Dalvirix.SelectPro.Data

Public Class ScheduleDataManager

    ''' <summary>
    ''' Starts as an empty list, but the constructor replaces it with the database catalog. Every
    ''' table's columns and every custom list derive from it, so it must be loaded before
    ''' CreateDataTables runs.
    ''' </summary>
    Private mvarColumnHeaders As ScheduleColumnHeaderList = New ScheduleColumnHeaderList()
    Public Property ColumnHeaders() As ScheduleColumnHeaderList
        Get
            Return mvarColumnHeaders
        End Get
        Set(ByVal value As ScheduleColumnHeaderList)
            mvarColumnHeaders = value
        End Set
    End Property

    ''' <summary>
    ''' Filled in the constructor. GetDataTable, the price methods and the XML methods reach the
    ''' five tables through these properties.
    ''' </summary>
    Private mvarWaterSchedule As DataTable
    Public Property WaterSchedule() As DataTable
        Get
            Return mvarWaterSchedule
        End Get
        Set(ByVal value As DataTable)
            mvarWaterSchedule = value
        End Set
    End Property

    Private mvarSteamSchedule As DataTable
    Public Property SteamSchedule() As DataTable
        Get
            Return mvarSteamSchedule
        End Get
        Set(ByVal value As DataTable)
            mvarSteamSchedule = value
        End Set
    End Property

    Private mvarPressureIndependentSchedule As DataTable
    Public Property PressureIndependentSchedule() As DataTable
        Get
            Return mvarPressureIndependentSchedule
        End Get
        Set(ByVal value As DataTable)
            mvarPressureIndependentSchedule = value
        End Set
    End Property

    Private mvarDamperActuatorSchedule As DataTable
    Public Property DamperActuatorSchedule() As DataTable
        Get
            Return mvarDamperActuatorSchedule
        End Get
        Set(ByVal value As DataTable)
            mvarDamperActuatorSchedule = value
        End Set
    End Property

    Private mvarRetrofitSchedule As DataTable
    Public Property RetrofitSchedule() As DataTable
        Get
            Return mvarRetrofitSchedule
        End Get
        Set(ByVal value As DataTable)
            mvarRetrofitSchedule = value
        End Set
    End Property

    ''' <summary>
    ''' Filled by InitializeDataTable in the order Water, Steam, PressureIndependent,
    ''' DamperActuator, Retrofit. GetAllScheduleRows walks this list, so assigning a different table
    ''' to one of the schedule properties does not change what that method sees.
    ''' </summary>
    Private mvarScheduleTables As New List(Of DataTable)
    Public Property ScheduleTables() As List(Of DataTable)
        Get
            Return mvarScheduleTables
        End Get
        Set(ByVal value As List(Of DataTable))
            mvarScheduleTables = value
        End Set
    End Property

    ''' <summary>
    ''' Header loading has to come first, because CreateDataTables picks each table's columns from
    ''' ColumnHeaders, which would otherwise still be the empty initial list.
    ''' </summary>
    Public Sub New()
        LoadColumnHeaders()
        CreateDataTables()
    End Sub

#Region "Properties"

    Private mvarCustomOrderWaterColumns As ScheduleColumnHeaderList
    Public Property CustomOrderWaterColumns() As ScheduleColumnHeaderList
        Get
            Return mvarCustomOrderWaterColumns
        End Get
        Set(ByVal value As ScheduleColumnHeaderList)
            mvarCustomOrderWaterColumns = value
        End Set
    End Property
    ''' <summary>
    ''' Per-table clones of the headers whose Checked flags and order describe the user's own column
    ''' set. GetColumns returns the checked ones for the Custom set, and SaveCustomColumns writes
    ''' them back to the ini file.
    ''' </summary>
    Private mvarCustomWaterColumns As ScheduleColumnHeaderList
    Public Property CustomWaterColumns() As ScheduleColumnHeaderList
        Get
            Return mvarCustomWaterColumns
        End Get
        Set(ByVal value As ScheduleColumnHeaderList)
            mvarCustomWaterColumns = value
        End Set
    End Property

    Private mvarCustomSteamColumns As ScheduleColumnHeaderList
    Public Property CustomSteamColumns() As ScheduleColumnHeaderList
        Get
            Return mvarCustomSteamColumns
        End Get
        Set(ByVal value As ScheduleColumnHeaderList)
            mvarCustomSteamColumns = value
        End Set
    End Property

    Private mvarCustomPressureIndependentColumns As ScheduleColumnHeaderList
    Public Property CustomPressureIndependentColumns() As ScheduleColumnHeaderList
        Get
            Return mvarCustomPressureIndependentColumns
        End Get
        Set(ByVal value As ScheduleColumnHeaderList)
            mvarCustomPressureIndependentColumns = value
        End Set
    End Property
    Private mvarCustomDamperActuatorColumns As ScheduleColumnHeaderList
    Public Property CustomDamperActuatorColumns() As ScheduleColumnHeaderList
        Get
            Return mvarCustomDamperActuatorColumns
        End Get
        Set(ByVal value As ScheduleColumnHeaderList)
            mvarCustomDamperActuatorColumns = value
        End Set
    End Property
    Private mvarCustomRetrofitColumns As ScheduleColumnHeaderList
    Public Property CustomRetrofitColumns() As ScheduleColumnHeaderList
        Get
            Return mvarCustomRetrofitColumns
        End Get
        Set(ByVal value As ScheduleColumnHeaderList)
            mvarCustomRetrofitColumns = value
        End Set
    End Property

#End Region

#Region "Data Tables"

#Region "Data Table Creation"

    ''' <summary>
    ''' Each property is passed ByRef, and Visual Basic copies the new table back through the
    ''' property setter after the call. That copy-back is how each freshly built table reaches its
    ''' backing field.
    ''' </summary>
    Private Sub CreateDataTables()
        InitializeDataTable(Me.WaterSchedule, ScheduleTableName.Water)
        InitializeDataTable(Me.SteamSchedule, ScheduleTableName.Steam)
        InitializeDataTable(Me.PressureIndependentSchedule, ScheduleTableName.PressureIndependent)
        InitializeDataTable(Me.DamperActuatorSchedule, ScheduleTableName.DamperActuator)
        InitializeDataTable(Me.RetrofitSchedule, ScheduleTableName.Retrofit)


    End Sub


    ''' <summary>
    ''' Columns named by a header's Datasource are added without a type, so they hold strings; the
    ''' fixed columns after them carry pricing, position, catalog links and accessory bookkeeping. A
    ''' Datasource equal to one of those fixed names would make Columns.Add throw a
    ''' DuplicateNameException.
    ''' </summary>
    Private Sub InitializeDataTable(ByRef dt As DataTable, ByVal intScheduleTableName As ScheduleTableName)
        dt = New DataTable()
        dt.TableName = intScheduleTableName.ToString
        For Each h As ScheduleColumnHeader In Me.ColumnHeaders
            If h.HasScheduleTable(intScheduleTableName) Then
                dt.Columns.Add(h.Datasource)
            End If
        Next

        dt.Columns.Add("BaseListPrice", GetType(Double))
        ' UpdateRowPosition reads PosNumeric as the position times 100, for example 300 for
        ' position 3, and the renumbering views sort on it.
        dt.Columns.Add("PosNumeric", GetType(Double))
        ' ValveRow and ActuatorRow hold catalog DataRow objects rather than plain values;
        ' LoadScheduleTableFromXml sets them again from fresh lookups after loading.
        dt.Columns.Add("ValveRow", GetType(Object))
        dt.Columns.Add("ActuatorRow", GetType(Object))
        dt.Columns.Add("SetupCodeId")
        dt.Columns.Add("SetupCodeKey")
        ' IsAccessory separates assembly rows from the accessory rows beneath them; the
        ' renumbering filters, ValidateAssembliesForSaving and GetAllScheduleRows all depend on
        ' it.
        dt.Columns.Add("IsAccessory", GetType(Boolean))
        dt.Columns.Add("ParentAssembly", GetType(Guid))
        dt.Columns.Add("AssemblyId", GetType(Guid))
        dt.Columns.Add("HasAccessories", GetType(Boolean))
        dt.Columns.Add("HasSetupCodes", GetType(Boolean))
        dt.Columns.Add("PCodePrice", GetType(Double))
        dt.Columns.Add("PCodeCount", GetType(Int32))
        dt.Columns.Add("PartNumberType")
        dt.Columns.Add("NumTags", GetType(Int32))
        dt.Columns.Add("Typecode", GetType(Boolean))
        dt.Columns.Add("Marketdesctiption", GetType(Boolean))
        dt.Columns.Add("Materialnumber", GetType(Boolean))
        Me.ScheduleTables.Add(dt)
        ' RowChanged also fires when a row is added, so rows loaded from XML, renumbered positions
        ' and price updates all mark the project dirty.
        AddHandler dt.RowChanged, Sub(sender, e) DalvirixGlobals.Current.ProjectIsDirty = True
        AddHandler dt.RowDeleted, Sub(sender, e) DalvirixGlobals.Current.ProjectIsDirty = True
    End Sub

    ''' <summary>
    ''' Only rows are cleared; columns, event handlers and the custom column lists stay as they are.
    ''' </summary>
    Public Sub ClearScheduleTables()
        Me.WaterSchedule.Rows.Clear()
        Me.SteamSchedule.Rows.Clear()
        Me.PressureIndependentSchedule.Rows.Clear()
        Me.DamperActuatorSchedule.Rows.Clear()
        Me.RetrofitSchedule.Rows.Clear()
    End Sub


    ''' <summary>
    ''' Any value not listed, including Unknown, falls back to the water table, so a caller passing
    ''' Unknown gets the water schedule instead of an error.
    ''' </summary>
    Public Function GetDataTable(ByVal intApplication As ScheduleTableName) As DataTable
        Select Case intApplication
            Case ScheduleTableName.Water
                Return Me.WaterSchedule
            Case ScheduleTableName.Steam
                Return Me.SteamSchedule
            Case ScheduleTableName.PressureIndependent
                Return Me.PressureIndependentSchedule
            Case ScheduleTableName.DamperActuator
                Return Me.DamperActuatorSchedule
            Case ScheduleTableName.Retrofit
                Return Me.RetrofitSchedule
            Case Else
                Return Me.WaterSchedule
        End Select
    End Function

#End Region

#Region "Columns"

    ''' <summary>
    ''' Each custom list starts from the Technical set's display flags, and whatever the ini file
    ''' holds for that list then overrides those flags.
    ''' </summary>
    Private Sub LoadColumnHeaders()
        Me.ColumnHeaders = ScheduleColumnHeaderList.LoadFromDatabase()

        Me.CustomWaterColumns = InitializeCustomColumns(ScheduleTableName.Water)
        Me.CustomSteamColumns = InitializeCustomColumns(ScheduleTableName.Steam)
        Me.CustomPressureIndependentColumns = InitializeCustomColumns(ScheduleTableName.PressureIndependent)
        Me.CustomDamperActuatorColumns = InitializeCustomColumns(ScheduleTableName.DamperActuator)
        Me.CustomRetrofitColumns = InitializeCustomColumns(ScheduleTableName.Retrofit)

        LoadCustomColumnsFromIni(CustomWaterColumns, "CustomWaterColumns")
        LoadCustomColumnsFromIni(CustomSteamColumns, "CustomSteamColumns")
        LoadCustomColumnsFromIni(CustomPressureIndependentColumns, "CustomPressureIndependentColumns")
        LoadCustomColumnsFromIni(Me.CustomDamperActuatorColumns, "CustomDamperActuatorColumns")
        LoadCustomColumnsFromIni(Me.CustomRetrofitColumns, "CustomRetrofitColumns")

    End Sub

    ''' <summary>
    ''' Clones keep the custom Checked flags and order apart from the shared headers, so editing a
    ''' custom list leaves ColumnHeaders and the other tables untouched. The result keeps catalog
    ''' order, filtered to the headers that belong to this table.
    ''' </summary>
    Private Function InitializeCustomColumns(ByVal intScheduleTableName As ScheduleTableName) As ScheduleColumnHeaderList
        Dim listColumnHeaders As New ScheduleColumnHeaderList()
        Dim newColumnHeader As ScheduleColumnHeader
        For Each existingColumnHeader As ScheduleColumnHeader In Me.ColumnHeaders
            If existingColumnHeader.HasScheduleTable(intScheduleTableName) Then
                newColumnHeader = existingColumnHeader.Clone()
                newColumnHeader.Checked = existingColumnHeader.DisplayHeader(intScheduleTableName, ScheduleColumnSets.Technical)
                listColumnHeaders.Add(newColumnHeader)
            End If
        Next

        Return listColumnHeaders
    End Function

    'Loads the custom columns from the ini file.
    '@param	listCustomColumns	The column list to load.
    '@param	strListName			The ini file setting to load the column list from.
    Private Sub LoadCustomColumnsFromIni(ByVal listCustomColumns As ScheduleColumnHeaderList, ByVal strListName As String)
        ' An empty or missing setting leaves the Technical defaults in place. A non-empty one
        ' replaces them completely: every column is unchecked first, and only listed ids that
        ' exist are checked again, skipping unknown ids and empty items from doubled commas.
        Dim strColumns As String = DalvirixGlobals.Current.IniFile.ReadDetailedEntry("Schedule", strListName, "")
        If strColumns <> String.Empty Then
            Dim astrColumns() As String = strColumns.Split(","c)
            Dim column As ScheduleColumnHeader
            listCustomColumns.UncheckAll()
            For Each strColumn As String In astrColumns
                If strColumn = String.Empty Then Continue For
                column = listCustomColumns.FindByColumnId(strColumn)
                If column Is Nothing Then Continue For
                column.Checked = True
            Next
        End If

        ' Each found id moves to the next slot from the front, and unlisted columns keep their
        ' relative order behind them. Example: list A,B,C,D with order "C,A" becomes C,A,B,D, with
        ' C moved to index 0 and A to index 1.
        Dim strColumnOrder As String = DalvirixGlobals.Current.IniFile.ReadEntry("Schedule", strListName & "Order", "", False)
        If strColumnOrder <> String.Empty Then
            Dim astrColumnOrder() As String = strColumnOrder.Split(","c)
            Dim index As Integer = 0
            Dim column As ScheduleColumnHeader
            For Each strColumn As String In astrColumnOrder
                If strColumn = String.Empty Then Continue For
                column = listCustomColumns.FindByColumnId(strColumn)
                If column Is Nothing Then Continue For
                listCustomColumns.Remove(column)
                listCustomColumns.Insert(index, column)
                index += 1
            Next
        End If
    End Sub

    'Saves the custom columns to the ini files.
    Public Sub SaveCustomColumns()
        SaveCustomColumnsToIni(CustomWaterColumns, "CustomWaterColumns")
        SaveCustomColumnsToIni(CustomSteamColumns, "CustomSteamColumns")
        SaveCustomColumnsToIni(CustomPressureIndependentColumns, "CustomPressureIndependentColumns")
        SaveCustomColumnsToIni(CustomDamperActuatorColumns, "CustomDamperActuatorColumns")
        SaveCustomColumnsToIni(CustomRetrofitColumns, "CustomRetrofitColumns")

    End Sub

    'Saves the custom columns to an ini file.
    '@param	listCustomColumns	The column list to save.
    '@param	strListName			The name of the ini file setting to store the column list in.
    Private Sub SaveCustomColumnsToIni(ByVal listCustomColumns As ScheduleColumnHeaderList, ByVal strListName As String)
        ' The order setting lists every column in its current sequence, while the shown setting
        ' lists only checked ones. Example: A checked, B unchecked, C checked gives shown "A,C"
        ' and order "A,B,C". With nothing checked, shown is written empty, which the loader treats
        ' as no setting and so restores the Technical defaults.
        Dim strShown As String = String.Empty
        Dim strColumnOrder As String = String.Empty
        For Each column As ScheduleColumnHeader In listCustomColumns
            If strColumnOrder <> String.Empty Then strColumnOrder &= ","
            strColumnOrder &= column.ColumnId
            If Not column.Checked Then Continue For

            If strShown <> String.Empty Then strShown &= ","
            strShown &= column.ColumnId
        Next
        DalvirixGlobals.Current.IniFile.WriteDetailedEntry("Schedule", strListName, strShown)
        DalvirixGlobals.Current.IniFile.WriteDetailedEntry("Schedule", strListName & "Order", strColumnOrder)
    End Sub


    'Gets the columns to be displayed for a certain application.
    Public Function GetColumns(ByVal intScheduleTableName As ScheduleTableName, ByVal intSet As ScheduleColumnSets) As ScheduleColumnHeaderList
        ' For the Custom set, the user's checked columns come back in their saved order. Every
        ' other set returns the shared header objects, not clones, in catalog order, filtered by
        ' that set's display flag for the table.
        If intSet = ScheduleColumnSets.Custom Then
            Dim customColumns As ScheduleColumnHeaderList = Nothing
            Select Case intScheduleTableName
                Case ScheduleTableName.Water
                    customColumns = Me.CustomWaterColumns
                Case ScheduleTableName.Steam
                    customColumns = Me.CustomSteamColumns
                Case ScheduleTableName.PressureIndependent
                    customColumns = Me.CustomPressureIndependentColumns
                Case ScheduleTableName.DamperActuator
                    customColumns = Me.CustomDamperActuatorColumns
                Case ScheduleTableName.Retrofit
                    customColumns = Me.CustomRetrofitColumns
            End Select
            Return customColumns.GetCheckedColumns()
        Else
            Dim listColumns As New ScheduleColumnHeaderList()
            For Each column As ScheduleColumnHeader In Me.ColumnHeaders
                If column.DisplayHeader(intScheduleTableName, intSet) Then
                    listColumns.Add(column)
                End If
            Next
            Return listColumns
        End If
    End Function

#End Region

#End Region

#Region "Interface Methods"

    ''' <summary>
    ''' The new row is filled by ScheduleRow.Initialize while still detached and only then added, so
    ''' the table receives it complete. An Unknown table name defaults to the damper actuator
    ''' schedule.
    ''' </summary>
    Public Function AddPart(ByVal damperActuatorRow As DataRow, ByVal parameters As DamperActuatorParameters, ByVal intScheduleTableName As ScheduleTableName) As ScheduleRow
        Dim dt As DataTable = Nothing
        If intScheduleTableName = ScheduleTableName.Unknown Then intScheduleTableName = ScheduleTableName.DamperActuator
        dt = Me.GetDataTable(intScheduleTableName)
        Dim r As DataRow = dt.NewRow
        Dim scheduleRow As New ScheduleRow(r)
        scheduleRow.Initialize(damperActuatorRow, parameters, intScheduleTableName)
        dt.Rows.Add(r)

        Return scheduleRow
    End Function

    Public Function AddPart(ByVal valveRow As DataRow, ByVal actuatorRow As DataRow, ByVal appParams As ValveApplicationParameters, ByVal waterAssemblyPartSelector As uctWaterAssemblyPartSelection, Optional ByVal intScheduleTableName As ScheduleTableName = ScheduleTableName.Unknown) As ScheduleRow
        Dim dt As DataTable = Nothing
        ' Without an explicit table, the part selector's own ScheduleTableName decides which
        ' schedule receives the row.
        If intScheduleTableName = ScheduleTableName.Unknown Then intScheduleTableName = waterAssemblyPartSelector.ScheduleTableName

        dt = Me.GetDataTable(intScheduleTableName)
        Dim r As DataRow = dt.NewRow
        Dim scheduleRow As New ScheduleRow(r)

        scheduleRow.Initialize(valveRow, actuatorRow, appParams, intScheduleTableName)
        dt.Rows.Add(r)

        Return scheduleRow
    End Function

    ''' <summary>
    ''' An accessory is removed alone and its siblings under the same parent are renumbered; the
    ''' parent is fetched before the delete, while the accessory row is still in place. Deleting an
    ''' assembly first removes its accessories, then closes the gap in assembly positions across its
    ''' table.
    ''' </summary>
    Public Sub DeleteRow(ByVal sRow As ScheduleRow)
        If sRow.IsAccessory Then
            Dim parentRow As ScheduleRow = ScheduleRow.GetParentRow(sRow)
            sRow.Delete()
            If parentRow Is Nothing Then Exit Sub
            parentRow.RenumberAccessories()
        Else
            ' The table is captured before the delete so the renumbering still knows which
            ' schedule to walk.
            Dim dt As DataTable = sRow.Row.Table
            sRow.RemoveAccessories()
            sRow.Delete()
            RenumberAssemblies(dt)
        End If
    End Sub

    ''' <summary>
    ''' Assigns 1, 2, 3 and so on to the non-accessory rows in PosNumeric order, renumbering each
    ''' one's accessories as it goes. Example: assemblies left at 1, 3 and 4 after a delete become
    ''' 1, 2 and 3.
    ''' </summary>
    Private Sub RenumberAssemblies(ByVal dt As DataTable)
        Dim dv As New DataView(dt)
        dv.RowFilter = "IsAccessory = 0"
        dv.Sort = "PosNumeric"
        Dim position As Integer = 1
        For Each row As DataRowView In dv
            Dim hRow As New ScheduleRow(row.Row)
            hRow.Pos = position.ToString
            hRow.RenumberAccessories()
            position += 1
        Next
    End Sub

    ''' <summary>
    ''' Expects sRow.Pos to already hold the requested position while PosNumeric still reflects the
    ''' old one. Rows between the two positions move by one place to close the gap, and the moved
    ''' row is clamped to the valid range. Returns an empty string when nothing changed, otherwise
    ''' the final position text.
    ''' </summary>
    Public Function UpdateRowPosition(ByVal sRow As ScheduleRow, ByVal strNewPos As String) As String
        Dim intCurrentPos As Integer = CInt(sRow.PosNumeric / 100)
        ' SwInteger.Parse falls back to 0, so a non-numeric Pos is handled as a move toward
        ' position 1.
        Dim intNewPos As Integer = SwInteger.Parse(sRow.Pos, 0, "")
        If intCurrentPos = intNewPos Then Return String.Empty

        Dim intCurrentRowCount As Integer
        Dim dv As New DataView(sRow.Row.Table)
        ' Moving to a later position: the assemblies after the row, up to the target, each drop by
        ' one. Example with five assemblies, moving 2 to 4: rows 3 and 4 become 2 and 3, row 5
        ' stops the loop, and the result is 4. Asking for 9 shifts rows 3, 4 and 5,
        ' intCurrentRowCount ends at 5, and the row lands at 5.
        If intNewPos > intCurrentPos Then
            ' Starts as the assembly count, so a row that is already last, with nothing after it,
            ' is clamped to that count.
            intCurrentRowCount = dv.Table.Select("IsAccessory = 0").Length
            dv.RowFilter = "IsAccessory = 0 AND PosNumeric > " & sRow.PosNumeric.ToString
            dv.Sort = "PosNumeric ASC"
            For Each row As DataRowView In dv
                Dim hRow As New ScheduleRow(row.Row)
                Dim intTempPos As Integer = SwInteger.Parse(hRow.Pos, 0, "")
                If intTempPos > intNewPos Then Exit For
                intCurrentRowCount = intTempPos
                intTempPos -= 1
                hRow.Pos = intTempPos.ToString
                hRow.RenumberAccessories()
            Next
            intNewPos = Math.Min(intCurrentRowCount, intNewPos)
        Else
            dv.RowFilter = "IsAccessory = 0 AND PosNumeric < " & sRow.PosNumeric.ToString
            dv.Sort = "PosNumeric DESC"
            Dim intTempPos As Integer = intNewPos
            For Each row As DataRowView In dv
                Dim hRow As New ScheduleRow(row.Row)
                Dim intNewTempPos As Integer = SwInteger.Parse(hRow.Pos, 0, "")
                If intNewTempPos < intNewPos Then Exit For
                intTempPos = intNewTempPos
                intNewTempPos += 1
                hRow.Pos = intNewTempPos.ToString
                hRow.RenumberAccessories()
            Next
            intNewPos = Math.Max(intTempPos, intNewPos)
        End If
        sRow.Pos = intNewPos.ToString
        sRow.RenumberAccessories()

        Return sRow.Pos
    End Function

    'performs some various validations before the user is allowed to save the project
    'returns a non empty string when these validations failed
    Public Function ValidateAssembliesForSaving() As String
        Dim sb As New System.Text.StringBuilder

        ' The explicit array fixes the report order to Water, Steam, PressureIndependent,
        ' DamperActuator, Retrofit.
        For Each intScheduleTable As ScheduleTableName In New ScheduleTableName() {ScheduleTableName.Water, ScheduleTableName.Steam, ScheduleTableName.PressureIndependent,
                                                                                   ScheduleTableName.DamperActuator, ScheduleTableName.Retrofit}
            Dim dt As DataTable = GetDataTable(intScheduleTable)
            For Each r As DataRow In dt.Rows
                Dim row As New ScheduleRow(r)
                Dim missingSelection As Boolean
                ' A row counts as incomplete when it needs a PCode or setup code and the selection
                ' still equals DalvirixTable.SelectText. Every row of all five tables is checked,
                ' accessories included.
                If row.PCodeCount > 0 AndAlso row.PCode = DalvirixTable.SelectText Then
                    missingSelection = True
                ElseIf row.HasSetupCodes AndAlso row.SetupCode = DalvirixTable.SelectText Then
                    missingSelection = True
                Else : missingSelection = False
                End If
                If missingSelection Then
                    ' Each line names the schedule through SwString.StrUncram of the enum name,
                    ' then the row's Pos, and ends in CRLF. A row yields only one line even when
                    ' both checks would match, because the ElseIf stops at the first.
                    sb.Append("Schedule: " & SwString.StrUncram(intScheduleTable.ToString) & ", Pos: " & row.Pos & vbCrLf)
                End If
            Next
        Next

        Return sb.ToString
    End Function

#End Region

#Region "XML Interchange"

    ''' <summary>
    ''' Writes one Schedule element per table under a Schedules element. Each name string equals the
    ''' ScheduleTableName member name, which LoadScheduleTableFromXml parses back into the enum, so
    ''' renaming either side breaks the round trip.
    ''' </summary>
    Public Sub SaveSchedulesToXml(ByVal xmlParent As XmlElement)
        Dim xmlSchedules As XmlElement = SwXml.CreateChildElementNode(xmlParent, "Schedules")
        SaveScheduleToXml(xmlSchedules, Me.WaterSchedule, "Water")
        SaveScheduleToXml(xmlSchedules, Me.SteamSchedule, "Steam")
        SaveScheduleToXml(xmlSchedules, Me.PressureIndependentSchedule, "PressureIndependent")
        SaveScheduleToXml(xmlSchedules, Me.DamperActuatorSchedule, "DamperActuator")
        SaveScheduleToXml(xmlSchedules, Me.RetrofitSchedule, "Retrofit")
    End Sub

    ''' <summary>
    ''' Every row is written in table order under ScheduleRows, accessories included;
    ''' SwXml.SaveDataRowToXml decides how each column becomes XML.
    ''' </summary>
    Private Sub SaveScheduleToXml(ByVal xmlSchedules As XmlElement, ByVal dtSchedule As DataTable, ByVal strScheduleName As String)
        Dim xmlSchedule As XmlElement = SwXml.CreateChildElementNode(xmlSchedules, "Schedule")
        SwXml.SetAttributeValue(xmlSchedule, "name", strScheduleName, True)
        Dim xmlScheduleRows As XmlElement = SwXml.CreateChildElementNode(xmlSchedule, "ScheduleRows")
        For Each r As DataRow In dtSchedule.Rows
            SaveScheduleRowToXml(xmlScheduleRows, r)
        Next
    End Sub

    Private Sub SaveScheduleRowToXml(ByVal xmlScheduleRows As XmlElement, ByVal drScheduleRow As DataRow)
        Dim xmlScheduleRow As XmlElement = SwXml.CreateChildElementNode(xmlScheduleRows, "ScheduleRow")
        SwXml.SaveDataRowToXml(xmlScheduleRow, drScheduleRow)
    End Sub

    ''' <summary>
    ''' Returns the first non-empty message from a schedule, or an empty string when every schedule
    ''' loaded without one.
    ''' </summary>
    Public Function LoadSchedulesFromXml(ByVal valves As ValveTable, ByVal xmlDoc As XmlDocument, ByVal intRegion As DalvirixRegion) As String
        Dim strMessage As String = String.Empty
        ' The path finds Schedule elements under any DalvirixPsFile/Schedules in the document.
        ' Loading stops at the first schedule that returns a message, so later schedules stay
        ' unloaded, and rows are appended to whatever the tables already hold.
        Dim schedules As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("//DalvirixPsFile/Schedules/Schedule")
        For Each schedule As XmlElement In schedules
            strMessage = LoadScheduleTableFromXml(valves, schedule, intRegion)
            If strMessage <> String.Empty Then Exit For
        Next
        Return strMessage
    End Function

    ''' <summary>
    ''' Rows are rebuilt column by column from XML into a new row of the matching table, and their
    ''' catalog links are then attached again. Missing and archived part numbers are collected
    ''' across all rows and reported in one message. Missing numbers are deduplicated through
    ''' SwList.UniqueValues, and a blank line separates them from the archived list.
    ''' </summary>
    Private Function LoadScheduleTableFromXml(ByVal valves As ValveTable, ByVal xmlSchedule As XmlElement, ByVal intRegion As DalvirixRegion) As String
        Dim strMessage As String = String.Empty
        Dim strScheduleName As String = SwXml.GetAttributeString(xmlSchedule, "name", "")
        Dim listMissingParts As New List(Of String)
        Dim listArchivedParts As New List(Of String)
        ' The name attribute is parsed against the enum names that SaveSchedulesToXml writes; a
        ' name that does not parse yields Unknown.
        Dim intTableName As ScheduleTableName = SwEnum.Parse(Of ScheduleTableName)(strScheduleName, ScheduleTableName.Unknown)
        If intTableName = ScheduleTableName.Unknown Then
            strMessage = "Unknown schedule table."
        End If
        Dim xmlScheduleRows As XmlNodeList = xmlSchedule.SelectNodes("ScheduleRows/ScheduleRow")
        Dim dataTable As DataTable = GetDataTable(intTableName)
        For Each xmlScheduleEntry As XmlElement In xmlScheduleRows
            Dim customRow As DataRow = dataTable.NewRow
            SwXml.LoadDataRowFromXml(xmlScheduleEntry, customRow)

            'now we will also update the valve row and the accessorymfgpartnumber of the assembly row
            Dim sRow As New ScheduleRow(customRow)
            If Not sRow.IsAccessory AndAlso intTableName <> ScheduleTableName.DamperActuator Then
                ' Assembly rows with accessories get DalvirixTable.SelectAccessoryText written
                ' back into AccessoryMfgPartNumber; accessory rows, and damper actuator rows, which
                ' have no valve, skip all part lookups.
                If sRow.HasAccessories Then customRow("AccessoryMfgPartNumber") = DalvirixTable.SelectAccessoryText

                ' Apostrophes are doubled for the DataTable Select expression, so a part number
                ' such as O'R becomes the literal 'O''R' instead of ending the string early. Only
                ' the first match is used.
                Dim valveInfo() As DataRow = valves.ValveDataView.Table.Select("MfgPartNumber = '" & sRow.ValveMfgPartNumber.Replace("'", "''") & "'")
                If valveInfo.Length > 0 Then
                    sRow.ValveRow = valveInfo(0)
                    If sRow.IsValveArchived Then
                        listArchivedParts.Add(sRow.ValveMfgPartNumber)
                    End If
                Else
                    listMissingParts.Add(sRow.ValveMfgPartNumber)
                End If

                ' The actuator lookup combines the valve and actuator part numbers with the global
                ' region setting. A Nothing result is still assigned to ActuatorRow, and the
                ' actuator number is then reported as missing.
                Dim actuatorInfo As DataRow = ActuatorTable.FindActuator(sRow.ValveMfgPartNumber, sRow.ActuatorMfgPartNumber, DalvirixGlobals.Current.Region)
                sRow.ActuatorRow = actuatorInfo
                If actuatorInfo Is Nothing Then
                    listMissingParts.Add(sRow.ActuatorMfgPartNumber)
                Else
                    If sRow.IsActuatorArchived Then listArchivedParts.Add(sRow.ActuatorMfgPartNumber)
                End If
            End If


            ' The row is added only after its links are set, and rows with missing parts are added
            ' as well.
            dataTable.Rows.Add(customRow)
        Next

        If listMissingParts.Count > 0 Then
            listMissingParts = SwList.UniqueValues(listMissingParts)
            strMessage = "The following parts could not be found: " & SwList.Join(listMissingParts, ", ", "", "")
        End If
        If listArchivedParts.Count > 0 Then
            If strMessage <> String.Empty Then strMessage &= ControlChars.CrLf & ControlChars.CrLf
            strMessage &= "The following parts are no longer available: " & SwList.Join(listArchivedParts, ", ", "", "")
        End If


        Return strMessage
    End Function

    ''' <summary>
    ''' Builds a row through AddPart from the part numbers and application values in the XML
    ''' element, instead of copying columns. A missing valve returns before the actuator lookup, so
    ''' only the valve number is recorded. Missing parts are reported through listMissingParts, and
    ''' every path returns an empty string.
    ''' </summary>
    Private Function LoadScheduleRowFromXml(ByVal waterAssemblyPartSelector As uctWaterAssemblyPartSelection, ByVal xmlScheduleRow As XmlElement, ByVal listScheduleRows As XmlNodeList, ByVal intApplication As ScheduleTableName, ByVal intRegion As DalvirixRegion, ByVal listMissingParts As List(Of String)) As String
        Dim strValveMfgPartNumber As String = SwXml.GetChildNodeText(xmlScheduleRow, "ValveMfgPartNumber", "")
        Dim strActuatorMfgPartNumber As String = SwXml.GetChildNodeText(xmlScheduleRow, "ActuatorMfgPartNumber", "")
        Dim drValve As DataRow = waterAssemblyPartSelector.Valves.GetValveRow(strValveMfgPartNumber)
        If drValve Is Nothing Then
            listMissingParts.Add(strValveMfgPartNumber)
            Return String.Empty
        End If
        Dim drActuator As DataRow = ActuatorTable.FindActuator(strValveMfgPartNumber, strActuatorMfgPartNumber, intRegion)
        If drActuator Is Nothing Then
            listMissingParts.Add(strActuatorMfgPartNumber)
            Return String.Empty
        End If
        Dim dblFlow As Double = SwXml.GetChildNodeTextAsDouble(xmlScheduleRow, "Flow", 0)
        ' The pressure independent schedule stores its flow under RequiredFlow, so that element
        ' replaces Flow there; absent elements read as 0.
        If intApplication = ScheduleTableName.PressureIndependent Then dblFlow = SwXml.GetChildNodeTextAsDouble(xmlScheduleRow, "RequiredFlow", 0)
        Dim dblInletPressure As Double = SwXml.GetChildNodeTextAsDouble(xmlScheduleRow, "InletPressure", 0)
        Dim dblOutletPressure As Double = SwXml.GetChildNodeTextAsDouble(xmlScheduleRow, "OutletPressure", 0)
        Dim dblDifferentialPressure As Double = SwXml.GetChildNodeTextAsDouble(xmlScheduleRow, "DifferentialPressure", 0)
        Dim dblRequiredCvKvs As Double = SwXml.GetChildNodeTextAsDouble(xmlScheduleRow, "RequiredCvKvs", 0)

        Dim params As New ValveApplicationParameters(dblFlow, dblInletPressure, dblOutletPressure, dblDifferentialPressure, dblRequiredCvKvs)

        Dim scheduleRow As ScheduleRow = AddPart(drValve, drActuator, params, waterAssemblyPartSelector, intApplication)

        Return String.Empty
    End Function

    ''' <summary>
    ''' Matches saved accessory part numbers against the accessories available for this assembly's
    ''' valve, actuator and product line, then adds all the found ones in one call. An empty list
    ''' returns before any lookup, and unmatched numbers go to listMissingParts and are skipped.
    ''' </summary>
    Private Sub LoadAccessoryRowsFromXml(ByVal sRow As ScheduleRow, ByVal listAccessoryXmlRows As List(Of XmlElement), ByVal listMissingParts As List(Of String))
        If listAccessoryXmlRows.Count = 0 Then Exit Sub
        Dim drv As DataTable = ScheduleRow.GetAccessories(sRow.ValveMfgPartNumber, sRow.ActuatorMfgPartNumber, sRow.ActuatorProductLine, sRow, ScheduleTableName.Unknown)
        Dim hlt As New Aldenor.Data.SwLookupTable(drv)
        hlt.IgnoreErrors = True
        Dim dr As DataRow
        Dim listAccessories As New List(Of DataRow)
        ' listAccessories and listQty are filled together, so index n of each describes the same
        ' accessory; a missing Qty element counts as 1.
        Dim listQty As New List(Of Integer)
        Dim strPartNumber As String
        For Each xmlAccessoryRow As XmlElement In listAccessoryXmlRows
            strPartNumber = SwXml.GetChildNodeText(xmlAccessoryRow, "RowMfgPartNumber", "")
            dr = hlt.FindRow("MfgPartNumber", strPartNumber, String.Empty)
            If dr Is Nothing Then
                listMissingParts.Add(strPartNumber)
                Continue For
            End If
            listAccessories.Add(dr)
            listQty.Add(SwXml.GetChildNodeTextAsInteger(xmlAccessoryRow, "Qty", 1))
        Next
        sRow.AddAccessories(listAccessories, listQty)
    End Sub

#End Region

    ''' <summary>
    ''' Sums ExtendedPrice over every row of all five tables, accessory rows included.
    ''' </summary>
    Public Function GetTotalPrices() As Double
        Dim dblTotalPrices As Double = 0
        dblTotalPrices += GetApplicationTotal(ScheduleTableName.Water)
        dblTotalPrices += GetApplicationTotal(ScheduleTableName.Steam)
        dblTotalPrices += GetApplicationTotal(ScheduleTableName.PressureIndependent)
        dblTotalPrices += GetApplicationTotal(ScheduleTableName.DamperActuator)
        dblTotalPrices += GetApplicationTotal(ScheduleTableName.Retrofit)

        Return dblTotalPrices
    End Function

    Public Function GetApplicationTotal(ByVal intScheduleTableName As ScheduleTableName) As Double
        Dim dblTotal As Double = 0

        Dim dt As DataTable = GetDataTable(intScheduleTableName)
        For Each r As DataRow In dt.Rows
            ' 0 is passed as the fallback value, so a row without an ExtendedPrice adds nothing.
            dblTotal += SwDataRow.GetDoubleValue(r, "ExtendedPrice", 0, 0)
        Next

        Return dblTotal
    End Function

    ''' <summary>
    ''' Recalculates prices row by row through ScheduleRow.UpdatePrices on all five tables,
    ''' accessories included. Any row this changes raises RowChanged, which marks the project dirty.
    ''' </summary>
    Public Sub UpdateNetPrices()
        UpdateNetPricesOnTable(Me.WaterSchedule)
        UpdateNetPricesOnTable(Me.SteamSchedule)
        UpdateNetPricesOnTable(Me.PressureIndependentSchedule)
        UpdateNetPricesOnTable(Me.DamperActuatorSchedule)
        UpdateNetPricesOnTable(Me.RetrofitSchedule)
    End Sub

    Private Sub UpdateNetPricesOnTable(ByVal dt As DataTable)
        Dim sRow As ScheduleRow
        For Each r As DataRow In dt.Rows
            sRow = New ScheduleRow(r)
            sRow.UpdatePrices()
        Next
    End Sub

    ''' <summary>
    ''' Returns only assembly rows, never accessories, in ScheduleTables order and then each table's
    ''' row order. Each entry is a new ScheduleRow wrapper over the live DataRow.
    ''' </summary>
    Public Function GetAllScheduleRows() As List(Of ScheduleRow)
        Dim list As New List(Of ScheduleRow)
        For Each dt As DataTable In Me.ScheduleTables
            For Each r As DataRow In dt.Rows
                Dim sRow As New ScheduleRow(r)
                If Not sRow.IsAccessory Then list.Add(sRow)
            Next
        Next

        Return list
    End Function

End Class
