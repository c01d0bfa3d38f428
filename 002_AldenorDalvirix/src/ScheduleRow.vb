' Wraps one row of a schedule DataTable. It reads and writes that row's typed columns, fills it
' from valve and actuator rows or from a damper actuator row, and works out its prices, program
' code, setup code and assembly part number by querying the connection held in
' DalvirixGlobals.Current. Accessory lines are extra rows in the same table, linked to their
' parent by ParentAssembly = AssemblyId and numbered "parentPos.n". Initialize must run before the
' pricing and part-number members, because it creates the AssemblyId and Pos and stores the valve
' and actuator rows that later queries read. Region decides the work done: EU skips pricing,
' setup-code and program-code loading, and only AM uses the family-based accessory query.
Imports System.Data
Imports Aldenor.Data
Imports Aldenor.Types

''' <summary>
''' Holds no data of its own apart from the schedule-table field. Every property reads or writes the
''' wrapped DataRow, so two wrappers over the same row see each other's changes at once.
''' </summary>
Public Class ScheduleRow

    ''' <summary>
    ''' The row being wrapped. It is set by the constructors and cleared by Delete, and every column
    ''' property dereferences it.
    ''' </summary>
    Private mvarRow As DataRow
    ''' <summary>
    ''' Set only by the Initialize overloads and read by the Water check in the valve Initialize.
    ''' ScheduleName is a separate value derived from the table name.
    ''' </summary>
    Private mvarScheduleTable As ScheduleTableName

    ''' <summary>
    ''' SetUpPricing fills this with a new Guid. Accessory rows store the same Guid in
    ''' ParentAssembly, and every child lookup in this class filters on its string form.
    ''' </summary>
    ReadOnly Property AssemblyId As Guid
        Get
            Return SwDataRow.GetGuidValue(Me.Row, "AssemblyId")
        End Get
    End Property

    ReadOnly Property IsAccessory As Boolean
        Get
            Return SwDataRow.GetBooleanValue(Me.Row, "IsAccessory")
        End Get
    End Property

    ''' <summary>
    ''' Reads from the stored valve-body row, not from the schedule row itself.
    ''' </summary>
    ReadOnly Property IsValveArchived As Boolean
        Get
            Return SwDataRow.GetBooleanValue(Me.ValveRow, "IsValveArchived")
        End Get
    End Property

    ''' <summary>
    ''' Reads from the stored actuator row, not from the schedule row itself.
    ''' </summary>
    ReadOnly Property IsActuatorArchived As Boolean
        Get
            Return SwDataRow.GetBooleanValue(Me.ActuatorRow, "IsActuatorArchived")
        End Get
    End Property

    ''' <summary>
    ''' Returned as text so it can be placed directly into the AssemblyId filter built by
    ''' GetParentRow.
    ''' </summary>
    ReadOnly Property ParentAssembly As String
        Get
            Return SwDataRow.GetGuidValue(Me.Row, "ParentAssembly").ToString()
        End Get
    End Property

    ''' <summary>
    ''' Position label of the form "n" for an assembly or "n.m" for an accessory.
    ''' </summary>
    Property Pos As String
        Get
            Return SwDataRow.GetStringValue(Me.Row, "Pos")
        End Get
        Set(ByVal Value As String)
            Me.Row("Pos") = Value

            ' Setting Pos also derives PosNumeric as whole part × 100 + suffix. For example, "3"
            ' gives 300, "3.2" gives 302 and "3.10" gives 310, so sorting by PosNumeric keeps
            ' children directly after their parent as long as the suffix stays below 100. A
            ' non-numeric part makes CInt or CDbl throw, and any part after a second dot is
            ' ignored.
            Dim strPos As String = Value
            Dim strings As String() = strPos.Split(New Char() {"."c})
            Dim iPos As Double = CInt(strings(0)) * 100
            If (strings.Length > 1) Then
                iPos = iPos + CDbl(strings(1))
            End If
            Me.PosNumeric = iPos
        End Set
    End Property

    ''' <summary>
    ''' The sort key used by RenumberAccessories. It reads 0 when the column is null.
    ''' </summary>
    Property PosNumeric As Double
        Get
            Return SwDataRow.GetDoubleValue(Me.Row, "PosNumeric", 0)
        End Get
        Set(ByVal Value As Double)
            Me.Row("PosNumeric") = Value
        End Set
    End Property

    Property Location As String
        Get
            Return SwDataRow.GetStringValue(Me.Row, "Location")
        End Get
        Set(ByVal Value As String)
            Me.Row("Location") = Value
        End Set
    End Property

    Property Tag As String
        Get
            Return SwDataRow.GetStringValue(Me.Row, "Tag")
        End Get
        Set(ByVal Value As String)
            Me.Row("Tag") = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of semicolon-separated tags, written by SetTag. UpdatePrices only checks whether it
    ''' is above zero.
    ''' </summary>
    Property NumTags As Integer
        Get
            Return SwDataRow.GetIntegerValue(Me.Row, "NumTags")
        End Get
        Set(ByVal Value As Integer)
            Me.Row("NumTags") = Value
        End Set
    End Property

    Property RowMfgPartNumber As String
        Get
            Return SwDataRow.GetStringValue(Me.Row, "RowMfgPartNumber")
        End Get
        Set(ByVal Value As String)
            Me.Row("RowMfgPartNumber") = Value
        End Set
    End Property

    Property AssemblyDatasheet As String
        Get
            Return SwDataRow.GetStringValue(Me.Row, "AssemblyDatasheet")
        End Get
        Set(ByVal Value As String)
            Me.Row("AssemblyDatasheet") = Value
        End Set
    End Property

    Property PipeSize As String
        Get
            Return SwDataRow.GetStringValue(Me.Row, "PipeSize")
        End Get
        Set(ByVal Value As String)
            Me.Row("PipeSize") = Value
        End Set
    End Property

    Property PCode As String
        Get
            Return SwDataRow.GetStringValue(Me.Row, "PCode")
        End Get
        Set(ByVal Value As String)
            Me.Row("PCode") = Value
        End Set
    End Property

    Property PCodeDescription As String
        Get
            Return SwDataRow.GetStringValue(Me.Row, "PCodeDescription")
        End Get
        Set(ByVal Value As String)
            Me.Row("PCodeDescription") = Value
        End Set
    End Property

    ''' <summary>
    ''' Added on top of BaseListPrice by UpdatePrices. A null column counts as 0.
    ''' </summary>
    Property PCodePrice As Double
        Get
            Return SwDataRow.GetDoubleValue(Me.Row, "PCodePrice", 0.0)
        End Get
        Set(ByVal Value As Double)
            Me.Row("PCodePrice") = Value
        End Set
    End Property

    ''' <summary>
    ''' Written by LoadSetupCode and SetSetupCode. It holds DalvirixTable.SelectText while the user
    ''' still has to pick a code, which UpdateAssemblyPartNumber reacts to.
    ''' </summary>
    ReadOnly Property SetupCode As String
        Get
            Return SwDataRow.GetStringValue(Me.Row, "SetupCode")
        End Get
    End Property

    Property ScheduleTable As ScheduleTableName
        Get
            Return mvarScheduleTable
        End Get
        Set(ByVal intSchedule As ScheduleTableName)
            mvarScheduleTable = intSchedule
        End Set
    End Property

    ReadOnly Property ValveCvRating As Double
        Get
            Return SwDataRow.GetDoubleValue(Me.Row, "ValveCvRating", 0.0)
        End Get
    End Property

    ReadOnly Property ValveMfgPartNumber As String
        Get
            Return SwDataRow.GetStringValue(Me.Row, "ValveMfgPartNumber")
        End Get
    End Property

    ReadOnly Property ActuatorMfgPartNumber As String
        Get
            Return SwDataRow.GetStringValue(Me.Row, "ActuatorMfgPartNumber")
        End Get
    End Property

    ''' <summary>
    ''' Taken from the stored actuator row. GetAccessories and GetPCodeSqlSelect match it against
    ''' pipe-delimited family lists.
    ''' </summary>
    ReadOnly Property ActuatorProductLine As String
        Get
            Return SwDataRow.GetStringValue(Me.ActuatorRow, "ActuatorProductLine")
        End Get
    End Property

    ''' <summary>
    ''' Price before the program-code and tag additions. UpdatePrices rebuilds ListPrice from it on
    ''' every call, so edits to ListPrice alone are overwritten.
    ''' </summary>
    Property BaseListPrice As Double
        Get
            Return SwDataRow.GetDoubleValue(Me.Row, "BaseListPrice")
        End Get
        Set(ByVal Value As Double)
            Me.Row("BaseListPrice") = Value
        End Set
    End Property

    ''' <summary>
    ''' Derived value outside the EU region: BaseListPrice + PCodePrice, plus 10 when tags exist.
    ''' </summary>
    Property ListPrice As Double
        Get
            Return SwDataRow.GetDoubleValue(Me.Row, "ListPrice")
        End Get
        Set(ByVal Value As Double)
            Me.Row("ListPrice") = Value
        End Set
    End Property

    ''' <summary>
    ''' ListPrice times the discount multiplier for this row's Application, computed in
    ''' UpdatePrices.
    ''' </summary>
    Property NetPrice As Double
        Get
            Return SwDataRow.GetDoubleValue(Me.Row, "NetPrice")
        End Get
        Set(ByVal Value As Double)
            Me.Row("NetPrice") = Value
        End Set
    End Property

    ''' <summary>
    ''' NetPrice times Qty.
    ''' </summary>
    Property ExtendedPrice As Double
        Get
            Return SwDataRow.GetDoubleValue(Me.Row, "ExtendedPrice")
        End Get
        Set(ByVal Value As Double)
            Me.Row("ExtendedPrice") = Value
        End Set
    End Property

    Property Qty As Integer
        Get
            Return SwDataRow.GetIntegerValue(Me.Row, "Qty")
        End Get
        Set(ByVal Value As Integer)
            Me.Row("Qty") = Value
        End Set
    End Property

    ''' <summary>
    ''' Row is a DataRow from the table Valve Bodies
    ''' </summary>
    ''' <remarks></remarks>
    Property ValveRow As DataRow
        Get
            ' The whole DataRow object is stored in an object-typed column. DBNull means no row
            ' has been stored yet, and that case is returned as Nothing.
            If DBNull.Value.Equals(Me.Row("ValveRow")) Then
                Return Nothing
            Else
                Return Me.Row("ValveRow")
            End If
        End Get
        Set(ByVal objDataRow As DataRow)
            Me.Row("ValveRow") = objDataRow
        End Set
    End Property

    ''' <summary>
    ''' Row is a datarow from the table Actuators
    ''' </summary>
    ''' <remarks></remarks>
    Property ActuatorRow As DataRow
        Get
            ' Same storage rule as ValveRow. Damper rows set only this one.
            If DBNull.Value.Equals(Me.Row("ActuatorRow")) Then
                Return Nothing
            Else
                Return Me.Row("ActuatorRow")
            End If
        End Get
        Set(ByVal objDataRow As DataRow)
            Me.Row("ActuatorRow") = objDataRow
        End Set
    End Property

    ''' <summary>
    ''' Uses the private helper, so an unset column reads as False instead of throwing.
    ''' </summary>
    ReadOnly Property HasAccessories As Boolean
        Get
            Return GetBooleanValue("HasAccessories")
        End Get
    End Property

    ReadOnly Property HasSetupCodes As Boolean
        Get
            Return GetBooleanValue("HasSetupCodes")
        End Get
    End Property

    ReadOnly Property TableName As String
        Get
            Return Me.Row.Table.TableName
        End Get
    End Property

    ''' <summary>
    ''' LoadPCode writes this only when the program-code query returns zero rows or more than one
    ''' row. Null reads as 0.
    ''' </summary>
    ReadOnly Property PCodeCount As Integer
        Get
            If IsDBNull(Me.Row("PCodeCount")) Then
                Return 0
            Else
                Return CInt(Me.Row("PCodeCount"))
            End If
        End Get
    End Property

    ''' <summary>
    ''' Parsed from the table name, falling back to Unknown. It selects the discount multiplier and
    ''' adds the PICCV filter in GetPCodeSqlSelect.
    ''' </summary>
    ReadOnly Property Application As ValveApplicationMode
        Get
            Return SwEnum.Parse(Of ValveApplicationMode)(Me.Row.Table.TableName, ValveApplicationMode.Unknown)
        End Get
    End Property

    ''' <summary>
    ''' Also parsed from the table name, not from the ScheduleTable field. All schedule-specific
    ''' branches for part numbers, program codes and accessories use this value.
    ''' </summary>
    ReadOnly Property ScheduleName As ScheduleTableName
        Get
            Return SwEnum.Parse(Of ScheduleTableName)(Me.Row.Table.TableName, ScheduleTableName.Unknown)
        End Get
    End Property

    ''' <summary>
    ''' Treats a DBNull cell as False. Any other value goes through CBool.
    ''' </summary>
    Private Function GetBooleanValue(ByVal strColumnName As String) As Boolean
        If IsDBNull(Me.Row(strColumnName)) Then
            Return False
        Else
            Return CBool(Me.Row(strColumnName))
        End If
    End Function

    Public Property Row As DataRow
        Get
            Return mvarRow
        End Get
        Set(ByVal Value As DataRow)
            mvarRow = Value
        End Set
    End Property

    ''' <summary>
    ''' Keeps a reference to the given row. No copy is made and no columns are initialized.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow)
        Me.Row = dr
    End Sub

    Public Sub New(ByVal dgvRow As DataGridViewRow)
        ' Relies on the grid row being bound through a DataRowView. The schedule row is the view's
        ' underlying DataRow.
        Dim drv As DataRowView = dgvRow.DataBoundItem

        Me.Row = drv.Row
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; for example,
    ''' "A'B" becomes "A''B". Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal strValue As String) As String
        If strValue Is Nothing Then
            Return String.Empty
        End If
        Return strValue.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Fills a damper-actuator schedule row. Same-named columns are copied from the calculation
    ''' row, the calculation parameters that are set go into application columns, the actuator row
    ''' is stored, and then SetUpPricing runs.
    ''' </summary>
    Public Sub Initialize(ByVal damperActuatorRow As DataRow, ByVal parameters As DamperActuatorParameters, intScheduletableName As ScheduleTableName)

        Me.ScheduleTable = intScheduletableName

        ' Copy data from the calculation table to the schedule
        For Each col As DataColumn In Me.Row.Table.Columns
            ' Only columns present in both tables are copied. Schedule columns with no match keep
            ' their current value.
            If damperActuatorRow.Table.Columns.Contains(col.ColumnName) Then
                Me.Row(col.ColumnName) = damperActuatorRow(col.ColumnName)

                ' The copied ListPrice is replaced by the calculation row's ActuatorPrice.
                If col.ColumnName = "ListPrice" Then
                    Me.Row(col.ColumnName) = damperActuatorRow("ActuatorPrice")
                End If
            End If
        Next

        ' Sets ListPrice again through the typed getter, so a missing or null ActuatorPrice
        ' becomes 0 instead of DBNull.
        Me.ListPrice = SwDataRow.GetDoubleValue(damperActuatorRow, "ActuatorPrice", 0.0)

        With parameters
            ' Dimensions, flows and torques are written only when positive, so zero stays as "not
            ' given". The blade type on the next lines is always written.
            If (.DamperArea > 0.0) Then Me.AddAppField(.DamperAreaName, .DamperArea)
            If (.DamperHeight > 0.0) Then Me.AddAppField(.DamperHeightName, .DamperHeight)
            If (.DamperWidth > 0.0) Then Me.AddAppField(.DamperWidthName, .DamperWidth)
            If (.DamperDiameter > 0.0) Then Me.AddAppField(.DamperDiameterName, .DamperDiameter)
            Me.AddAppField(.DamperBladeTypeName, .DamperBladeType)
            If (.AirFlowCFM > 0.0) Then Me.AddAppField(.AirFlowCFMName, .AirFlowCFM)
            If (.AirFlowFPM > 0.0) Then Me.AddAppField(.AirFlowFPMName, .AirFlowFPM)
            If (.ManufacturersTorqueRating > 0.0) Then _
              Me.AddAppField(.ManufacturersTorqueRatingName, .ManufacturersTorqueRating)
            If (.CalculatedRequiredTorque > 0.0) Then _
              Me.AddAppField(.CalculatedRequireTorqueName, .CalculatedRequiredTorque)
        End With

        ' Must come before SetUpPricing, because ActuatorProductLine, the program-code query and
        ' the damper part number all read ActuatorRow.
        Me.ActuatorRow = damperActuatorRow
        Me.SetUpPricing()
    End Sub

    ''' <summary>
    ''' Fills a valve-assembly schedule row. Matching columns are copied from both source rows, the
    ''' application parameters are recorded, both rows are stored, and then pricing, the datasheet
    ''' text and the setup-code state are set up.
    ''' </summary>
    Public Sub Initialize(ByVal valveRow As DataRow, ByVal actuatorRow As DataRow, ByVal appParams As ValveApplicationParameters, intScheduleTableName As ScheduleTableName)

        Me.ScheduleTable = intScheduleTableName

        'Copy matching colummbs
        For Each col As DataColumn In Me.Row.Table.Columns
            ' When both tables have a column, the valve row wins. The one exception is
            ' ActuatorValveCloseOffText, which falls through to the actuator row.
            If valveRow.Table.Columns.Contains(col.ColumnName) AndAlso col.ColumnName <> "ActuatorValveCloseOffText" Then
                Me.Row(col.ColumnName) = valveRow(col.ColumnName)
            ElseIf actuatorRow.Table.Columns.Contains(col.ColumnName) Then
                Me.Row(col.ColumnName) = actuatorRow(col.ColumnName)
            End If
        Next

        'Add intermediate parameters
        Me.AddAppField("Flow", appParams.Flow)
        ' Flow and RequiredFlow both receive appParams.Flow. As with every AddAppField call, a
        ' name the table lacks is skipped.
        Me.AddAppField("RequiredFlow", appParams.Flow)
        Me.AddAppField("DifferentialPressure", appParams.DifferentialPressure)
        Me.AddAppField("InletPressure", appParams.InletPressure)
        Me.AddAppField("OutletPressure", appParams.OutletPressure)
        Me.AddAppField("RequiredCvKvs", appParams.CvKvs)
        Me.AddAppField("PipeSize", appParams.PipeSize)
        Me.AddAppField("Power", appParams.Power)
        Me.AddAppField("DeltaTemp", appParams.DeltaTemp)

        ' Both rows must be stored before SetUpPricing. SetAccessoriesColumn passes this object to
        ' GetAccessories, which reads ValveRow, and the program-code and part-number steps read
        ' the actuator data.
        Me.ValveRow = valveRow
        Me.ActuatorRow = actuatorRow

        ' Decided by the ScheduleTable argument given to this call, not by the table name.
        If Me.ScheduleTable = ScheduleTableName.Water Then
            Me.AddAppField("ActualDifferentialPressure", appParams.ActualDifferentialPressure)
        End If

        'Setup pricing
        Me.SetUpPricing()

        'Parse datasheet column
        Me.AssemblyDatasheet = DalvirixTable.ParseDatasheetColumn( _
          SwDataRow.GetStringValue(Me.Row, "AssemblyDatasheet"))

        'Load the setupcode
        Me.LoadSetupCode()

    End Sub

    ''' <summary>
    ''' Common tail of both Initialize overloads. The part number inside it is built from whatever
    ''' SetupCode the row held before the valve Initialize calls LoadSetupCode.
    ''' </summary>
    Private Sub SetUpPricing()

        'Setup pricing
        Me.BaseListPrice = Me.ListPrice
        ' SetQty also runs UpdatePrices, so ListPrice, NetPrice and ExtendedPrice are computed
        ' here from the copied base price.
        Me.SetQty(1)

        'Additional schedule columns
        Me.Row("AssemblyId") = Guid.NewGuid()
        Me.Row("IsAccessory") = False
        ' Counts rows already in the table whose IsAccessory is False. For example, two such rows
        ' give Pos "3" and PosNumeric 300. Whether this row counts itself depends on whether it
        ' has been added to the table.
        Me.Pos = CStr(Me.Row.Table.Select("IsAccessory = False").Length + 1)
        Me.SetAccessoriesColumn()

        Me.LoadPCode()

        'Update the part number
        Me.UpdateAssemblyPartNumber()

    End Sub

    ''' <summary>
    ''' Lets the same parameter calls serve schedule tables with different column sets. A missing
    ''' column is ignored without error.
    ''' </summary>
    Public Sub AddAppField(ByVal strColumnName As String, ByVal objValue As Object)
        If Not Me.Row.Table.Columns.Contains(strColumnName) Then
            Exit Sub
        End If

        Me.Row(strColumnName) = objValue
    End Sub

    ''' <summary>
    ''' Update the Schedule row with a new row from the Valve Bodies and Actuators table
    ''' </summary>
    ''' <param name="valveRow">Row from the Valve Bodies table</param>
    ''' <param name="actuatorRow">Row from the Actuators table</param>
    ''' <remarks></remarks>
    Public Sub UpdateScheuleRowWithNewValveActuator(ByVal valveRow As DataRow, ByVal actuatorRow As DataRow)

        'Copy common colummbs
        For Each col As DataColumn In Me.Row.Table.Columns
            ' Same copy precedence as the valve Initialize: the valve row first, except
            ' ActuatorValveCloseOffText.
            If valveRow.Table.Columns.Contains(col.ColumnName) AndAlso col.ColumnName <> "ActuatorValveCloseOffText" Then
                Me.Row(col.ColumnName) = valveRow(col.ColumnName)
            ElseIf actuatorRow.Table.Columns.Contains(col.ColumnName) Then
                Me.Row(col.ColumnName) = actuatorRow(col.ColumnName)
            End If
        Next

        'Store the valve/actuator rows
        Me.ValveRow = valveRow
        Me.ActuatorRow = actuatorRow

        'Update the pricing
        Me.BaseListPrice = Me.ListPrice

        'Parse datasheet column
        Me.Row("AssemblyDatasheet") = DalvirixTable.ParseDatasheetColumn( _
          SwDataRow.GetStringValue(Me.Row, "AssemblyDatasheet"))

        'Clear the accessories
        Me.RemoveAllAccessories()
        ' SetAccessoriesColumn can only set the flags to true, so they must be cleared first or
        ' the old assembly's state would remain.
        Me.Row("HasAccessories") = False
        Me.Row("AccessoryMfgPartNumber") = String.Empty
        Me.SetAccessoriesColumn()

        'Load the setupcode
        Me.LoadSetupCode()

        'Update PCode and partnumber
        Me.LoadPCode()
        Me.UpdateAssemblyPartNumber()
        ' LoadPCode may change PCode, so prices are recomputed last.
        Me.UpdatePrices()

    End Sub

    ''' <summary>
    ''' Writing Qty alone would leave ExtendedPrice stale, so this also reprices the row.
    ''' </summary>
    Public Sub SetQty(intQty As Integer)
        Me.Qty = intQty
        Me.UpdatePrices()
    End Sub

    ''' <summary>
    ''' Trims the tag text, stores it and counts its entries. When strTag is Nothing, Tag is cleared
    ''' and NumTags and prices are left unchanged.
    ''' </summary>
    Public Sub SetTag(strTag As String)

        If strTag IsNot Nothing Then
            strTag = strTag.Trim()
        End If

        Me.Tag = strTag

        Dim intNumTags As Integer
        If strTag Is Nothing Then
            Exit Sub
        End If

        ' Every separator counts. "A; B;C" gives 3 and "A;" gives 2. An empty string splits into
        ' one element, so the check below resets it to 0; whitespace-only input also reaches 0
        ' because it was trimmed first.
        Dim tagStrings As String() = strTag.Split(";"c)
        intNumTags = tagStrings.Length

        If strTag = String.Empty Then
            intNumTags = 0
        End If

        Me.NumTags = intNumTags

        Me.UpdatePrices()

    End Sub

    ''' <summary>
    ''' Example: BaseListPrice 200 and PCodePrice 15 give 215, and any NumTags above zero (including
    ''' 3) adds 10 once, giving 225. A multiplier of 0.5 then gives NetPrice 112.5, and Qty 4 gives
    ''' ExtendedPrice 450. In the EU region all price columns are left untouched.
    ''' </summary>
    Public Sub UpdatePrices()

        If DalvirixGlobals.Current.Region = DalvirixRegion.EU Then
            'Pricing is not supported for the EU region
            Exit Sub
        End If

        'Put PCode price in ListPrice
        Me.ListPrice = Me.BaseListPrice + Me.PCodePrice

        'Add the $10 per tag
        If Me.NumTags > 0 Then
            Me.ListPrice = Me.ListPrice + 10
        End If

        Me.NetPrice = Me.ListPrice() * DalvirixGlobals.Current.DiscountMultiplier(Me.Application)
        Me.ExtendedPrice = Me.NetPrice * Me.Qty

    End Sub

    ''' <summary>
    ''' Loads the setup codes for a valve/actuator assembly
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadSetupCode()

        ' The query only counts matches. When any exist, SetupCode becomes the select prompt so
        ' the user must choose one. When the query returns Nothing, both columns keep their
        ' previous values and the error text is not checked.
        If DalvirixGlobals.Current.Region = DalvirixRegion.EU Then
            'Pricing is not supported for the EU region
            Exit Sub
        End If

        Dim dt As DataTable
        Dim strErrorMessage As String
        Dim sqlStatment As String

        'Load the setup codes
        sqlStatment = String.Format("SELECT AssemblyMfgPartNumber, SetupCode FROM ValveAssemblies WHERE ValveMfgPartNumber = '{0}' AND ActuatorMfgPartNumber = '{1}' AND SetupCode IS NOT NULL", _
                                    SqlText(Me.ValveMfgPartNumber), SqlText(Me.ActuatorMfgPartNumber))

        strErrorMessage = String.Empty
        dt = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(sqlStatment, "Setup", strErrorMessage)

        'Check for SQL error
        If dt Is Nothing Then
            Exit Sub
        End If


        If dt.Rows.Count = 0 Then
            Me.Row("SetupCode") = String.Empty
            Me.Row("HasSetupCodes") = False
        Else
            Me.Row("SetupCode") = DalvirixTable.SelectText
            Me.Row("HasSetupCodes") = True
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string for schedules other than Water, Steam, PressureIndependent and
    ''' DamperActuator.
    ''' </summary>
    Public Function GetPCodeSqlSelect() As String

        Dim sqlStatement As String = ""

        Select Case Me.ScheduleName
            Case ScheduleTableName.Water, ScheduleTableName.Steam, ScheduleTableName.PressureIndependent
                ' Any "2*" is removed from the actuator part number before matching; for example,
                ' "2*AB12" is matched as "AB12".
                sqlStatement = String.Format("SELECT DISTINCT ProgramCodes.* FROM ProgramCodes INNER JOIN ProgramToActuators ON ProgramCodes.ProgramCode = ProgramToActuators.ProgramCode WHERE ActuatorMfgPartNumber = '{0}' ", SqlText(Me.ActuatorMfgPartNumber.Replace("2*", "")))
                If Application = ValveApplicationMode.PressureIndependent Then
                    sqlStatement = sqlStatement + " AND Product = 'PICCV'"
                End If
                sqlStatement = sqlStatement + " ORDER BY ProgramCodes.ProgramCode"
                Return sqlStatement
            Case ScheduleTableName.DamperActuator
                ' ActuatorFamilies holds pipe-delimited names, so wrapping the product line in
                ' pipes matches whole entries only.
                sqlStatement = String.Format("SELECT DISTINCT ProgramCodes.* FROM ProgramCodes INNER JOIN ProgramToDamperActuators ON ProgramCodes.ProgramCode = ProgramToDamperActuators.ProgramCode WHERE ActuatorFamilies Like '%|" & SqlText(Me.ActuatorProductLine) & "|%'")
                Return sqlStatement
        End Select

        Return String.Empty
    End Function

    ''' <summary>
    ''' Loads the PCodes based on actuator partnumber
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadPCode()

        ' Exactly one program code is applied directly. Several codes store the select prompt and
        ' the count, leaving the choice to the user, and none clears the columns. A query result
        ' of Nothing leaves everything unchanged.
        If DalvirixGlobals.Current.Region = DalvirixRegion.EU Then
            'Pricing is not supported for the EU region
            Exit Sub
        End If

        Dim dt As DataTable
        Dim strErrorMessage As String
        Dim sqlStatment As String
        Dim dr As DataRow


        'Load the PCODE
        sqlStatment = GetPCodeSqlSelect()


        strErrorMessage = String.Empty
        dt = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(sqlStatment, "ProgramCodes", strErrorMessage)

        'Check for SQL error
        If dt Is Nothing Then
            Exit Sub
        End If

        If dt.Rows.Count > 0 Then
            If dt.Rows.Count = 1 Then
                dr = dt.Rows(0)

                ' PCodeCount is not written on this path, so it keeps whatever it held before.
                Me.Row("PCode") = dr("ProgramCode")
                Me.Row("PCodeDescription") = dr("Description")
            Else
                ' UpdateAssemblyPartNumber recognises this prompt text and holds back the
                ' program-code suffix or the damper part number.
                Me.Row("PCode") = DalvirixTable.SelectText
                Me.Row("PCodeDescription") = DalvirixTable.SelectText
                Me.Row("PCodeCount") = dt.Rows.Count
            End If
        Else
            Me.Row("PCode") = String.Empty
            Me.Row("PCodeDescription") = String.Empty
            Me.Row("PCodeCount") = 0
        End If


    End Sub

    ''' <summary>
    ''' Case-sensitive prefix test on the valve part number. A true result switches
    ''' UpdateAssemblyPartNumber to the material-number form and lets SetSetupCode fill
    ''' SetupCodeKey.
    ''' </summary>
    Public Function IsG6OrG7Valve() As Boolean

        Return Me.ValveMfgPartNumber.StartsWith("G6") OrElse Me.ValveMfgPartNumber.StartsWith("G7")

    End Function

    ''' <summary>
    ''' Builds RowMfgPartNumber and the TC/MN part-number flags. Damper rows use the actuator part
    ''' number plus the program code, Retrofit rows are left unchanged, and all other schedules look
    ''' up the assembly part number in ValveAssemblies.
    ''' </summary>
    Public Sub UpdateAssemblyPartNumber()

        Dim strPCode As String
        Dim strSetupCode As String
        Dim blnValveAssemblyMismatch As Boolean
        Dim drValveAssembly As DataRow
        Dim intSetupCodeId As Integer
        Dim strValveMfgPartNumber As String
        Dim strActuatorMfgPartNumber As String
        Dim strSql As String
        Dim strErrorMessage As String
        Dim strAssemblyMfgPartNumber As String


        If Me.ScheduleName = ScheduleTableName.DamperActuator Then
            strPCode = Me.PCode
            Select Case strPCode
                Case DalvirixTable.SelectText
                    ' A program code has not been chosen yet, so the part number shows the
                    ' configure prompt instead.
                    Me.Row("RowMfgPartNumber") = DalvirixTable.ConfigureSetup
                    Exit Sub
                Case Else
                    'Damper actuators have no setup codes, so stop here
                    Me.Row("RowMfgPartNumber") = SwDataRow.GetStringValue(Me.ActuatorRow, "MfgPartNumber") & strPCode
                    Me.Row("PartNumberType") = "TC"
                    Me.Row("Typecode") = True
                    Me.Row("Materialnumber") = False
                    Me.Row("Marketdesctiption") = False
                    Exit Sub
            End Select
        End If

        'Compute the assembly part number
        If Me.ScheduleName <> ScheduleTableName.Retrofit Then

            strSetupCode = Me.SetupCode

            ' A setup code still needs to be chosen, so no lookup is done.
            If strSetupCode = DalvirixTable.SelectText Then
                Me.Row("RowMfgPartNumber") = DalvirixTable.ConfigureSetup
                Exit Sub
            End If

            intSetupCodeId = SwDataRow.GetIntegerValue(Me.Row, "SetupCodeId", 0)
            strValveMfgPartNumber = Me.Row("ValveMfgPartNUmber").ToString()
            strActuatorMfgPartNumber = Me.Row("ActuatorMfgPartNumber").ToString()

            ' Valves starting with "ZONE", "G6" or "G7" are looked up without the setup-code
            ' filter, get no program-code suffix and are marked MN.
            blnValveAssemblyMismatch = strValveMfgPartNumber.StartsWith("ZONE") OrElse Me.IsG6OrG7Valve()

            'Find Assembly part number based on assembly mfg partnumber
            strSql = _
              String.Format("SELECT AssemblyMfgPartNumber  " & _
                "FROM ValveAssemblies " & _
                "WHERE ValveMfgPartNumber = '{0}' AND ActuatorMfgPartNumber = '{1}'", _
                SqlText(strValveMfgPartNumber), SqlText(strActuatorMfgPartNumber))

            If strSetupCode <> String.Empty AndAlso Not blnValveAssemblyMismatch Then
                ' Filters on the numeric SetupCodeId quoted as text, not on the SetupCode string;
                ' for example, id 4 adds "AND SetupCode = '4'". An empty SetupCode adds no filter.
                strSql = strSql & " AND SetupCode = '" & intSetupCodeId & "'"
            End If

            strErrorMessage = String.Empty
            drValveAssembly = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataRow(strSql, "Assembly", strErrorMessage)

            strAssemblyMfgPartNumber = SwDataRow.GetStringValue(drValveAssembly, "AssemblyMfgPartNumber")

            'Add PCODE - PCODE section
            If Not blnValveAssemblyMismatch Then
                strPCode = Me.PCode
                If strPCode <> DalvirixTable.SelectText Then
                    ' Example: assembly "ASM100" with PCode "P2" becomes "ASM100P2". The select
                    ' prompt is never appended.
                    strAssemblyMfgPartNumber = strAssemblyMfgPartNumber & strPCode
                End If
                Me.Row("PartNumberType") = "TC"
            Else
                Me.Row("PartNumberType") = "MN"
            End If

            ' Typecode and Materialnumber are always opposite, matching the TC or MN written to
            ' PartNumberType above.
            Me.Row("Typecode") = Not blnValveAssemblyMismatch
            Me.Row("Materialnumber") = blnValveAssemblyMismatch
            Me.Row("Marketdesctiption") = False

            Me.Row("RowMfgPartNumber") = strAssemblyMfgPartNumber

        End If

    End Sub

    ''' <summary>
    ''' Stores the chosen setup code. It does not rebuild the part number or prices, so a caller
    ''' needs UpdateAssemblyPartNumber afterwards to apply it.
    ''' </summary>
    Public Sub SetSetupCode(intSetupCodeId As Integer, strSetupCode As String)

        Me.Row("SetupCodeId") = intSetupCodeId
        Me.Row("SetupCode") = strSetupCode

        ' SetupCodeKey is written only for G6/G7 valves and only for the five texts listed. Any
        ' other text leaves the existing key unchanged.
        If Me.IsG6OrG7Valve Then
            Select Case strSetupCode
                Case "NC/FC"
                    Me.Row("SetupCodeKey") = "M11"
                Case "NO/FO"
                    Me.Row("SetupCodeKey") = "M12"
                Case "NO/FC"
                    Me.Row("SetupCodeKey") = "M13"
                Case "NC"
                    Me.Row("SetupCodeKey") = "M20"
                Case "NO"
                    Me.Row("SetupCodeKey") = "M21"
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Only sets the accessory flags when accessories exist and never clears them. Callers that
    ''' need them reset must clear HasAccessories first.
    ''' </summary>
    Public Sub SetAccessoriesColumn()
        If ScheduleRow.AccessoriesExists(Me.ValveMfgPartNumber, Me.ActuatorMfgPartNumber, Me.ActuatorProductLine, Me) Then
            Me.Row("AccessoryMfgPartNumber") = DalvirixTable.SelectAccessoryText
            Me.Row("HasAccessories") = True
        End If
    End Sub

    ''' <summary>
    ''' The AM region chooses accessories by product family: damper accessories by actuator family,
    ''' or, for valves, valve, actuator or assembly accessories matched on family lists. Other
    ''' regions join ActuatorToAccessories on the exact actuator part number. A failed valve-body
    ''' lookup returns Nothing.
    ''' </summary>
    Public Shared Function GetAccessories(ByVal strValveMfgPartNumber As String, ByVal strActuatorMfgPartNumber As String, ByVal strActuatorProductLine As String, sRow As ScheduleRow, Optional applicationMode As ScheduleTableName = ScheduleTableName.Unknown) As DataTable

        Dim intRegion As DalvirixRegion = DalvirixGlobals.Current.Region
        Dim strSqlStatement As String = String.Empty
        Dim strErrorMessage As String = String.Empty
        Dim valveRow As DataRow
        Dim strValveFamily As String

        If intRegion = DalvirixRegion.AM Then

            valveRow = Nothing

            If applicationMode = ScheduleTableName.DamperActuator Then

                strSqlStatement = "SELECT Accessories.* FROM(Accessories) WHERE (((Accessories.ProductType)='Damper Accessory') AND ((Accessories.ActuatorFamilies) Like '%|" & SqlText(strActuatorProductLine) & "|%'))"

            Else

                ' Without a schedule row, the valve-body row is fetched by part number. Otherwise
                ' the row stored in the schedule row is used.
                If sRow Is Nothing Then
                    strSqlStatement = "SELECT * FROM ValveBodies WHERE MfgPartNumber = " & SwString.StrSql(strValveMfgPartNumber) & " AND Region=1"
                    valveRow = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataRow(strSqlStatement, strErrorMessage)

                    'Check for sql error in the data access layer
                    If Not valveRow Is Nothing AndAlso strErrorMessage = String.Empty Then
                    Else
                        Return Nothing
                    End If
                Else
                    valveRow = sRow.ValveRow
                End If



                strValveFamily = SwDataRow.GetStringValue(valveRow, "ValveBodyStyle")

                ' Body style "9" with connection "2" is treated as its own family, "9F", in the
                ' accessory lists.
                If strValveFamily = "9" AndAlso SwDataRow.GetStringValue(valveRow, "ValveConnection") = "2" Then

                    strValveFamily = strValveFamily & "F"

                End If

                strSqlStatement = "SELECT * FROM Accessories WHERE Region = 1 AND ( (ProductType='Valve Accessory' AND ValveFamilies LIKE '%|" & SqlText(strValveFamily) & "|%') OR (ProductType='Actuator Accessory' AND ActuatorFamilies LIKE '%|" & SqlText(strActuatorProductLine) & "|%') OR (ProductType='Assembly Accessory' AND ValveFamilies LIKE '%|" & SqlText(strValveFamily) & "|%' AND ActuatorFamilies LIKE '%|" & SqlText(strActuatorProductLine) & "|%'))"
            End If

        Else
            ' Appends to the empty string, so this is the whole statement.
            strSqlStatement &= "SELECT Accessories.* FROM Accessories INNER JOIN ActuatorToAccessories ON ActuatorToAccessories.AccessoryGroupNumber = Accessories.AccessoryGroupNumber WHERE ActuatorMfgPartNumber = '" & SqlText(strActuatorMfgPartNumber) & "'"
        End If

        Return DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(strSqlStatement, "Accessories", strErrorMessage)

    End Function

    Public Shared Function AccessoriesExists(ByVal strValveMfgPartNumber As String, ByVal strActuatorMfgPartNumber As String, ByVal strActuatorProductLine As String, sRow As ScheduleRow) As Boolean

        ' The schedule of the row is passed here, so damper actuator rows take the damper
        ' branch of GetAccessories. Without a row, Unknown is passed.
        Dim dt As DataTable = GetAccessories(strValveMfgPartNumber, strActuatorMfgPartNumber, strActuatorProductLine, sRow, If(sRow Is Nothing, ScheduleTableName.Unknown, sRow.ScheduleName))

        ' A failed lookup or query counts as no accessories.
        If dt Is Nothing Then
            Return False
        End If

        Return dt.Rows.Count > 0

    End Function

    ''' <summary>
    ''' Returns the RowMfgPartNumber of each child row whose ParentAssembly equals this AssemblyId,
    ''' in table-select order. The list is empty when there are none.
    ''' </summary>
    Public Function GetCurrentAccessories() As List(Of String)

        Dim drs As DataRow() = Me.Row.Table.Select("ParentAssembly = '" & Me.AssemblyId.ToString() & "'")
        Dim partNumbers As List(Of String)

        partNumbers = New List(Of String)
        For Each dr As DataRow In drs
            partNumbers.Add(SwDataRow.GetStringValue(dr, "RowMfgPartNumber"))
        Next

        Return partNumbers

    End Function

    ''' <summary>
    ''' Syncs the child rows with the chosen accessories by part number. Current rows not in the
    ''' list are removed and renumbered, list entries not yet present are appended, and unchanged
    ''' children keep their quantity. For example, current {A, B} and list {B, C} removes A (B
    ''' becomes .1) and adds C as .2.
    ''' </summary>
    Public Sub UpdateAccessoriesList(ByVal listAccessories As List(Of DataRow))

        Dim listCurrentAccessoryMfgPartNumbers As List(Of String) = Me.GetCurrentAccessories()
        Dim listDeletedAccessories = New List(Of String)
        Dim listNewAccessories As List(Of DataRow)
        Dim blnAccessoryExists As Boolean

        'First find the accessories to delete
        For Each strAccessoryMfgPartNumber In listCurrentAccessoryMfgPartNumbers

            'Loop thru the list of passed in accessories and see if our accessory exists
            blnAccessoryExists = False
            For Each accessoryDataRow As DataRow In listAccessories
                ' Compares a schedule row's RowMfgPartNumber with an accessory table row's
                ' MfgPartNumber.
                If strAccessoryMfgPartNumber = SwDataRow.GetStringValue(accessoryDataRow, "MfgPartNumber") Then
                    blnAccessoryExists = True
                    Exit For
                End If
            Next


            If Not blnAccessoryExists Then
                'Add the deleted accessory to the list
                listDeletedAccessories.Add(strAccessoryMfgPartNumber)
            End If

        Next

        'Remove the deleted accessories
        Me.RemoveAccessories(listDeletedAccessories)

        'Find the new Accessories
        listNewAccessories = New List(Of DataRow)
        ' Compared against the list taken before removals. A part number repeated in
        ' listAccessories is added once for each time it appears.
        For Each accessoryDataRow As DataRow In listAccessories

            blnAccessoryExists = False
            For Each strAccessoryMfgPartNumber In listCurrentAccessoryMfgPartNumbers
                If strAccessoryMfgPartNumber = SwDataRow.GetStringValue(accessoryDataRow, "MfgPartNumber") Then
                    blnAccessoryExists = True
                    Exit For
                End If
            Next

            If Not blnAccessoryExists Then
                'Add the new accessory to the list
                listNewAccessories.Add(accessoryDataRow)
            End If

        Next


        'Insert the new accessories
        Me.AddAccessories(listNewAccessories)

    End Sub


    ''' <summary>
    ''' Select returns an array, so removing rows while looping over it does not disturb the loop.
    ''' No renumbering is needed because every child is removed.
    ''' </summary>
    Private Sub RemoveAllAccessories()

        Dim drs As DataRow() = Me.Row.Table.Select("ParentAssembly = '" & Me.AssemblyId.ToString() & "'")

        Dim dr As DataRow
        For Each dr In drs
            Me.Row.Table.Rows.Remove(dr)
        Next


    End Sub


    Private Sub RemoveAccessories(ByVal listDeletedAccessories As List(Of String))

        If listDeletedAccessories.Count = 0 Then
            Exit Sub
        End If

        ' Builds a SQL IN list; for example, A and B give "'A', 'B'".
        Dim strQuotedAccessories As String = String.Empty
        For Each strAccessoryMfgPartNumber In listDeletedAccessories
            If strQuotedAccessories <> String.Empty Then
                strQuotedAccessories = strQuotedAccessories & ", "
            End If
            strQuotedAccessories = strQuotedAccessories & "'" & strAccessoryMfgPartNumber & "'"
        Next


        'Retrieve row(s) to remove
        Dim drs As DataRow() = Me.Row.Table.Select("ParentAssembly = '" & Me.AssemblyId.ToString() & "' AND RowMfgPartNumber IN (" & strQuotedAccessories & ")")
        For Each dr As DataRow In drs
            Me.Row.Table.Rows.Remove(dr)
        Next

        ' Closes the gaps left by the removed rows.
        Me.RenumberAccessories()

    End Sub

    ''' <summary>
    ''' Appends accessory rows after the existing children. For example, with two children under
    ''' parent Pos "3", the new rows become "3.3" and "3.4" (PosNumeric 303 and 304). listQty, when
    ''' given, is read by the same index and needs at least as many items.
    ''' </summary>
    Public Sub AddAccessories(ByVal listNewAccessories As List(Of DataRow), Optional ByVal listQty As List(Of Integer) = Nothing)

        If listNewAccessories.Count = 0 Then
            Exit Sub
        End If

        Dim intPos As Integer = Me.GetCurrentAccessories().Count + 1
        Dim drAccessory As DataRow
        Dim newScheduleRow As DataRow
        Dim sRow As ScheduleRow
        Dim intQty As Integer
        For i = 0 To listNewAccessories.Count - 1
            drAccessory = listNewAccessories.Item(i)

            'Create new row
            newScheduleRow = Me.Row.Table.NewRow()
            ' The wrapper lets the typed setters (Pos, prices, SetQty) work on the new row before
            ' it is added to the table.
            sRow = New ScheduleRow(newScheduleRow)

            newScheduleRow("IsAccessory") = True
            newScheduleRow("RowMfgPartNumber") = drAccessory("MfgPartNumber")
            newScheduleRow("ParentAssembly") = Me.AssemblyId
            newScheduleRow("AccessoryDescription") = drAccessory("Description")

            If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
                sRow.ListPrice = SwDataRow.GetDoubleValue(drAccessory, "ListPrice")
                sRow.BaseListPrice = sRow.ListPrice
                ' Reads ListPrice back from the new row, which has just been set from the
                ' accessory.
                sRow.NetPrice = SwDataRow.GetDoubleValue(newScheduleRow, "ListPrice") * DalvirixGlobals.Current.DiscountMultiplier(Me.Application)
            End If

            sRow.Pos = Me.Pos & "." & intPos
            newScheduleRow("PartNumberType") = "MN"
            intQty = 1
            If Not listQty Is Nothing Then
                intQty = listQty.Item(i)
            End If
            ' SetQty runs UpdatePrices, which outside the EU rebuilds ListPrice and NetPrice from
            ' BaseListPrice, with a null PCodePrice counted as 0.
            sRow.SetQty(intQty)
            intPos = intPos + 1

            'Add to table
            Me.Row.Table.Rows.Add(newScheduleRow)

        Next

    End Sub

    ''' <summary>
    ''' Rewrites the children's suffixes as 1..n in their current PosNumeric order. For example,
    ''' "3.1" and "3.3" become "3.1" and "3.2".
    ''' </summary>
    Public Sub RenumberAccessories()

        Dim dv As DataView = New DataView(Me.Row.Table)
        dv.RowFilter = "ParentAssembly = '" & Me.AssemblyId.ToString() & "'"
        dv.Sort = "PosNumeric"

        Dim sRow As ScheduleRow
        Dim intPos = 1
        For Each drv As DataRowView In dv
            sRow = New ScheduleRow(drv.Row)
            sRow.Pos = Me.Pos & "." & intPos
            intPos = intPos + 1
        Next


    End Sub

    ''' <summary>
    ''' Removes every child row like RemoveAllAccessories does. The parent's HasAccessories and
    ''' AccessoryMfgPartNumber columns are left as they were.
    ''' </summary>
    Public Sub RemoveAccessories()

        Dim drs As DataRow() = Me.Row.Table.Select("ParentAssembly = '" & Me.AssemblyId.ToString() & "'")

        Dim dr As DataRow
        For Each dr In drs
            Me.Row.Table.Rows.Remove(dr)
        Next

    End Sub

    ''' <summary>
    ''' Returns a wrapper for the first row whose AssemblyId matches this row's ParentAssembly, or
    ''' Nothing when no row matches.
    ''' </summary>
    Public Shared Function GetParentRow(sRow As ScheduleRow) As ScheduleRow

        Dim drs As DataRow()

        drs = sRow.Row.Table.Select("AssemblyId = '" & sRow.ParentAssembly & "'")
        If drs.Length = 0 Then
            Return Nothing
        End If

        Return New ScheduleRow(drs(0))

    End Function

    ''' <summary>
    ''' Removes only this row, not its accessory rows. Afterwards Row is Nothing, so any column
    ''' property on this wrapper throws.
    ''' </summary>
    Public Sub Delete()
        Me.Row.Table.Rows.Remove(Me.Row)
        Me.Row = Nothing
    End Sub

End Class
