Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

''' ###############################################################################################
''' <summary>
''' Class used to display a list of Labor Codes in a SmartGrid. This class is used
''' as a user control on forms where to display and allow editing of labor codes.
''' </summary>

Public Class VeltaLiaUctLaborDataGridView

#Region "Class Properties"


    ''' ###############################################################################################
    ''' <summary>
    ''' Indicates if the Hours column should allow editing by the user
    ''' </summary>

    Public Property AllowEdit() As Boolean
        Get
            Return Me.mvarAllowEdit
        End Get
        Set(ByVal value As Boolean)
            Me.mvarAllowEdit = value
        End Set
    End Property
    Private mvarAllowEdit As Boolean


    ''' ###############################################################################################
    ''' <summary>
    ''' Indicates the list of labor codes used to initialize the datagridview
    ''' </summary>

    Public Property LaborCodes() As Node.Parts.VeltaLiaLaborCodeList
        Get
            Return Me.mvarLaborCodes
        End Get
        Set(ByVal value As Node.Parts.VeltaLiaLaborCodeList)
            Me.mvarLaborCodes = value
        End Set
    End Property
    Private mvarLaborCodes As Node.Parts.VeltaLiaLaborCodeList
    Private mvarBoldFont As Font


#End Region

#Region "Initialization Methods"


    ''' ###############################################################################################
    ''' <summary>
    ''' Initialize this user control
    ''' </summary>
    ''' <param name="listFactors">List of labor factors to be used the set the hours value. Could be Nothing.</param>
    ''' <param name="laborCodes">
    ''' List of labor codes describing the labor factors.
    ''' The Labor Code list is merely used to obtain the specific labor codes for which to create the list. No reference is held to the instance.
    ''' </param>
    ''' <remarks>
    ''' For the LaborCodeList to be initialized, it must include hourly rates.
    ''' </remarks>

    Public Sub Initialize( _
        ByVal laborCodes As Node.Parts.VeltaLiaLaborCodeList, _
        ByVal listFactors As Node.Parts.VeltaLiaLaborCodeFactorList, _
        ByVal boolAllowEdit As Boolean)

        ' Setting AllowEdit later only changes the stored flag; the column read-only state is
        ' applied here during Initialize.
        Me.AllowEdit = boolAllowEdit

        '==================================================================================================================
        ' SET THE DATAGRIDVIEW TO WORK FOR OUR PURPOSES
        '==================================================================================================================

        '--------------------------------------------------------------------------------------------------
        ' Most of the properties of the datagrid are set at design time. We only need to set properties
        ' to allow the datagridview to work in READ-ONLY mode in the case of Edit-OFF, 
        ' and to allow the order of columns to be changed in Edit=ON mode.
        '--------------------------------------------------------------------------------------------------

        ' Sets the datagrid to act as an editable table
        Call SwDataGridView.FormatForReadOnlyTable(Me.dgvLaborFactors, True, False)

        ' No longer allow to automatically generate columns
        Me.dgvLaborFactors.AutoGenerateColumns = False

        ' Allow editing values only on the cell that is selected
        Me.dgvLaborFactors.EditMode = DataGridViewEditMode.EditOnEnter


        '------------------------------------------------------------------------------------
        ' Create the COLUMNS of the datagridview
        '------------------------------------------------------------------------------------

        ' Set the base columns for the datagridview
        With New SwDataGridView.SwDataGridViewColumnInitializer(Me.dgvLaborFactors)
            .AddColumnString("LaborCode", "Labor Code    ", DataGridViewContentAlignment.MiddleLeft)
            .AddColumnString("Description", "Description", DataGridViewContentAlignment.MiddleLeft)
            ' Positive values show as "2.50", negatives in brackets as "(1.00)", and zero as a
            ' blank space.
            .AddColumnDouble("Hours", "Hours", "0.00;(0.00); ")
        End With


        '------------------------------------------------------------------------------------
        ' Finalize the datagrid
        '------------------------------------------------------------------------------------

        Dim column As DataGridViewColumn

        ' Make all columns read only by default except the Hours
        For Each column In Me.dgvLaborFactors.Columns
            If column.Name = "Hours" Then
                ' Hours is the only column that can be editable, and only when boolAllowEdit is
                ' True. It is highlighted green when editable.
                column.ReadOnly = Not boolAllowEdit
                If boolAllowEdit Then
                    column.DefaultCellStyle.BackColor = Color.LightGreen

                End If
            Else
                column.ReadOnly = True
            End If
        Next

        ' Disable the sort capabilities if any
        Call SwDataGridView.DisableColumnSorting(Me.dgvLaborFactors)

        ' Load the labor codes list
        Me.LaborCodes = laborCodes

        ' Process the initialization of the Labor Codes list
        Call LoadLaborFactors(laborCodes, listFactors)

    End Sub


#End Region

#Region "Data List Methods"


    ''' ###############################################################################################
    ''' <summary>
    ''' Load the Labor Factor list to display in the datagridview. It is assumed
    ''' that the list of labor factors is already up to date.
    ''' </summary>

    Public Sub LoadLaborFactors(ByVal laborCodes As Node.Parts.VeltaLiaLaborCodeList, ByVal listFactors As Node.Parts.VeltaLiaLaborCodeFactorList)

        '------------------------------------------------------------------------------------------
        ' Re-set the datasource for the datagridview so to extract the data from the labor codes
        '------------------------------------------------------------------------------------------

        Dim table As New DataTable

        ' Make the table based on the labor codes given
        With table

            ' Initialize the table
            .Columns.Add("LaborCode", GetType(String))
            .Columns.Add("Description", GetType(String))
            .Columns.Add("Hours", GetType(Double))
            ' The rate and result columns stay in the table so RecalcValues can read the rates.
            ' The grid shows only the columns built in Initialize, because AutoGenerateColumns is
            ' turned off there, so Initialize must run before this method.
            .Columns.Add("CostRate", GetType(Double))
            .Columns.Add("Cost", GetType(Double))
            .Columns.Add("SellPriceRate", GetType(Double))
            .Columns.Add("SellPrice", GetType(Double))

            ' Initialize all total fields
            Dim totalHours, totalCost, totalSellPrice As Double
            totalHours = 0
            totalCost = 0
            totalSellPrice = 0

            ' Add in the various labor codes based on the current list
            Dim value, cost, sellPrice As Double
            ' One row is added per labor code in list order. A TOTAL row is then appended last,
            ' which RecalcValues and ReformatDataGridView rely on to find it.
            For Each labor As Node.Parts.VeltaLiaLaborCode In laborCodes

                ' Retrieve value
                value = If(listFactors Is Nothing, 0, listFactors.GetLaborFactorValue(labor.LaborCode, 0))
                ' Cost and sell price are hours times the hourly rate; for example 2.5 hours at a
                ' cost rate of 40 gives a cost of 100.
                cost = value * labor.HourlyCostRate
                sellPrice = value * labor.HourlySellRate

                ' Add the item to the table
                .Rows.Add(labor.LaborCode, labor.Description, value, labor.HourlyCostRate, cost, labor.HourlySellRate, sellPrice)

                ' Increment the total values
                totalHours += value
                totalCost += cost
                totalSellPrice += sellPrice
            Next

            ' Add in a total row
            .Rows.Add("TOTAL", "", totalHours, System.DBNull.Value, totalCost, System.DBNull.Value, totalSellPrice)

        End With

        ' Attach the table as the data source of the datagridview
        Me.dgvLaborFactors.DataSource = table

        ' Re-format the datagridview to work in edit mode
        Call Me.ReformatDataGridView()

    End Sub


    ''' ###############################################################################################
    ''' <summary>
    ''' Recalculates the values of the datagrid according to their hourly costs
    ''' </summary>

    Public Sub RecalcValues()

        '-----------------------------------------------------------------------------------------
        ' Recalculate the values of the fields for each project
        '-----------------------------------------------------------------------------------------

        ' Get the table associated with the datagrid
        Dim table As DataTable = CType(Me.dgvLaborFactors.DataSource, DataTable)

        ' Step each item in the table
        Dim sumHours, sumCost, sumSellPrice As Double
        Dim cost, sellPrice, hours As Double
        sumHours = 0
        sumCost = 0
        sumSellPrice = 0

        ' Loop through each row in the table
        Dim row As DataRow
        ' The loop stops one row short because the last row is always the TOTAL row added by
        ' LoadLaborFactors. With no labor codes, the loop does not run and the totals become zero.
        For index As Integer = 0 To table.Rows.Count - 2

            ' Recalculate the cost of the labor code
            row = table.Rows(index)
            ' A missing or cleared Hours value counts as 0, so that row adds nothing to the sums.
            hours = SwDataRow.GetDoubleValue(row, "Hours", 0, 0)
            cost = hours * SwDataRow.GetDoubleValue(row, "CostRate", 0, 0)
            sellPrice = hours * SwDataRow.GetDoubleValue(row, "SellPriceRate", 0, 0)

            ' Assign the values
            row("Cost") = cost
            row("SellPrice") = sellPrice

            ' Add to sums
            sumHours += hours
            sumCost += cost
            sumSellPrice += sellPrice

        Next

        ' Assign column total values
        row = table.Rows(table.Rows.Count - 1)
        ' The last table row is the TOTAL row. Only its Hours, Cost and SellPrice are rewritten;
        ' its rate cells stay DBNull.
        row("Hours") = sumHours
        row("Cost") = sumCost
        row("SellPrice") = sumSellPrice

        ' Redraw the data grid view
        Call ReformatDataGridView()

    End Sub


    ''' ###############################################################################################
    ''' <summary>
    ''' Reformats the datagridview
    ''' </summary>

    Public Sub ReformatDataGridView()

        ' This datagridview must allow to change values, we wont select the whole row to avoid visibility problems
        Dim rowLastLine As DataGridViewRow = Me.dgvLaborFactors.Rows(Me.dgvLaborFactors.RowCount - 1)

        ' Set the FONT style of the bottom line to BOLD
        Dim style As New DataGridViewCellStyle()
        ' RowCount - 1 is the TOTAL row only because AllowUserToAddRows is False, so there is no
        ' new-row placeholder after it.
        If Me.mvarBoldFont Is Nothing Then Me.mvarBoldFont = New Font(Me.dgvLaborFactors.Font, FontStyle.Bold)
        style.Font = Me.mvarBoldFont
        rowLastLine.DefaultCellStyle = style

        ' Disallow editing totals
        Dim cell As DataGridViewCell = rowLastLine.Cells("Hours")
        ' The totals Hours cell is locked even when the Hours column is editable. Its back color
        ' overrides the green used for editable cells.
        cell.Style.BackColor = SystemColors.ControlLightLight
        cell.ReadOnly = True

    End Sub


#End Region

#Region "Events"


    ''' <summary>
    ''' Only the Hours column is checked; the other columns are read only.
    ''' </summary>
    Private Sub dgvLaborFactors_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvLaborFactors.CellValidating

        ' Do not allow validation on invalid data
        Dim column As DataGridViewColumn = Me.dgvLaborFactors.Columns(e.ColumnIndex)

        ' Validate only the hours field
        Select Case column.Name

            Case "Hours"

                ' Allow an empty string
                Dim str As String = e.FormattedValue.ToString.Trim

                ' An empty cell passes validation and is treated as 0 hours when recalculated.
                If str = String.Empty Then Exit Sub

                ' We attempt to parse the value to a double. If its not possible
                ' we trigger the form validation routines
                Dim value As Double = SwDouble.Parse(e.FormattedValue.ToString, Double.MinValue)
                ' Double.MinValue marks a failed parse. Cancelling keeps the user in the cell
                ' until the text is a number or empty.
                If value = Double.MinValue Then e.Cancel = True

        End Select

    End Sub


    ''' <summary>
    ''' Every committed cell change recalculates all row results and the totals row.
    ''' </summary>
    Private Sub dgvLaborFactors_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvLaborFactors.CellValueChanged

        ' Assign a new value to the data
        Call RecalcValues()

    End Sub


#End Region

    Public Function GetLaborFactorList() As Node.Parts.VeltaLiaLaborCodeFactorList

        '----------------------------------------------------------------------------------------------------
        ' Read the values currently displayed in the datagridview to update the labor code list
        '----------------------------------------------------------------------------------------------------

        ' Create a new blank list and initialize it to the labor codes attached to this control
        Dim factors As New Node.Parts.VeltaLiaLaborCodeFactorList
        ' The new list starts from the labor codes stored by Initialize, not from any list passed
        ' to a later LoadLaborFactors call.
        factors.InitializeFromLaborCodes(Me.LaborCodes)

        ' Step through each row in the table
        Dim laborCode As String
        Dim value As Double
        Dim row As DataRow
        ' Every table row is read, including the final TOTAL row.
        For Each row In CType(Me.dgvLaborFactors.DataSource, DataTable).Rows

            ' Retrieve values
            laborCode = SwDataRow.GetStringValue(row, "LaborCode", "", "")
            ' An empty Hours cell is read back as 0 hours.
            value = SwDataRow.GetDoubleValue(row, "Hours", 0, 0)

            ' Set down the new value in the list
            factors.SetLaborFactorValue(laborCode, value, False)
        Next

        ' Return the completed labor factor list
        Return factors

    End Function


End Class
