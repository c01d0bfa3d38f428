' A user control that lists a node's engineering points in a data-bound grid and writes edits back
' to the point objects. Initialize must run first: on its first call it formats the grid and wires
' the combo handlers, then it stores the manager and node and calls RefreshList, which rebuilds
' the bound table. Combo columns build their lists per row through GetItemList handlers that
' filter the shared part-point lookup tables by the row's point type and by the node's part list.
' A committed cell change goes from CellValueChanged through both OnPointPropertyChanged overloads
' into the matching node property and raises the manager's point-changed event.
' PropagatePointPropertyChanges then fills dependent columns, and points with LockedToModule set
' are greyed, read-only and cannot be deleted.
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Pz

Namespace Node.Engineering
''' <summary>
''' Grid over a node's engineering points. Each bound row carries its point object in the "VeltaLiaNode"
''' column, and edits are written straight back to that object.
''' </summary>
Public Class VeltaLiaUctPointsDataGridView

#Region "Declarations"
    Private mvarEngineeringNode As VeltaLiaEngineeringNode
    Private mvarPointManager As VeltaLiaEngineeringPointManager
    Private mvarIncludeChildPoints As Boolean
    ''' <summary>
    ''' Guards the one-time grid setup in Initialize, so later calls do not format the grid again or
    ''' wire the GetItemList handlers twice.
    ''' </summary>
    Private mvarInitializedDataGridView As Boolean
    ''' <summary>
    ''' Held only through PzConnection; the drop-down lookups in this class read the shared
    ''' VeltaLiaPzDataTables tables rather than this connection.
    ''' </summary>
    Private mvarPzConnection As Aldenor.Data.SwDbConnection
    Private mvarPartPointListByIoPointTypeCategory As DataTable
#End Region

#Region "Properties"
    Public Property IncludeChildPoints() As Boolean
        Get
            Return mvarIncludeChildPoints
        End Get
        Set(ByVal value As Boolean)
            ' Assigning a different value rebuilds the grid at once, so PointManager must already
            ' be set; assigning the same value does nothing.
            If (mvarIncludeChildPoints <> value) Then
                mvarIncludeChildPoints = value
                RefreshList()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The drop-down handlers read this node's PartManager, so it must be set before any combo list
    ''' is requested.
    ''' </summary>
    Public Property EngineeringNode() As VeltaLiaEngineeringNode
        Get
            Return mvarEngineeringNode
        End Get
        Set(ByVal value As VeltaLiaEngineeringNode)
            mvarEngineeringNode = value
        End Set
    End Property

    Public Property PointManager() As Aldenor.Qt.Node.Engineering.VeltaLiaEngineeringPointManager
        Get
            Return mvarPointManager
        End Get
        Set(ByVal value As Aldenor.Qt.Node.Engineering.VeltaLiaEngineeringPointManager)
            mvarPointManager = value
        End Set
    End Property

    Public Property PzConnection() As Data.SwDbConnection
        Get
            Return mvarPzConnection
        End Get
        Set(ByVal value As Data.SwDbConnection)
            mvarPzConnection = value
        End Set
    End Property

    ''' <summary>
    ''' Shared lookup of part points filtered by IoPointTypeCategory, IsController/IsFieldDevice and
    ''' MfgPartNumber in PopulateDeviceDropDown.
    ''' </summary>
    Public ReadOnly Property PartPointListByIoPointTypeCategory() As DataTable
        Get
            Return Qt.Pz.VeltaLiaPzDataTables.Pz_PartsEng_PartPointListByIoPointTypeCategory.DataTable
        End Get
    End Property
    ''' <summary>
    ''' Finer lookup that carries IoPointTypeIndex and IoPointTypeDescription, read by
    ''' colIoType_GetItemList to pair a field device point with a controller point.
    ''' </summary>
    Public ReadOnly Property PartPointListByIoPointType() As DataTable
        Get
            Return Qt.Pz.VeltaLiaPzDataTables.Pz_PartsEng_PartPointListByIoPointType.DataTable
        End Get
    End Property

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Formatting and handler wiring happen only on the first call; every call swaps in the given
    ''' connection, manager and node and reloads the rows.
    ''' </summary>
    Public Sub Initialize(ByVal qtNode As VeltaLiaEngineeringNode, ByVal qtPointManager As VeltaLiaEngineeringPointManager, ByVal connPz As Data.SwDbConnection)
        PzConnection = connPz

        If (mvarInitializedDataGridView = False) Then
            SwDataGridView.FormatForReadOnlyTable(Me.dgvPoints, True, False)
            ' Only the designer columns are shown. VeltaLiaNode and the part id and point name columns
            ' stay in the table but hidden.
            Me.dgvPoints.AutoGenerateColumns = False
            ' EditOnEnter starts editing as soon as a cell gets focus, so a single click opens a
            ' combo or text cell.
            Me.dgvPoints.EditMode = DataGridViewEditMode.EditOnEnter

            ' Read-only columns get a grey background; DataBindingComplete uses the same colour
            ' for locked rows, so both read as not editable.
            For Each dgvColumn As DataGridViewColumn In Me.dgvPoints.Columns
                If (dgvColumn.ReadOnly = True) Then dgvColumn.DefaultCellStyle.BackColor = Color.LightGray
            Next

            PopulateStaticComboBoxes()

            mvarInitializedDataGridView = True
        End If

        Me.PointManager = qtPointManager
        Me.EngineeringNode = qtNode
        RefreshList()

    End Sub

    ''' <summary>
    ''' Point type choices come from the enum names: a description of "*" hides that member, and an
    ''' empty description falls back to the member name itself.
    ''' </summary>
    Private Sub PopulateStaticComboBoxes()
        Dim colSoftwareTag As SwDataGridViewComboBoxColumn


        '' Add the point types (AI, AO, DI, DO)
        For Each strPointTypeValue As String In [Enum].GetNames(GetType(VeltaLiaEngineeringPointType))
            Dim strPointTypeDesc As String = VeltaLiaEnumDescriptionAttribute.GetEnumDescription(Of VeltaLiaEngineeringPointType)(strPointTypeValue, "")
            If (strPointTypeDesc = "*") Then
                ' Do nothing
            Else
                If (strPointTypeDesc = String.Empty) Then strPointTypeDesc = strPointTypeValue
                Me.colPointType.DisplayValues.Add(strPointTypeDesc)
                Me.colPointType.DataValues.Add(strPointTypeValue)
                Me.colPointType.EmptyDataValue = "None"
            End If
        Next


        'The list of software points needs to updated when the point type changes
        colSoftwareTag = dgvPoints.Columns("colSoftwareTag")
        ' GetItemList is raised per row, so each list is built from that row's current PointType
        ' instead of one fixed list for the column.
        AddHandler colSoftwareTag.GetItemList, AddressOf colSoftwareTag_GetItemList
        AddHandler colControllerPoint.GetItemList, AddressOf colControllerPoint_GetItemList
        ' Device and controller columns share one handler, which tells them apart by comparing
        ' e.Column with colDevicePoint.
        AddHandler colDevicePoint.GetItemList, AddressOf colControllerPoint_GetItemList
        AddHandler colIoType.GetItemList, AddressOf colIoType_GetItemList

    End Sub

    ''' <summary>
    ''' Lists the software tags for the row's PointType; a missing PointType is read as an empty
    ''' string.
    ''' </summary>
    Private Sub colSoftwareTag_GetItemList(ByVal sender As Object, ByVal e As SwDataGridViewComboBoxColumn.GetItemListEventArgs)
        e.ItemSource = SwDataGridViewComboBoxColumn.ItemSource.DataSource
        e.DataValues = VeltaLiaPzDataTables.Pz_PartsEng_SoftwareTags.GetSoftwareTagList(Data.SwDataRow.GetStringValue(e.DataRow, "PointType", "", ""))
    End Sub

    Private Sub colControllerPoint_GetItemList(ByVal sender As Object, ByVal e As SwDataGridViewComboBoxColumn.GetItemListEventArgs)

        Dim listDropDownValues As List(Of String)
        Dim listDropDownDisplayValues As List(Of String)

        e.ItemSource = SwDataGridViewComboBoxColumn.ItemSource.DataSource

        ''Get the correct controller pointlist for the point type of this row
        Dim strPointType As String = Data.SwDataRow.GetStringValue(e.DataRow, "PointType", "", "")

        listDropDownDisplayValues = New List(Of String)
        listDropDownValues = New List(Of String)

        ' The two lists are filled in step, so DisplayValues(i) always describes DataValues(i).
        PopulateDeviceDropDown(strPointType, e.Column.Equals(colDevicePoint), listDropDownDisplayValues, listDropDownValues)

        e.DataValues = listDropDownValues
        e.DisplayValues = listDropDownDisplayValues
    End Sub

    ''' <summary>
    ''' Adds one entry per unit of each part per matching point. Example: part number P with BomTag
    ''' T, quantity 2 and points X and Y gives four entries, "P (T) (1 of 2) : X" through "P (T) (2
    ''' of 2) : Y", with data values "partId:1:X" through "partId:2:Y". Parts with no matching rows
    ''' add nothing.
    ''' </summary>
    Private Sub PopulateDeviceDropDown(ByVal strPointType As String, ByVal boolIsFieldDevice As Boolean, ByVal listDisplayValues As List(Of String), ByVal listDataValues As List(Of String))
        Dim drPartPointList() As DataRow
        Dim strDropDownText As String
        Dim listPartNodes As Qt.Node.Parts.VeltaLiaPartList
        listPartNodes = Me.EngineeringNode.PartManager.GetPartList

        Dim strSqlFilter As String

        ' Quotes in the point type are doubled so the value stays a single string literal inside
        ' the DataTable.Select filter.
        strSqlFilter = "IoPointTypeCategory = '" & Replace(strPointType, "'", "''") & "'"
        If (boolIsFieldDevice = True) Then
            strSqlFilter &= " AND IsFieldDevice = 1"
        Else
            strSqlFilter &= "AND IsController = 1"
        End If

        For Each qtPart As Qt.Node.Parts.VeltaLiaPartNode In listPartNodes
            ' ToSqlString appends the part number as a filter literal, narrowing the rows to this
            ' one part's points.
            drPartPointList = Me.PartPointListByIoPointTypeCategory.Select(strSqlFilter & " AND MfgPartNumber = " & qtPart.PartNumber.ToSqlString)


            If (drPartPointList.Length = 0) Then
            Else
                '  Create and insert the drop down list strings and values
                strDropDownText = qtPart.PartNumber.Value
                If (qtPart.BomTag.Value <> String.Empty) Then
                    strDropDownText &= " (" & qtPart.BomTag.Value & ")"
                End If

                Dim intPartCounter As Integer
                Dim intPartQuantity As Integer

                ' CInt rounds a fractional quantity; zero or a negative quantity adds no entries
                ' because the For loop body never runs.
                intPartQuantity = CInt(qtPart.Quantity.Value)

                For intPartCounter = 1 To intPartQuantity
                    Dim strPartCountText As String
                    strPartCountText = strDropDownText
                    ' The "n of m" suffix appears only when more than one unit exists, so a single
                    ' part shows just its number and tag.
                    If (qtPart.Quantity.Value > 1) Then
                        strPartCountText &= " (" & intPartCounter & " of " & qtPart.Quantity.Value & ")"
                    End If

                    For Each drPoint As DataRow In drPartPointList
                        Dim strPointName As String
                        strPointName = Data.SwDataRow.GetStringValue(drPoint, "PointName", "", "")
                        listDisplayValues.Add(strPartCountText & " : " & strPointName)
                        ' The data value holds part id, unit number and point name separated by
                        ' colons, so points of different units of one part stay distinct.
                        listDataValues.Add(qtPart.PartId.ToString & ":" & intPartCounter & ":" & strPointName)
                    Next
                Next

            End If

        Next
    End Sub

    ''' <summary>
    ''' Lists only the I/O types that both ends of the row's wiring support: IoPointTypeIndex values
    ''' found both for the field device point and for the controller point, shown with the
    ''' controller row's description.
    ''' </summary>
    Private Sub colIoType_GetItemList(ByVal sender As Object, ByVal e As SwDataGridViewComboBoxColumn.GetItemListEventArgs)
        Dim qtPoint As VeltaLiaEngineeringPointNode
        Dim listPartNodes As Qt.Node.Parts.VeltaLiaPartList
        Dim qtFieldDevicePart As Qt.Node.Parts.VeltaLiaPartNode
        Dim qtControllerPart As Qt.Node.Parts.VeltaLiaPartNode
        Dim listDropDownValues As List(Of String)
        Dim listDropDownDisplayValues As List(Of String)
        qtPoint = e.DataRow("VeltaLiaNode")

        listPartNodes = Me.EngineeringNode.PartManager.GetPartList

        listDropDownDisplayValues = New List(Of String)
        listDropDownValues = New List(Of String)

        ' A blank entry with data value "0" is added first, so the list still has one item when a
        ' part, a point or a match is missing.
        listDropDownDisplayValues.Add("")
        listDropDownValues.Add("0")

        Dim drFieldDevice() As DataRow
        Dim drController() As DataRow


        ' FindById returning Nothing, as when no field device is chosen yet, leaves only the blank
        ' entry.
        qtFieldDevicePart = listPartNodes.FindById(qtPoint.FieldDevicePartId.Value)

        If (qtFieldDevicePart IsNot Nothing) Then
            drFieldDevice = Me.PartPointListByIoPointType.Select("IoPointTypeCategory = " & CType(qtPoint.PointType, Dx.VeltaLiaDxEnum(Of VeltaLiaEngineeringPointType)).ToSqlString & _
                                                                   " AND MfgPartNumber =  " & qtFieldDevicePart.PartNumber.ToSqlString & _
                                                                   " AND PointName = " & qtPoint.FieldDevicePointName.ToSqlString)
            If (drFieldDevice.Length = 0) Then
                ' We must not have this part/point combo defined
            Else
                qtControllerPart = listPartNodes.FindById(qtPoint.ControllerPartId.Value)


                If (qtControllerPart IsNot Nothing) Then
                    drController = Me.PartPointListByIoPointType.Select("IoPointTypeCategory = " & CType(qtPoint.PointType, Dx.VeltaLiaDxEnum(Of VeltaLiaEngineeringPointType)).ToSqlString & _
                                                                        " AND MfgPartNumber =  " & qtControllerPart.PartNumber.ToSqlString & _
                                                                        " AND PointName = " & qtPoint.ControllerPointName.ToSqlString)
                    If (drController.Length = 0) Then
                        'Do nothing
                    Else

                        ' Example: field device rows with indexes 1 and 3 and controller rows with
                        ' indexes 3 and 4 add one entry, value "3", described by the controller's
                        ' index-3 row.
                        For Each drFieldDeviceRow As DataRow In drFieldDevice
                            Dim intFieldDeviceIoPointTypeIndex As Integer
                            intFieldDeviceIoPointTypeIndex = Data.SwDataRow.GetIntegerValue(drFieldDeviceRow, "IoPointTypeIndex")

                            For Each drControllerRow As DataRow In drController

                                If (intFieldDeviceIoPointTypeIndex = Data.SwDataRow.GetIntegerValue(drControllerRow, "IoPointTypeIndex")) Then
                                    listDropDownDisplayValues.Add(Data.SwDataRow.GetStringValue(drControllerRow, "IoPointTypeDescription"))
                                    listDropDownValues.Add(intFieldDeviceIoPointTypeIndex.ToString)
                                End If
                            Next
                        Next
                    End If

                End If
            End If

        End If

        ' Once a real match exists, the placeholder is dropped; Remove takes out the first "0" and
        ' the first "", which are the ones added at the start.
        If (listDropDownValues.Count > 1) Then
            listDropDownValues.Remove("0")
            listDropDownDisplayValues.Remove("")
        End If

        e.ItemSource = SwDataGridViewComboBoxColumn.ItemSource.DataSource
        e.DataValues = listDropDownValues
        e.DisplayValues = listDropDownDisplayValues


    End Sub

    ''' <summary>
    ''' Builds a new DataTable from the point manager on every call and rebinds the grid; the
    ''' location column is shown only when child points are included.
    ''' </summary>
    Public Sub RefreshList()
        Me.colLocation.Visible = Me.IncludeChildPoints
        With Me.PointManager
            Dim listPoints As VeltaLiaEngineeringPointList

            listPoints = CType(.GetPointList(Me.IncludeChildPoints, Nothing, ""), VeltaLiaEngineeringPointList)
            Dim listNodesBase As List(Of Qt.Node.Base.VeltaLiaNode)
            listNodesBase = Qt.Node.Base.VeltaLiaNodeList.ConvertList(Of VeltaLiaEngineeringPointNode, Base.VeltaLiaNode)(listPoints)

            Dim dt As DataTable
            ' LoadDataTable makes one row per point and, as the code below relies on, stores the
            ' point object in the VeltaLiaNode column.
            dt = Qt.Node.Base.VeltaLiaNodeList.LoadDataTable(listNodesBase, New VeltaLiaEngineeringPointNode, Qt.Node.Base.VeltaLiaNodeList.LoadDataTableOptions.None, Nothing, Nothing)


            ' LoadDataTable does not produce this column, so it is added and then filled from each
            ' row's point object.
            dt.Columns.Add("TempRelativePath", GetType(String))


            For Each dr As DataRow In dt.Rows
                Dim qtChildPoint As VeltaLiaEngineeringPointNode
                qtChildPoint = CType(dr("VeltaLiaNode"), VeltaLiaEngineeringPointNode)
                dr("TempRelativePath") = qtChildPoint.TempRelativePath
            Next

            ' Rebinding raises DataBindingComplete, which applies lock styling to the new rows.
            dgvPoints.DataSource = dt
        End With

    End Sub

    Private Function GetDataTable() As DataTable
        Return CType(dgvPoints.DataSource, DataTable)
    End Function

    ''' <summary>
    ''' Matches rows by object reference and rewrites them through the point's own FillDataRow; a
    ''' point not in the table changes nothing.
    ''' </summary>
    Public Sub RefereshPoint(ByVal qtPointToRefresh As VeltaLiaEngineeringPointNode)

        For Each dr As DataRow In GetDataTable.Rows
            Dim qtPoint As VeltaLiaEngineeringPointNode
            qtPoint = dr("VeltaLiaNode")
            If (qtPoint Is qtPointToRefresh) Then
                qtPoint.FillDataRow(dr)
            End If

        Next

    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Returns Nothing for header indexes and for grid rows with no bound item, so callers can skip
    ''' those rows with a single check.
    ''' </summary>
    Private Function GetDataRowByRowIndex(ByVal intRowIndex As Integer) As DataRow
        Dim dr As DataRow


        If (intRowIndex < 0) Then Return Nothing
        Dim dgvRow As DataGridViewRow
        dgvRow = dgvPoints.Rows(intRowIndex)

        If (dgvRow Is Nothing) Then Return Nothing
        If (dgvRow.DataBoundItem Is Nothing) Then Return Nothing
        dr = CType(dgvRow.DataBoundItem, DataRowView).Row

        Return dr
    End Function

    Private Function GetPointByRowIndex(ByVal intRowIndex As Integer) As VeltaLiaEngineeringPointNode
        Dim Point As VeltaLiaEngineeringPointNode
        Dim dr As DataRow

        dr = GetDataRowByRowIndex(intRowIndex)
        If (dr Is Nothing) Then Return Nothing

        Point = CType(dr("VeltaLiaNode"), VeltaLiaEngineeringPointNode)
        Return Point
    End Function

    Private Function GetColumnByColumnIndex(ByVal intColumnIndex As Integer) As DataGridViewColumn
        Return dgvPoints.Columns(intColumnIndex)
    End Function

    ''' <summary>
    ''' Maps the cell to a node property by the column's DataPropertyName, so a column reaches the
    ''' point only if it is bound to the property's exact name.
    ''' </summary>
    Private Sub OnPointPropertyChanged(ByVal intRowIndex As Integer, ByVal intColumnIndex As Integer)
        Dim Point As VeltaLiaEngineeringPointNode
        Point = GetPointByRowIndex(intRowIndex)
        If (Point Is Nothing) Then Exit Sub

        Dim dgvColumn As DataGridViewColumn = dgvPoints.Columns(intColumnIndex)

        Dim dr As DataRow
        dr = GetDataRowByRowIndex(intRowIndex)

        OnPointPropertyChanged(Point, dr, dgvColumn.DataPropertyName)

        Debug.WriteLine(Now & vbTab & "SoftwareTag = " & Point.SoftwareTag.Value & "; cell(" & intRowIndex & ",2).value = " & dgvPoints.Rows(intRowIndex).Cells(2).Value.ToString)
    End Sub

    ''' <summary>
    ''' Copies the row value into the property first, so listeners of the point-changed event and
    ''' the propagation step see the new value; a name with no matching property does nothing.
    ''' </summary>
    Private Sub OnPointPropertyChanged(ByVal qtPoint As VeltaLiaEngineeringPointNode, ByVal dr As DataRow, ByVal strPropertyName As String)
        Dim qtProperty As Qt.Node.Base.VeltaLiaNodeProperty
        qtProperty = qtPoint.NodeProperties.FindPropertyByName(strPropertyName)

        If (qtProperty Is Nothing) Then Exit Sub

        qtProperty.PropertyValue.LoadFromDatarow(dr, strPropertyName)


        qtPoint.PointManager.RaisePointChangedEvent(qtPoint)

        PropagatePointPropertyChanges(qtPoint, qtProperty, dr)

        ' Repaints so values written into other columns by propagation show up at once.
        dgvPoints.Refresh()
    End Sub

    Private Sub PropagatePointPropertyChanges(ByVal qtPoint As VeltaLiaEngineeringPointNode, ByVal qtProp As Qt.Node.Base.VeltaLiaNodeProperty, ByVal dr As DataRow)
        Dim strNewDescription As String
        ' Dependent columns are updated here: a software tag with a known description also sets
        ' Description, and a field device or controller choice copies the point's part id and
        ' point name into their own columns.
        Select Case qtProp.PropertyDefintion.PropertyName
            Case "PointTypeDisplay"
                'because we cannot change the point type on an exisiting point we dont need to worry about it

            Case "SoftwareTag"
                strNewDescription = VeltaLiaPzDataTables.Pz_PartsEng_SoftwareTags.GetDescriptionFromSoftwareTag(qtPoint.SoftwareTag.Value)
                If (strNewDescription <> String.Empty) Then
                    dr("Description") = strNewDescription
                    ' Sends Description through the same path so it is saved to the point as well;
                    ' Description has no case below, so this goes only one level deep.
                    OnPointPropertyChanged(qtPoint, dr, "Description")
                End If
            Case "FieldDeviceDataValue"
                dr("FieldDevicePartId") = qtPoint.FieldDevicePartId.Value
                dr("FieldDevicePointName") = qtPoint.FieldDevicePointName
            Case "ControllerDataValue"
                dr("ControllerPartId") = qtPoint.ControllerPartId.Value
                dr("ControllerPointName") = qtPoint.ControllerPointName.Value

        End Select

    End Sub

#End Region

#Region "Control Events"

    Private Sub dgvPoints_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvPoints.CellFormatting
    End Sub

    ''' <summary>
    ''' Locking is reapplied after every rebind, since RefreshList creates new rows each time.
    ''' </summary>
    Private Sub dgv_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles dgvPoints.DataBindingComplete
        For Each dgvRow As DataGridViewRow In dgvPoints.Rows
            ' We are going to lock the any rows/cells that are attached to plrm controlled objects
            'get the point
            Dim qtPoint As VeltaLiaEngineeringPointNode
            qtPoint = GetPointByRowIndex(dgvRow.Index)
            If (qtPoint Is Nothing) Then
                ' do nothing
            Else
                If (qtPoint.LockedToModule.Value <> String.Empty) Then
                    ' THIS POINT IS LOCKED
                    dgvRow.DefaultCellStyle.BackColor = Color.LightGray
                    dgvRow.ReadOnly = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' For locked points, the delete cell's background is painted and its content skipped, so no
    ''' button is drawn; the selection flag keeps the highlight on a selected row.
    ''' </summary>
    Private Sub dgv_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvPoints.CellPainting
        If (e.RowIndex < 0) Then Exit Sub


        If (dgvPoints.Columns(e.ColumnIndex).Name = "colDelete") Then
            Dim qtPoint As VeltaLiaEngineeringPointNode
            qtPoint = GetPointByRowIndex(e.RowIndex)

            If (qtPoint Is Nothing) Then Exit Sub

            If (qtPoint.LockedToModule.Value <> String.Empty) Then
                ' this point is locked to a specific plrm function, and thus the only delete method is to delete the plrm function./unit


                e.PaintBackground(e.ClipBounds, (SwDataGridView.SelectedRowIndex(dgvPoints) = e.RowIndex))
                e.Handled = True

            End If
        End If
    End Sub
    ''' <summary>
    ''' A locked point is ignored here as well, so a click on its blank delete cell removes nothing.
    ''' </summary>
    Private Sub dgv_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPoints.CellClick
        If (e.RowIndex < 0 OrElse e.ColumnIndex < 0) Then Exit Sub

        Dim qtColumn As DataGridViewColumn = dgvPoints.Columns(e.ColumnIndex)

        If (qtColumn.Name = "colDelete") Then
            Dim qtPoint As VeltaLiaEngineeringPointNode
            qtPoint = GetPointByRowIndex(e.RowIndex)

            If (qtPoint Is Nothing) Then Exit Sub

            If (qtPoint.LockedToModule.Value <> String.Empty) Then
                'this point is locked and cannot be deleted
                Exit Sub
            End If

            ' Deletion goes through the point's own manager rather than the grid's table.
            qtPoint.PointManager.DeletePoint(qtPoint, True)
        End If
    End Sub

    Private Sub dgv_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvPoints.CellValidating
        Dim colDestCol As DataGridViewColumn = dgvPoints.Columns(e.ColumnIndex)


        ' Only cells being edited are handled; plain navigation between cells skips the combo
        ' handling below.
        If (dgvPoints.CurrentCell.IsInEditMode = False) Then Exit Sub

        ' The exact type test matches plain DataGridViewComboBoxCell only, not cells of derived
        ' types.
        If (dgvPoints.CurrentCell.GetType Is GetType(DataGridViewComboBoxCell)) Then
            Dim dgvCombobox As DataGridViewComboBoxCell = CType(dgvPoints.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewComboBoxCell)
            '' Added to allow the appropraite detection/"validation" of true/false values for a boolean field
            If (dgvCombobox.Items.Contains(e.FormattedValue) = False) Then dgvCombobox.Value = e.FormattedValue
            dgvPoints.UpdateCellValue(dgvCombobox.ColumnIndex, dgvCombobox.RowIndex)
        End If

    End Sub

    Private Sub dgv_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPoints.CellValidated

    End Sub

    ''' <summary>
    ''' Each committed change goes straight to the point; header rows are filtered out because
    ''' GetPointByRowIndex returns Nothing for negative indexes.
    ''' </summary>
    Private Sub dgv_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvPoints.CellValueChanged
        OnPointPropertyChanged(e.RowIndex, e.ColumnIndex)
    End Sub


    ''' <summary>
    ''' Checkbox and Sw combo cells are committed on each change, so CellValueChanged fires at once
    ''' instead of when the cell loses focus.
    ''' </summary>
    Private Sub dgv_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvPoints.CurrentCellDirtyStateChanged
        If (dgvPoints.CurrentCell.GetType Is GetType(DataGridViewCheckBoxCell)) Then
            dgvPoints.CommitEdit(DataGridViewDataErrorContexts.CurrentCellChange)
        End If

        If (dgvPoints.CurrentCell.GetType Is GetType(SwDataGridViewComboBoxCell)) Then
            dgvPoints.CommitEdit(DataGridViewDataErrorContexts.CurrentCellChange)
        End If

    End Sub

    Private Sub dgv_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvPoints.DataError
        '''' Added so that the screen does not show an error if the datagridview value is not contained within the combobox list
        e.Cancel = True
    End Sub

#End Region

End Class
End Namespace
