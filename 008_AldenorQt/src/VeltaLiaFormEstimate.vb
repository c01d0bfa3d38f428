' Lets the user edit an estimate's labor codes and its per-point-type labor factors in two grids,
' with a combo box that picks which group of labor-rate columns is visible. Initialize must be
' called after construction: it stores the node, fills the labor-rate grid and the column-group
' map, fills the factor grid, then loads the combo box and subscribes to the studio's project
' events. Cell edits are written straight back to the model objects carried in the bound rows.
' When the form closes, it clears the node's reference to it and unsubscribes from the project
' events.
Imports Aldenor.Qt.Node.Engineering
Imports Aldenor.Qt.Node.Parts

Public Class VeltaLiaFormEstimate

    Private mvarEstimateNode As VeltaLiaEstimateNode
    ''' <summary>
    ''' Maps a field group to the DataPropertyNames of the labor-rate columns shown for it.
    ''' LoadLaborRates fills it, and ConfigureDisplayedLaborCodeColumns reads it.
    ''' </summary>
    Private mvarLaborCodeFieldColumns As New Dictionary(Of VeltaLiaLaborCodeFields, String())

#Region " Properties "
    Public Property EstimateNode() As VeltaLiaEstimateNode
        Get
            Return mvarEstimateNode
        End Get
        Set(ByVal value As VeltaLiaEstimateNode)
            mvarEstimateNode = value
        End Set
    End Property

    Public Property LaborCodeFieldColumns() As Dictionary(Of VeltaLiaLaborCodeFields, String())
        Get
            Return mvarLaborCodeFieldColumns
        End Get
        Set(ByVal value As Dictionary(Of VeltaLiaLaborCodeFields, String()))
            mvarLaborCodeFieldColumns = value
        End Set
    End Property
#End Region

    Private Sub VeltaLiaFormEstimate_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Dropping the back-reference and the handlers means neither the node nor the global
        ' studio form still points at this closed form.
        EstimateNode.FormEstimate = Nothing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
    End Sub

    Private Sub VeltaLiaFormEstimate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Order matters: LoadLaborRates must run before LoadLaborCodeFields, because selecting a combo
    ''' value applies column visibility, which needs the grid columns and the map. Calling this
    ''' twice on one form would hit duplicate keys in the map's Add calls.
    ''' </summary>
    Public Sub Initialize(ByVal qtn As VeltaLiaEstimateNode, ByVal intLaborCodeFields As VeltaLiaLaborCodeFields)
        Me.EstimateNode = qtn

        Me.Text = qtn.Name.Value & " - " & "Aldenor Studio"
        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        LoadLaborRates()
        LoadPointTypeLaborFactors()
        LoadLaborCodeFields(intLaborCodeFields)

        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
    End Sub

    Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Closing this form here also runs the FormClosed cleanup, which removes this handler.
        Me.Close()
    End Sub

    Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)

    End Sub
   
#Region " LoadLaborCodeFields "
    Private Sub LoadLaborCodeFields(ByVal intLaborCodeFields As VeltaLiaLaborCodeFields)
        Dim lstItems As New List(Of Aldenor.Windows.Forms.SwListBoxItem)

        ' Enum values are listed in declaration order, with Unknown left out. Each item shows the
        ' converted enum name and carries the enum's integer value.
        For Each qtf As VeltaLiaLaborCodeFields In System.Enum.GetValues(GetType(VeltaLiaLaborCodeFields))
            If qtf = VeltaLiaLaborCodeFields.Unknown Then Continue For

            Dim li As New Aldenor.Windows.Forms.SwListBoxItem( _
                Global.Aldenor.Types.SwString.StrUncram(qtf.ToString), CInt(qtf))
            lstItems.Add(li)
        Next

        ' DisplayMember and ValueMember are set before DataSource, so the binding uses them from
        ' the start.
        cbxLaborFieldTypes.DisplayMember = "DisplayText"
        cbxLaborFieldTypes.ValueMember = "ValueInteger"
        cbxLaborFieldTypes.DataSource = lstItems
        ' Setting the selection raises SelectedIndexChanged, which applies the initial column
        ' visibility.
        cbxLaborFieldTypes.SelectedValue = CInt(intLaborCodeFields)
    End Sub
#End Region

#Region " UI Handling - Labor tab "
    Private Sub LoadLaborRates()
        Windows.Forms.SwDataGridView.FormatForReadOnlyTable(dgvLaborRates, True, False)
        dgvLaborRates.AutoGenerateColumns = False
        ' EditOnEnter starts editing as soon as a cell is entered, so a single click edits a cell.
        dgvLaborRates.EditMode = DataGridViewEditMode.EditOnEnter

        Dim dtb As DataTable
        Dim cbcColInit As New Windows.Forms.SwDataGridView.SwDataGridViewColumnInitializer(dgvLaborRates)
        cbcColInit.AddColumnString("LaborCode", "Labor Code  ", DataGridViewContentAlignment.MiddleLeft)
        cbcColInit.AddColumnString("Description", "Description", DataGridViewContentAlignment.MiddleLeft)
        cbcColInit.AddColumnDouble("HourlyCostRate", "Cost Rate", "C2")
        cbcColInit.AddColumnDouble("HourlySellRate", "Sell Rate", "C2")
        cbcColInit.AddColumnBoolean("IncludeMaterialHours", "Include Material Hours")
        cbcColInit.AddColumnBoolean("IncludePointHours", "Include Point Hours")
        cbcColInit.AddColumnBoolean("RequiresTravel", "Requires Travel")
        cbcColInit.AddColumnDouble("PercentOnSite", "Percent On Site", "P0")
        cbcColInit.AddColumnDouble("HoursPerVisit", "Hours Per Visit", "F2")
        cbcColInit.AddColumnBoolean("IsSubcontracted", "Is Subcontracted?")
        cbcColInit.AddColumnDouble("ContractorHourlyCostRate", "Sub Contractor Cost Rate", "C2")
        cbcColInit.AddColumnDouble("ContractorHourlySellRate", "Sub Contractor Sell Rate", "C2")

        ' Each group keeps LaborCode and Description, so rows stay identifiable whichever group is
        ' shown.
        LaborCodeFieldColumns.Add(VeltaLiaLaborCodeFields.SubcontractorFields, _
            New String() {"LaborCode", "Description", "IsSubcontracted", "ContractorHourlyCostRate", "ContractorHourlySellRate"})
        LaborCodeFieldColumns.Add(VeltaLiaLaborCodeFields.TravelFields, _
            New String() {"LaborCode", "Description", "RequiresTravel", "PercentOnSite", "HoursPerVisit"})

        ' Only the two identifying columns stay read-only. Every other column is editable and
        ' marked with a light green background.
        For Each cl As DataGridViewColumn In dgvLaborRates.Columns
            If cl.Name = "LaborCode" OrElse cl.Name = "Description" Then
                cl.ReadOnly = True
            Else
                cl.ReadOnly = False
                cl.DefaultCellStyle.BackColor = Global.System.Drawing.Color.LightGreen
            End If
        Next

        Windows.Forms.SwDataGridView.DisableColumnSorting(dgvLaborRates)

        dtb = EstimateNode.EstimateModel.LaborCodes.ToDataTable()

        dgvLaborRates.DataSource = dtb

    End Sub

    Private Sub dgvLaborRates_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvLaborRates.CellValueChanged
        Dim drv As DataRowView = CType(dgvLaborRates.Rows(e.RowIndex).DataBoundItem, DataRowView)
        Dim lc As VeltaLiaLaborCode = CType(drv("Object"), VeltaLiaLaborCode)

        Dim ifo As Reflection.FieldInfo

        Dim tp As Type = lc.GetType
        ' The column's DataPropertyName must match a public field name on VeltaLiaLaborCode. Columns
        ' with no matching field are ignored.
        ifo = tp.GetField(dgvLaborRates.Columns(e.ColumnIndex).DataPropertyName)

        If ifo Is Nothing Then
            Exit Sub
        ElseIf ifo.Name = "PercentOnSite" Then
            ' PercentOnSite accepts either a fraction or a whole percent. For example, 25 becomes
            ' 0.25, 0.4 stays 0.4, 150 becomes 1.5 and then is clamped to 1, and -5 is clamped to
            ' 0 without being divided.
            Dim dblValue As Double = CDbl(dgvLaborRates.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)

            If dblValue > 1 Then
                dblValue /= 100
            End If

            If dblValue > 1 Then dblValue = 1 ' Sanity limiter
            If dblValue < 0 Then dblValue = 0 ' Sanity limiter

            ' Writing the normalized value back raises CellValueChanged again. On that second pass
            ' the value is already between 0 and 1, so it is unchanged, and both passes set the
            ' same field value.
            dgvLaborRates.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = dblValue

        End If

        ' FieldInfo.SetValue needs the cell's value to be assignable to the field's type,
        ' otherwise it throws.
        ifo.SetValue(lc, dgvLaborRates.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)

    End Sub

#End Region

#Region " UI Handling - On Site tab "

    Private Sub LoadPointTypeLaborFactors()
        Windows.Forms.SwDataGridView.FormatForReadOnlyTable(dgvPointLaborFactors, True, False)
        dgvPointLaborFactors.AutoGenerateColumns = False
        dgvPointLaborFactors.EditMode = DataGridViewEditMode.EditOnEnter

        Dim dtb As DataTable
        Dim cbcColInit As New Aldenor.Windows.Forms.SwDataGridView.SwDataGridViewColumnInitializer(dgvPointLaborFactors)
        ' After the PointType column there is one column per labor code, named by its code. The
        ' factor table built from the same LaborCodes list must supply a matching column for each
        ' code.
        cbcColInit.AddColumnString("PointType", "Point Type", DataGridViewContentAlignment.MiddleLeft)

        Dim LaborCodes As VeltaLiaLaborCodeList = EstimateNode.EstimateModel.LaborCodes
        Dim col As DataGridViewColumn
        For Each lc As VeltaLiaLaborCode In LaborCodes
            col = cbcColInit.AddColumnDouble(lc.LaborCode, lc.LaborCode, "n2")
            col.ReadOnly = False
            col.DefaultCellStyle.BackColor = Global.System.Drawing.Color.LightGreen
        Next

        dtb = EstimateNode.EstimateModel.PointLaborFactors.ToDataTable(LaborCodes)
        dgvPointLaborFactors.DataSource = dtb
    End Sub


    Private Sub dgvPointLaborFactors_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPointLaborFactors.CellValueChanged
        Dim drv As DataRowView = CType(dgvPointLaborFactors.Rows(e.RowIndex).DataBoundItem, DataRowView)
        ' Each row carries its point type's factor list in the hidden "LaborFactors" column.
        Dim lcf As VeltaLiaLaborCodeFactorList = CType(drv("LaborFactors"), VeltaLiaLaborCodeFactorList)

        Dim lcfn As VeltaLiaLaborCodeFactorNode
        ' The column's DataPropertyName is the labor code, and it selects which factor node in the
        ' row's list is updated.
        lcfn = lcf.GetLaborFactor(dgvPointLaborFactors.Columns(e.ColumnIndex).DataPropertyName)
        lcfn.LaborFactor.Value = Global.Aldenor.Types.SwDouble.Parse(dgvPointLaborFactors.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString, 0D)
    End Sub


    Private Sub dgvPointLaborFactors_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvPointLaborFactors.EditingControlShowing
        ' The grid reuses its editing control across edits, so the handler is removed before it is
        ' added to keep exactly one subscription. This cast assumes every editing control in this
        ' grid is a TextBox.
        Dim txt As TextBox = CType(e.Control, TextBox)
        RemoveHandler txt.KeyDown, AddressOf dgvPointLaborFactors_EditingTextBox_TextChanged
        AddHandler txt.KeyDown, AddressOf dgvPointLaborFactors_EditingTextBox_TextChanged
    End Sub
    Private Sub dgvPointLaborFactors_EditingTextBox_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    End Sub
#End Region

#Region " cbxLaborFieldTypes "

    Private Sub cbxLaborFieldTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxLaborFieldTypes.SelectedIndexChanged
        ' SelectedValue is the item's ValueInteger, which is passed on as the enum value.
        ConfigureDisplayedLaborCodeColumns(CInt(cbxLaborFieldTypes.SelectedValue))
    End Sub

    ''' <summary>
    ''' AllFields shows every column, and a group found in the map shows only its listed columns.
    ''' Any other value leaves visibility as it was. For example, TravelFields shows LaborCode,
    ''' Description, RequiresTravel, PercentOnSite and HoursPerVisit.
    ''' </summary>
    Private Sub ConfigureDisplayedLaborCodeColumns(ByVal intLaborCodeFields As VeltaLiaLaborCodeFields)
        If intLaborCodeFields = VeltaLiaLaborCodeFields.AllFields Then
            For Each c As DataGridViewColumn In dgvLaborRates.Columns
                c.Visible = True
            Next
        Else
            If Not LaborCodeFieldColumns.ContainsKey(intLaborCodeFields) Then
                Exit Sub
            End If
            Dim lstStrColumns As New List(Of String)(LaborCodeFieldColumns(intLaborCodeFields))
            For Each c As DataGridViewColumn In dgvLaborRates.Columns
                c.Visible = lstStrColumns.Contains(c.DataPropertyName)
            Next
        End If
    End Sub

    Private Sub dgvLaborRates_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvLaborRates.CurrentCellDirtyStateChanged
        ' A checkbox edit otherwise stays uncommitted until the cell loses focus. Committing when
        ' the cell becomes dirty raises CellValueChanged at once, so each click reaches the labor
        ' code.
        If TypeOf dgvLaborRates.CurrentCell Is DataGridViewCheckBoxCell Then
            dgvLaborRates.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

#End Region

End Class
