' Edits the smart-clone settings stored in a part shape's cells. The settings cover the
' part-number filter used by the part-find dialog and up to 24 terminal rows.
' InitializeDerivedForm fills the lookup comboboxes, wires the filter option buttons and builds
' the terminal rows. It must run before LoadCustomPartPropertiesFromShape, which copies cells into
' the controls, and before SaveCustomPartPropertiesToShape, which writes them back.
' CreatePartFindForm passes the filter values currently on screen, saved or not, to a new find
' dialog. The terminal tab is driven by four parallel control arrays that share one index per
' terminal number.
Imports Aldenor.IO
Imports Aldenor.Windows.Forms

Public Class frmDsPartPropertiesSmartClone

#Region "New & Overrides"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns an empty string on success, or the first error message from a combobox query, in
    ''' which case the later setup is skipped. The terminal rows are created last, so every later
    ''' use of the terminal arrays depends on this method having run.
    ''' </summary>
    Public Overrides Function InitializeDerivedForm() As String
        Dim pdb As PartsDb = DsGlobals.Application.PartsDb
        Dim strsql As String
        Dim strMsg As String

        'populate database name combobox
        strsql = "SELECT DatabaseName " & _
            "FROM DatabaseNames " & _
            "ORDER BY DatabaseName"

        strMsg = pdb.PopulateComboboxWithQuery(cbxPnFilterDatabaseName, strsql, "DatabaseName", "DatabaseName", PartsDb.PopulateComboboxEmptyText.Any)
        ' In VB, vbNullString compares equal to "", so any empty message counts as success here.
        If Not (strMsg = vbNullString) Then
            Return strMsg
        End If


        'populate manufacturer name combobox
        strsql = "SELECT " & _
                "PartDbCompanyCode AS MfgID, " & _
                "CompanyName " & _
            "FROM Companies " & _
            "WHERE IsMfg = TRUE " & _
            "ORDER BY CompanyName"
        strMsg = pdb.PopulateComboboxWithMfg(cbxPnFilterMfgID, strsql, PartsDb.PopulateComboboxEmptyText.Any)
        If Not (strMsg = vbNullString) Then
            Return strMsg
        End If

        ' All three option buttons share one handler, so switching the filter type re-enables the
        ' matching group. These are wired only after both comboboxes have loaded.
        AddHandler optPartFilterTypeNone.CheckedChanged, AddressOf EnableDisablePartFilterControls
        AddHandler optPartFilterTypeFields.CheckedChanged, AddressOf EnableDisablePartFilterControls
        AddHandler optPartFilterTypeQuery.CheckedChanged, AddressOf EnableDisablePartFilterControls

        TerminalsTabShow = True
        TerminalsTabOwnerDraw = True
        CreateTerminalEditFields()
        Return strMsg
    End Function

#End Region

#Region "Properties & Functions"

    'Constants
    Public Const NumberOfTermFields As Integer = 24
    'Class Level Variables
    Private mlblTerminalNumber(NumberOfTermFields) As Label
    ''' <summary>
    ''' Each of these arrays (and the label array above) is declared with an upper bound of
    ''' NumberOfTermFields, giving 25 slots. Index 0 is never filled, so terminal n lives at index
    ''' n.
    ''' </summary>
    Private mtxtTerminalLabel(NumberOfTermFields) As TextBox
    Private mtxtTerminalValue(NumberOfTermFields) As TextBox
    Private mchkTerminalShow(NumberOfTermFields) As CheckBox

    ''' <summary>
    ''' Maps the three option buttons to a stored integer: 0 = none, 1 = fields, 2 = query. The
    ''' setter treats any other value, such as 7, as 0.
    ''' </summary>
    Property PartFilterType() As Integer
        Get
            If optPartFilterTypeNone.Checked Then
                Return 0
            ElseIf optPartFilterTypeFields.Checked Then
                Return 1
            ElseIf optPartFilterTypeQuery.Checked Then
                Return 2
            End If
            ' Reached when no option button is checked, so the form still reports "none".
            Return 0
        End Get

        Set(ByVal Value As Integer)
            Select Case Value
                Case 0
                    optPartFilterTypeNone.Checked = True
                Case 1
                    optPartFilterTypeFields.Checked = True
                Case 2
                    optPartFilterTypeQuery.Checked = True
                Case Else
                    optPartFilterTypeNone.Checked = True
            End Select
        End Set
    End Property

    ''' <summary>
    ''' The order matters here. Setting PartFilterType fires the option handlers, and the terminal
    ''' count must be loaded before the rows are shown or hidden. The enable pass then reads the
    ''' Show checkboxes that LoadTerminalTabControlsFromShape has just filled.
    ''' </summary>
    Public Overrides Function LoadCustomPartPropertiesFromShape(ByVal shp As DsShape, Optional ByVal unused As Boolean = False) As String

        txtSmartCloneShapeName.Text = shp.Shape.Name
        chkHideAccessoriesTab.Checked = shp.GetCellBooleanValue("Prop.DsHideAccessoriesTab")

        'get part number filter data
        PartFilterType = shp.GetCellIntegerValue("Prop.DsPartFilterType")
        SwComboBox.SetValueText(cbxPnFilterDatabaseName, shp.GetCellStringValue("Prop.DsPartFilterDatabaseName"), False, "")
        SwComboBox.SetValueText(cbxPnFilterMfgID, shp.GetCellStringValue("Prop.DsPartFilterMfgId"), False, "")
        txtPnFilterMfgPartNumber.Text = shp.GetCellStringValue("Prop.DsPartFilterMfgPartNumber")
        txtPnFilterLookupCode.Text = shp.GetCellStringValue("Prop.DsPartFilterPartFilterCode")
        txtPnFilterSoccBitmap.Text = shp.GetCellStringValue("Prop.DsPartFilterSoccBitmap")
        txtPartFilterQuery.Text = shp.GetCellStringValue("Prop.DsPartFilterQuery")


        ' nudTerminalCount.Maximum is 24 (set in CreateTerminalEditFields). A NumericUpDown raises
        ' ArgumentOutOfRangeException for a value outside its Minimum..Maximum range. Setting the
        ' value also fires ValueChanged, which shows or hides rows.
        nudTerminalCount.Value = shp.GetCellIntegerValue("Prop.DsTerminalCount")
        chkShowTerminalsTab.Checked = shp.GetCellBooleanValue("Prop.DsTerminalTabShow")
        txtTerminalTabName.Text = shp.GetCellStringValue("Prop.DsTerminalTabName")
        chkLoadTerminalTextFromDatabase.Checked = shp.GetCellBooleanValue("Prop.DsTerminalLoadTextFromDb")
        chkLoadTerminalCountFromDatabase.Checked = shp.GetCellBooleanValue("Prop.DsTerminalLoadCountFromDb")

        LoadTerminalTabControlsFromShape()

        ' Called directly with no sender, which is why the handler's parameters are optional.
        EnableDisablePartFilterControls()

        ShowHideTerminalTabRows()

        EnableDisableTerminalTabRows()

        Return String.Empty
    End Function

    ''' <summary>
    ''' Writes every setting back, including all 24 terminal rows whatever the current count. Rows
    ''' hidden by a lower count therefore keep their values in the shape.
    ''' </summary>
    Public Overrides Function SaveCustomPartPropertiesToShape(ByVal shp As DsShape) As String
        'this function needs to handle the case where no cell has been defined yet.

        'save the visio shape name
        Try
            ' Any exception from renaming is swallowed, so the remaining cells are still written.
            shp.Shape.Name = txtSmartCloneShapeName.Text
        Catch ex As Exception
        End Try

        'save the hide accessories tab checkbox
        shp.SetCellBooleanValue("Prop.DsHideAccessoriesTab", chkHideAccessoriesTab.Checked)

        'save the part number filter properties
        shp.SetCellIntegerValue("Prop.DsPartFilterType", PartFilterType)
        shp.SetCellStringValue("Prop.DsPartFilterDatabaseName", SwComboBox.GetSelectedSwListBoxItemValue(cbxPnFilterDatabaseName))
        shp.SetCellStringValue("Prop.DsPartFilterMfgId", SwComboBox.GetSelectedSwListBoxItemValue(cbxPnFilterMfgID))
        shp.SetCellStringValue("Prop.DsPartFilterMfgPartNumber", txtPnFilterMfgPartNumber.Text)
        shp.SetCellStringValue("Prop.DsPartFilterPartFilterCode", txtPnFilterLookupCode.Text)
        shp.SetCellStringValue("Prop.DsPartFilterSoccBitmap", txtPnFilterSoccBitmap.Text)
        shp.SetCellStringValue("Prop.DsPartFilterQuery", txtPartFilterQuery.Text)

        'save the terminal properties
        shp.SetCellIntegerValue("Prop.DsTerminalCount", nudTerminalCount.Value)
        shp.SetCellBooleanValue("Prop.DsTerminalTabShow", chkShowTerminalsTab.Checked)
        shp.SetCellStringValue("Prop.DsTerminalTabName", txtTerminalTabName.Text)
        shp.SetCellBooleanValue("Prop.DsTerminalLoadTextFromDb", chkLoadTerminalTextFromDatabase.Checked)
        shp.SetCellBooleanValue("Prop.DsTerminalLoadCountFromDb", chkLoadTerminalCountFromDatabase.Checked)

        'save the terminal tab control values
        SaveTerminalTabControlsToShape()

        Return String.Empty
    End Function

    ''' <summary>
    ''' Reads the filter from the controls, not from the shape, so edits made in this form show up
    ''' in the find dialog before they are saved.
    ''' </summary>
    Public Overrides Function CreatePartFindForm(ByVal strShapeClassName As String) As frmDsPartFind
        Dim dlgPartFind As New frmDsPartFindSmartClone
        Dim strPartFilterDatabaseName, strPartFilterMfgID, strMfg_PartNumber, strLookupCode, strSoccBitmap As String
        Dim strPartFilterQuery As String

        strPartFilterDatabaseName = SwComboBox.GetSelectedSwListBoxItemValue(cbxPnFilterDatabaseName)
        strPartFilterMfgID = SwComboBox.GetSelectedSwListBoxItemValue(cbxPnFilterMfgID)
        strMfg_PartNumber = txtPnFilterMfgPartNumber.Text
        strLookupCode = txtPnFilterLookupCode.Text
        strSoccBitmap = txtPnFilterSoccBitmap.Text
        strPartFilterQuery = txtPartFilterQuery.Text

        ' The filter parameters are handed over before Initialize is called with the shared
        ' globals.
        dlgPartFind.SetPartFilterParameters( _
            PartFilterType, _
            strPartFilterDatabaseName, _
            strPartFilterMfgID, _
            strMfg_PartNumber, _
            strLookupCode, _
            strSoccBitmap, _
            strPartFilterQuery _
            )

        dlgPartFind.Initialize(Me.DsGlobals)
        Return dlgPartFind
    End Function


#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Serves both as the option-button CheckedChanged handler and as a direct call. Only the group
    ''' that matches the selected filter type is enabled.
    ''' </summary>
    Private Sub EnableDisablePartFilterControls(Optional ByVal sender As Object = Nothing, Optional ByVal e As System.EventArgs = Nothing)
        grpPartFilterFields.Enabled = optPartFilterTypeFields.Checked
        grpPartFilterQuery.Enabled = optPartFilterTypeQuery.Checked

        ' The part-list button is only touched when the shape's stored filter type is 0. In that
        ' case it is visible only while a filter type other than none is selected on screen. For
        ' any other stored type, its visibility is left as it was.
        If Me.Shape.CellExists("Prop.DsPartFilterType") AndAlso
        Me.Shape.GetCellIntegerValue("Prop.DsPartFilterType") = 0 Then
            btnPartList.Visible = Not (Me.PartFilterType = 0)
        End If
    End Sub

    ''' <summary>
    ''' Turns the field-based filter values into a WHERE clause and replaces whatever text is in the
    ''' query box. The query box itself is not an input here.
    ''' </summary>
    Private Sub btnPartFilterQueryCreate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPartFilterQueryCreate.Click
        Dim strPartFilterDatabaseName, strPartFilterMfgID, strMfg_PartNumber, strLookupCode, strSoccBitmap As String

        strPartFilterDatabaseName = SwComboBox.GetSelectedSwListBoxItemValue(cbxPnFilterDatabaseName)
        strPartFilterMfgID = SwComboBox.GetSelectedSwListBoxItemValue(cbxPnFilterMfgID)
        strMfg_PartNumber = txtPnFilterMfgPartNumber.Text
        strLookupCode = txtPnFilterLookupCode.Text
        strSoccBitmap = txtPnFilterSoccBitmap.Text

        txtPartFilterQuery.Text = frmDsPartFind.GeneratePartNumberFilterWhereClause( _
                strPartFilterDatabaseName, _
                strPartFilterMfgID, _
                strMfg_PartNumber, _
                strLookupCode, _
                strSoccBitmap)

    End Sub

    ''' <summary>
    ''' Lays out 24 rows in a grid of 12 lines by 2 columns. Each row has a number label, an
    ''' editable caption, a value box and a Show checkbox, each stored in its array at index j.
    ''' </summary>
    Private Sub CreateTerminalEditFields()
            Dim i, k, j As Integer
            Dim lbl As Label
            Dim txtB As TextBox
            Dim txtL As TextBox
            Dim chkS As CheckBox

            ' Caps the terminal count at the number of rows that exist.
            nudTerminalCount.Maximum = NumberOfTermFields

            For i = 0 To 11
                For k = 0 To 1
                    ' Numbers terminals left to right, then top to bottom. For example, i=3 and
                    ' k=1 gives j=8, placed at x=254 (250+4) and y=108 (3*28+24).
                    j = i * 2 + k + 1
                    lbl = New System.Windows.Forms.Label
                    lbl.Location = New System.Drawing.Point((k * 250) + 4, (i * 28) + 24)
                    lbl.Size = New System.Drawing.Size(24, 20)
                    lbl.Text = j.ToString & "."
                    lbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                    Me.tabTerminals.Controls.Add(lbl)
                    mlblTerminalNumber(j) = lbl
                    txtL = New System.Windows.Forms.TextBox
                    txtL.Location = New System.Drawing.Point((k * 250) + 4 + 24, ((i * 28) + 24))
                    txtL.Size = New System.Drawing.Size(88, 20)
                    txtL.Text = "Terminal " & j.ToString & ":"
                    txtL.TextAlign = HorizontalAlignment.Right
                    Me.tabTerminals.Controls.Add(txtL)
                    mtxtTerminalLabel(j) = txtL
                    txtB = New System.Windows.Forms.TextBox
                    txtB.Location = New System.Drawing.Point((k * 250) + 4 + 116, ((i * 28) + 24))
                    txtB.Size = New System.Drawing.Size(54, 20)
                    txtB.Text = "T" & j.ToString
                    Me.tabTerminals.Controls.Add(txtB)
                    mtxtTerminalValue(j) = txtB
                    chkS = New System.Windows.Forms.CheckBox
                    chkS.Location = New System.Drawing.Point((k * 250) + 4 + 176, ((i * 28) + 24))
                    chkS.Size = New System.Drawing.Size(62, 20)
                    chkS.Text = "Show?"
                    chkS.TextAlign = ContentAlignment.MiddleLeft
                    chkS.TabStop = False
                    Me.tabTerminals.Controls.Add(chkS)
                    mchkTerminalShow(j) = chkS
                    ' The Tag carries the terminal number, so the shared CheckedChanged handler
                    ' can find its row.
                    chkS.Tag = j
                    AddHandler mchkTerminalShow(j).CheckedChanged, AddressOf Me.chkTerminalShow_CheckedChanged
                Next
            Next
    End Sub

    ''' <summary>
    ''' Shows rows 1 through the current count and hides the rest. A count of 5 shows rows 1-5 and
    ''' hides rows 6-24.
    ''' </summary>
    Private Sub ShowHideTerminalTabRows()
        Dim i As Integer
        ' Guards against calls before CreateTerminalEditFields has filled the arrays, which would
        ' otherwise fail on missing controls.
        If mlblTerminalNumber(1) Is Nothing Then Exit Sub
        For i = 1 To nudTerminalCount.Value
            mlblTerminalNumber(i).Visible = True
            mtxtTerminalLabel(i).Visible = True
            mtxtTerminalValue(i).Visible = True
            mchkTerminalShow(i).Visible = True
        Next i
        For i = nudTerminalCount.Value + 1 To NumberOfTermFields
            mlblTerminalNumber(i).Visible = False
            mtxtTerminalLabel(i).Visible = False
            mtxtTerminalValue(i).Visible = False
            mchkTerminalShow(i).Visible = False
        Next i
    End Sub

    ''' <summary>
    ''' A missing label cell falls back to the same default caption that CreateTerminalEditFields
    ''' uses. Value and Show cells are read without an existence check.
    ''' </summary>
    Private Sub LoadTerminalTabControlsFromShape()
        Dim i As Integer
        With Me.Shape
            For i = 1 To NumberOfTermFields
                'set value for terminal tab labels 
                If Not .CellExists(DsCellNames.Admin.TerminalsTab.TerminalLabel(i)) Then
                    Me.mtxtTerminalLabel(i).Text = "Terminal " & i.ToString & ":"
                Else
                    Me.mtxtTerminalLabel(i).Text = .GetCellStringValue(DsCellNames.Admin.TerminalsTab.TerminalLabel(i))
                End If
                'set value for terminal property values
                Me.mtxtTerminalValue(i).Text = .GetCellStringValue(DsCellNames.Part.TermField(i))
                'set value for terminal show checkbox
                Me.mchkTerminalShow(i).Checked = .GetCellBooleanValue(DsCellNames.Admin.TerminalsTab.TerminalShow(i))
            Next
        End With
    End Sub
    ''' <summary>
    ''' Writes label, value and Show for all 24 terminals, so each of these cells is created on the
    ''' first save.
    ''' </summary>
    Private Sub SaveTerminalTabControlsToShape()
        Dim i As Integer
        With Me.Shape
            For i = 1 To NumberOfTermFields
                'set value for terminal tab labels
                .SetCellStringValue(DsCellNames.Admin.TerminalsTab.TerminalLabel(i), Me.mtxtTerminalLabel(i).Text)

                'set value for terminal property values
                .SetCellStringValue(DsCellNames.Part.TermField(i), Me.mtxtTerminalValue(i).Text)

                'set value for terminal show checkbox
                .SetCellBooleanValue(DsCellNames.Admin.TerminalsTab.TerminalShow(i), Me.mchkTerminalShow(i).Checked)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Syncs each row's enabled state with its Show checkbox after loading. Loading may set Checked
    ''' to the value it already had, so not every CheckedChanged event fires.
    ''' </summary>
    Private Sub EnableDisableTerminalTabRows()
        Dim i As Integer
        With Me.Shape
            For i = 1 To NumberOfTermFields
                EnableDisableTerminalTabRow(i, Me.mchkTerminalShow(i).Checked)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Leaves the Show checkbox itself enabled, so a disabled row can always be turned back on.
    ''' </summary>
    Private Sub EnableDisableTerminalTabRow(ByVal intTerminalNumber As Integer, ByVal boolEnabled As Boolean)
        mlblTerminalNumber(intTerminalNumber).Enabled = boolEnabled
        mtxtTerminalLabel(intTerminalNumber).Enabled = boolEnabled
        mtxtTerminalValue(intTerminalNumber).Enabled = boolEnabled
    End Sub

    ''' <summary>
    ''' Shared by all 24 Show checkboxes, and relies on the integer Tag set when the rows are
    ''' created.
    ''' </summary>
    Private Sub chkTerminalShow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim chk As CheckBox = CType(sender, CheckBox)
        Dim intTerminalNumber As Integer = CType(chk.Tag, Integer)
        Dim boolEnabled As Boolean = chk.Checked
        EnableDisableTerminalTabRow(intTerminalNumber, boolEnabled)
    End Sub

    ''' <summary>
    ''' Re-applies row visibility on every count change, whether the user edits it or it is set from
    ''' the shape.
    ''' </summary>
    Private Sub numTerminalCount_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudTerminalCount.ValueChanged
        ShowHideTerminalTabRows()
    End Sub

#End Region

End Class
