' Runs the Part List tab of the form. It loads a parts-list template, either from a cached XML
' file or rebuilt from the system data spreadsheet. It shows the items whose conditions hold
' against the current symbol values in a grid, with system totals. A details panel edits the
' selected item, adds a custom part, or swaps in an alternate part number, and part-finder dialogs
' fill the panel from the parts database. UpdatePartListDataGridView must run before anything
' else: it loads PartsList and binds the DataTable that every selection lookup reads.
' PartListEditMode, PartListEditPartClass and PartListDisableEvents carry state between the
' handlers.
Imports ICSharpCode.SharpZipLib.Zip
Imports Aldenor.Qt.My.Resources
Imports Aldenor.Applications.DesignerSuite
Imports Aldenor.Data
Imports Aldenor.Data.Expressions
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Qt.Node.Parts
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Namespace Prometheus
Partial Public Class VeltaLiaFormPrometheus
    Inherits System.Windows.Forms.Form

    '********************************************************************************************************************************
    '* Member variables
    '********************************************************************************************************************************

    Private aa As frmDsPartFindAny

    ''' <summary>
    ''' Created by the Browse handler the first time a valve-class part is browsed, then reused, so
    ''' its initialization runs only once. The field beside it plays the same role for every other
    ''' part class.
    ''' </summary>
    Private ac As frmDsPartFindValve

    ''' <summary>
    ''' Returns an error string, empty on success. PartsList is assigned only when every step
    ''' succeeds; an early return leaves it unchanged, so UpdatePartListDataGridView will try again
    ''' on its next call.
    ''' </summary>
    Private Function LoadPartsListTemplate() As String
        Dim strError As String = String.Empty
        Dim strXmlFileName As String = ResourcesPath & "Part List.xml"
        Dim list As VeltaLiaPrometheusPartList = Nothing

        ' The XML cache is used only if it exists and is at least as new as SystemDataXlsFile. A
        ' spreadsheet edited after the cache was written forces a rebuild from Excel and a fresh
        ' XML save.
        If (SwFile.FileExists(strXmlFileName) AndAlso (SwFile.FileGetLastWriteTime(strXmlFileName) >= SwFile.FileGetLastWriteTime(SystemDataXlsFile))) Then
            ' Part List XML file already exists.  Load the XML file directly.
            list = VeltaLiaPrometheusPartList.FromXml(strXmlFileName, strError)
            If (strError <> String.Empty) Then Return strError
        Else
            ' Part List XML file does not exist or is outdated.  Update the template.
            list = VeltaLiaPrometheusPartList.LoadFromExcel(Me, strError)
            If (strError <> String.Empty) Then Return strError

            ' Save the template as an XML file.
            list.ToXml(strXmlFileName, strError)
            If (strError <> String.Empty) Then Return strError
        End If

        ' Set the part's list data
        PartsList = list
        Return strError
    End Function

    ''' <summary>
    ''' The values are added positionally, so their order must match the column order built in
    ''' UpdatePartListDataGridView. A column inserted there needs a matching argument here, in the
    ''' same position.
    ''' </summary>
    Private Sub PartListDataTableAddRow(ByVal dtPartList As System.Data.DataTable, _
                                        ByVal intPartListItemID As Integer, _
                                        ByVal boolShowOnBom As Boolean, _
                                        ByVal strBomTag As String, _
                                        ByVal strDevice As String, _
                                        ByVal strMfgPartNumber As String, _
                                        ByVal strDescriptionShort As String, _
                                        ByVal dblQty As Double, _
                                        ByVal boolIsNotTypical As Boolean, _
                                        ByVal dblMfgListPrice As Double, _
                                        ByVal dblVendorPrice As Double, _
                                        ByVal dblExtVendorPrice As Double, _
                                        ByVal strPdfSubmittal As String)

        dtPartList.Rows.Add(New Object() {intPartListItemID, boolShowOnBom, strBomTag, strDevice, strMfgPartNumber, strDescriptionShort, dblQty, _
                                           boolIsNotTypical, dblMfgListPrice, dblVendorPrice, dblExtVendorPrice, strPdfSubmittal})
    End Sub

    ''' <summary>
    ''' Maps the first selected grid row back to its DataRow through the DataRowView the grid is
    ''' bound to. This works after sorting, because the view row still points at the underlying
    ''' table row. It relies on the grid being bound to the DataTable that
    ''' UpdatePartListDataGridView builds.
    ''' </summary>
    Private Function PartListSelectedDataRow() As DataRow
        ' Must have a row selected.
        If (dgvPartList.SelectedRows.Count > 0) Then
            Dim drv1 As DataRowView = CType(dgvPartList.SelectedRows(0).DataBoundItem, DataRowView)
            Return drv1.Row
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Links the grid to the in-memory PartsList through the hidden PartListItemID column. A
    ''' missing or unreadable ID reads as 0 and is passed to FindByPartListItemID like any other ID.
    ''' </summary>
    Private Function PartListSelectedItem() As VeltaLiaPrometheusPartListItem
        Dim drSelected As DataRow = PartListSelectedDataRow()
        If (drSelected Is Nothing) Then Return Nothing

        Dim intPartListItemID As Integer = SwDataRow.GetIntegerValue(drSelected, "PartListItemID", 0, 0)
        Return PartsList.FindByPartListItemID(intPartListItemID)
    End Function

    ''' <summary>
    ''' Rebuilds the grid from scratch on every call: the table, its totals and its formatting.
    ''' Callers use it after any change to PartsList or its items so the grid and totals stay in
    ''' step. Errors jump to GoodBye, so the hourglass is always turned off and the message shown.
    ''' </summary>
    Private Sub UpdatePartListDataGridView()
        Dim strError As String = String.Empty
        SwForm.HourglassOn(Me)

        ' If the parts list hasn't been loaded yet, try to load it from the template.  This should only occur
        ' when the user clicks on the Part List tab for the first time.
        If (PartsList Is Nothing) Then
            strError = LoadPartsListTemplate()
            If (strError <> String.Empty) Then GoTo GoodBye
        End If

        ' Load the part list data table.
        Dim ep As New SwExpressionEvaluateParameters
        ' Condition evaluation for each item, and the TypicalOf value read later, both use this
        ' one snapshot of the symbol values.
        ep.SymbolTableVariantCollection = GetSymbolValues()

        Dim dt As New System.Data.DataTable
        Dim dc As DataColumn
        dc = dt.Columns.Add("PartListItemID", GetType(Integer))
        dc.Caption = "ID"
        dc = dt.Columns.Add("ShowOnBOM", GetType(Boolean))
        dc.Caption = "On BOM"
        dc = dt.Columns.Add("BomTag", GetType(String))
        dc.Caption = "BOM Tag"
        dc = dt.Columns.Add("Device", GetType(String))
        dc.Caption = "Device"
        dc = dt.Columns.Add("MfgPartNumber", GetType(String))
        dc.Caption = "Part Number"
        dc = dt.Columns.Add("DescriptionShort", GetType(String))
        dc.Caption = "Description"
        dc = dt.Columns.Add("Qty", GetType(Double))
        dc.Caption = "Qty"
        dc = dt.Columns.Add("IsNotTypical", GetType(Boolean))
        dc.Caption = "Not Typical"
        dc = dt.Columns.Add("MfgListPrice", GetType(Double))
        dc.Caption = "List Price"
        dc = dt.Columns.Add("VendorPrice", GetType(Double))
        dc.Caption = "Vendor Price"
        dc = dt.Columns.Add("ExtVendorPrice", GetType(Double))
        dc.Caption = "Ext Vendor Price"
        dc = dt.Columns.Add("PdfSubmittal", GetType(String))
        dc.Caption = "PDF"

        Dim dblTotalPartsPerSystem As Double = 0
        Dim dblTotalTypicalPartsPerSystem As Double = 0
        Dim intTotalTypical As Integer

        ' Items whose conditions fail are left out of the table. This also drops them from the
        ' totals and from CopyPartsToSystemContainer, which reads only this table.
        For Each plItem As VeltaLiaPrometheusPartListItem In PartsList
            If (plItem.EvaluateConditions(ep)) Then
                ' Writes back into the item itself, so a derived vendor price persists. For
                ' example, a list price of 200 with a DiscountMultiplier of 0.6 stores 120. Later
                ' rebuilds keep that value, since it is no longer zero.
                If (plItem.VendorPrice = 0) Then plItem.VendorPrice = plItem.MfgListPrice * DiscountMultiplier

                Dim dblExtVendorPrice As Double = plItem.VendorPrice * plItem.Qty
                ' Only items shown on the BOM count toward the totals, but hidden items still get
                ' a grid row.
                If (plItem.ShowOnBom) Then
                    If (plItem.IsNotTypical = True) Then
                        dblTotalTypicalPartsPerSystem += dblExtVendorPrice
                    Else
                        dblTotalPartsPerSystem += dblExtVendorPrice
                    End If
                End If

                PartListDataTableAddRow(dt, plItem.PartListItemID, plItem.ShowOnBom, plItem.BomTag, plItem.Device, plItem.MfgPartNumber, _
                                        plItem.DescriptionShort, plItem.Qty, plItem.IsNotTypical, plItem.MfgListPrice, plItem.VendorPrice, _
                                        dblExtVendorPrice, plItem.PdfSubmittal)
            End If
        Next plItem

        ' Combines the two sums. Items with IsNotTypical set are counted once; all other BOM items
        ' are multiplied by TypicalOf. For example, other items summing to 100, not-typical items
        ' summing to 50 and TypicalOf of 3 give 150 per system and a total price of 50 + 100 × 3 =
        ' 350.
        intTotalTypical = ep.GetSymbolValue("TypicalOf").ValInteger
        lblPartListTotalTypical.Text = "(" & SwString.StrFormatCurrency(dblTotalPartsPerSystem, 2) & " Typical)"
        lblPartListTypicalOf.Text = intTotalTypical.ToString
        txtPartListTotalPerSystem.Text = SwString.StrFormatCurrency(dblTotalPartsPerSystem + dblTotalTypicalPartsPerSystem, 2)
        txtPartListTotalPrice.Text = SwString.StrFormatCurrency(dblTotalTypicalPartsPerSystem + dblTotalPartsPerSystem * intTotalTypical, 2)

        ' Binding after the table is fully filled means the grid's columns exist for the
        ' formatting that follows. Their names match the DataTable column names.
        dgvPartList.DataSource = dt

        Dim dgvc As DataGridViewColumn
        dgvc = dgvPartList.Columns("PartListItemID")
        dgvc.Visible = False

        dgvc = dgvPartList.Columns("ShowOnBOM")
        dgvc.CellTemplate.Style.Format = "X;X;"

        dgvc = dgvPartList.Columns("Qty")
        dgvc.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

        dgvc = dgvPartList.Columns("IsNotTypical")
        dgvc.CellTemplate.Style.Format = "X;X;"

        dgvc = dgvPartList.Columns("MfgListPrice")
        dgvc.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvc.CellTemplate.Style.Format = "$#,##0.00"

        dgvc = dgvPartList.Columns("VendorPrice")
        dgvc.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvc.CellTemplate.Style.Format = "$#,##0.00"

        dgvc = dgvPartList.Columns("ExtVendorPrice")
        dgvc.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        dgvc.CellTemplate.Style.Format = "$#,##0.00"

        dgvc = New DataGridViewColumn()
        ' Rows are always presented sorted by part number, whatever order PartsList holds.
        dgvPartList.Sort(dgvPartList.Columns("MfgPartNumber"), System.ComponentModel.ListSortDirection.Ascending)
        dgvPartList.AutoResizeColumns()

        ' Called directly so the View PDF, Edit and Delete buttons reflect the selection after
        ' rebinding. The handler ignores both of its arguments.
        dgvPartList_SelectionChanged(Nothing, Nothing)

GoodBye:
        SwForm.HourglassOff(Me)
        If (strError <> String.Empty) Then
            MessageBox.Show(strError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Resets the details panel to its new-part defaults, with Show On BOM checked. The first flag
    ''' keeps a BOM tag the user has typed. The second flag hides the alternate-part combo box and
    ''' shows the plain text box again.
    ''' </summary>
    Private Sub PartListDetailsClear(ByVal boolClearBomTag As Boolean, ByVal boolResetMfgPartNumberToTextBox As Boolean)
        If (boolResetMfgPartNumberToTextBox = True) Then
            txtPartListMfgPartNumber.Visible = True
            cbxPartListMfgPartNumber.Visible = False
        End If

        txtPartListMfgPartNumber.Text = String.Empty
        txtPartListDescriptionShort.Text = String.Empty
        txtPartListMfgListPrice.Text = String.Empty
        txtPartListPdfSubmittal.Text = String.Empty
        txtPartListVendorPrice.Text = String.Empty
        txtPartListQuantity.Text = String.Empty
        chkPartListIsNotTypical.Checked = False
        chkPartListShowOnBom.Checked = True
        If (boolClearBomTag = True) Then txtPartListBomTag.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Switches every detail field together. PartListDetailsLoad for a list item overrides these
    ''' states one field at a time afterwards.
    ''' </summary>
    Private Sub PartListDetailsEnable(ByVal boolEnabled As Boolean)
        txtPartListBomTag.Enabled = boolEnabled
        txtPartListMfgPartNumber.Enabled = boolEnabled
        txtPartListDescriptionShort.Enabled = boolEnabled
        txtPartListMfgListPrice.Enabled = boolEnabled
        txtPartListPdfSubmittal.Enabled = boolEnabled
        txtPartListVendorPrice.Enabled = boolEnabled
        txtPartListQuantity.Enabled = boolEnabled
        chkPartListIsNotTypical.Enabled = boolEnabled
        chkPartListShowOnBom.Enabled = boolEnabled
    End Sub

    ''' <summary>
    ''' Fills the panel from a parts-database row picked in a finder dialog. The BOM tag is left as
    ''' it was, and the quantity starts at 1. Missing prices show as 0.
    ''' </summary>
    Private Sub PartListDetailsLoad(ByVal drPartDatabasePart As DataRow)
        PartListDetailsClear(False, True)
        txtPartListMfgPartNumber.Text = SwDataRow.GetStringValue(drPartDatabasePart, "MfgPartNumber", "", "")
        txtPartListDescriptionShort.Text = SwDataRow.GetStringValue(drPartDatabasePart, "Description", "", "")
        txtPartListMfgListPrice.Text = SwDouble.FormatSimple(SwDataRow.GetDoubleValue(drPartDatabasePart, "MfgListPrice", 0, 0), 2, False)
        txtPartListPdfSubmittal.Text = SwDataRow.GetStringValue(drPartDatabasePart, "PdfSubmittal", "", "")
        txtPartListVendorPrice.Text = SwDouble.FormatSimple(SwDataRow.GetDoubleValue(drPartDatabasePart, "VendorPrice", 0, 0), 2, False)
        txtPartListQuantity.Text = "1"
        chkPartListIsNotTypical.Checked = False
        chkPartListShowOnBom.Checked = True
    End Sub

    ''' <summary>
    ''' When boolIsAlternatePart is True, only the shared fields are refreshed and the combo box
    ''' stays visible. This keeps the user's alternate choice on screen while its details load.
    ''' </summary>
    Private Sub PartListDetailsLoad(ByVal item As VeltaLiaPrometheusPartListItem, ByVal boolIsAlternatePart As Boolean)
        Dim boolCustomBomPart As Boolean
        Dim intCBXSelected As Integer
        Dim strAlternatePartNumber As String
        Dim i As Integer

        ' Suppresses cbxPartListMfgPartNumber_SelectedIndexChanged while the combo box is
        ' refilled. Without this, setting SelectedIndex below would recurse back into this method
        ' with an alternate part.
        PartListDisableEvents = True
        PartListDetailsClear(True, Not boolIsAlternatePart)
        If (item IsNot Nothing) Then
            txtPartListBomTag.Text = item.BomTag
            txtPartListDescriptionShort.Text = item.DescriptionShort
            txtPartListMfgListPrice.Text = SwDouble.FormatSimple(item.MfgListPrice, 2, False)
            txtPartListPdfSubmittal.Text = item.PdfSubmittal
            txtPartListVendorPrice.Text = SwDouble.FormatSimple(item.VendorPrice, 2, False)
            txtPartListQuantity.Text = item.Qty.ToString

            ' For an alternate, the flags, enabled states and part-number controls of the parent
            ' item stay as they were.
            If (boolIsAlternatePart = True) Then GoTo GoodBye

            chkPartListIsNotTypical.Checked = item.IsNotTypical
            chkPartListShowOnBom.Checked = item.ShowOnBom

            ' Only user-added parts have editable fields. Template parts can change only their
            ' Show On BOM flag and, through the combo box, their alternate part number.
            boolCustomBomPart = ((item.PartSource = VeltaLiaPrometheusPartListItem.PartSourceTypes.UserAdded))

            txtPartListBomTag.Enabled = boolCustomBomPart
            txtPartListDescriptionShort.Enabled = boolCustomBomPart
            txtPartListMfgListPrice.Enabled = boolCustomBomPart
            txtPartListPdfSubmittal.Enabled = boolCustomBomPart
            txtPartListVendorPrice.Enabled = boolCustomBomPart
            txtPartListQuantity.Enabled = boolCustomBomPart
            chkPartListIsNotTypical.Enabled = boolCustomBomPart

            ' The combo box is moved over the text box so the two occupy the same spot. Only one
            ' is visible at a time.
            If ((item.Alternatives IsNot Nothing) AndAlso (item.Alternatives.Count > 0)) Then
                ' This part has alternate part numbers.  Show it in a combo box.
                cbxPartListMfgPartNumber.Left = txtPartListMfgPartNumber.Left
                cbxPartListMfgPartNumber.Top = txtPartListMfgPartNumber.Top
                txtPartListMfgPartNumber.Visible = False
                cbxPartListMfgPartNumber.Visible = True

                ' Stays -1, meaning no selection, when the item's current part number is not among
                ' its alternatives.
                intCBXSelected = -1
                cbxPartListMfgPartNumber.Items.Clear()
                For i = 0 To item.Alternatives.Count - 1
                    strAlternatePartNumber = item.Alternatives.Item(i).MfgPartNumber
                    cbxPartListMfgPartNumber.Items.Add(strAlternatePartNumber)
                    If (strAlternatePartNumber = item.MfgPartNumber) Then intCBXSelected = i
                Next i
                cbxPartListMfgPartNumber.SelectedIndex = intCBXSelected
            Else
                ' This part does not have alternate parts.  Show it in a textbox.
                txtPartListMfgPartNumber.Text = item.MfgPartNumber

                cbxPartListMfgPartNumber.Visible = False
                txtPartListMfgPartNumber.Visible = True
                txtPartListMfgPartNumber.Enabled = boolCustomBomPart
            End If

            btnPartListDetailsOK.Text = "Update"
            ' The Browse button is enabled for user-added parts and for valve parts.
            btnPartListDetailsBrowse.Enabled = ((boolCustomBomPart = True) OrElse (item.PartClass = VeltaLiaPrometheusPartListItem.PartClassTypes.Valve))
        End If
GoodBye:
        PartListDisableEvents = False
    End Sub

    ''' <summary>
    ''' Loading an alternate only changes the panel. The selected item takes the combo box text as
    ''' its part number when OK is clicked.
    ''' </summary>
    Private Sub cbxPartListMfgPartNumber_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxPartListMfgPartNumber.SelectedIndexChanged
        If (PartListDisableEvents = True) Then Exit Sub
        Dim item As VeltaLiaPrometheusPartListItem = PartListSelectedItem()
        If (item Is Nothing) Then Return

        Dim strMfgPartNumber As String = cbxPartListMfgPartNumber.Text
        Dim itemAlternative As VeltaLiaPrometheusPartListItem = item.Alternatives.FindByMfgPartNumber(strMfgPartNumber)
        If (itemAlternative IsNot Nothing) Then PartListDetailsLoad(itemAlternative, True)
    End Sub

    ''' <summary>
    ''' View PDF needs a non-empty submittal name, and Edit is blocked while an edit is already
    ''' open. Delete is allowed only for user-added parts.
    ''' </summary>
    Private Sub dgvPartList_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvPartList.SelectionChanged
        Dim boolEnablePdfSubmittal As Boolean = False
        Dim boolEnableEditPart As Boolean = False
        Dim boolEnableDeletePart As Boolean = False
        Dim listItem As VeltaLiaPrometheusPartListItem = PartListSelectedItem()

        If (listItem IsNot Nothing) Then
            boolEnablePdfSubmittal = (listItem.PdfSubmittal <> String.Empty)
            boolEnableEditPart = True
        End If

        btnPartListViewPdf.Enabled = boolEnablePdfSubmittal
        btnPartListEditPart.Enabled = (boolEnableEditPart AndAlso (PartListEditMode = False))
        btnPartListDeletePart.Enabled = ((listItem IsNot Nothing) AndAlso (listItem.PartSource = VeltaLiaPrometheusPartListItem.PartSourceTypes.UserAdded))
    End Sub

    ''' <summary>
    ''' Reads the submittal name from the grid row and resolves it under PdfPath through PdfView. An
    ''' empty result means no file was found, and the user is told the name that was searched for.
    ''' </summary>
    Private Sub btnPartListViewPdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPartListViewPdf.Click
        If (dgvPartList.SelectedRows.Count <= 0) Then Exit Sub
        Dim drRow As DataRow = CType(dgvPartList.SelectedRows(0).DataBoundItem, DataRowView).Row
        If (drRow Is Nothing) Then Exit Sub

        Dim strPdfInputFilename As String = SwDataRow.GetStringValue(drRow, "PdfSubmittal", "", "").Trim
        Dim pdfViewer As New PdfView(PdfPath)
        Dim strPdfFilename As String = pdfViewer.FindPdfFile(strPdfInputFilename)

        If (strPdfFilename = "") Then
            MessageBox.Show("Unable to locate PDF File '" & strPdfInputFilename & "'", VeltaLiaGlobals.Current.ApplicationTitle, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim strError As String = SwFile.ShowPdfFile(strPdfFilename)
        If (strError <> "") Then MessageBox.Show("Unable to show PDF File '" & strPdfFilename & "': " & strError, _
                                                 VeltaLiaGlobals.Current.ApplicationTitle, _
                                                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' PartListEditMode disables the Edit button on later selection changes until OK or Cancel
    ''' clears it. PartListEditPartClass tells the Browse button which finder dialog to open.
    ''' </summary>
    Private Sub btnPartListEditPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPartListEditPart.Click
        Dim listItem As VeltaLiaPrometheusPartListItem = PartListSelectedItem()
        If (listItem Is Nothing) Then Exit Sub

        PartListDetailsLoad(listItem, False)
        grpPartListPartDetails.Enabled = True
        btnPartListDetailsOK.Text = "Update"
        PartListEditPartClass = listItem.PartClass
        PartListEditMode = True
    End Sub

    ''' <summary>
    ''' Removes the item from PartsList, then rebuilds the grid so the row and totals disappear.
    ''' </summary>
    Private Sub btnPartListDeletePart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPartListDeletePart.Click
        Dim listItem As VeltaLiaPrometheusPartListItem = PartListSelectedItem()
        If (listItem Is Nothing) Then Exit Sub

        PartsList.Remove(listItem)
        UpdatePartListDataGridView()
    End Sub

    ''' <summary>
    ''' Clearing the grid selection matters here: btnPartListDetailsOK_Click treats "no selected
    ''' item" as the signal to create a new part. The class chosen in the dialog is stored for that
    ''' new part and for Browse.
    ''' </summary>
    Private Sub btnPartListAddCustomPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPartListAddCustomPart.Click
        Dim frmCustomPart As New frmCustomPartAdd
        If (frmCustomPart.ShowDialog() = DialogResult.Cancel) Then Return
        PartListEditPartClass = frmCustomPart.PartClass

        SwDataGridView.UnselectAllRows(dgvPartList)
        PartListDetailsClear(True, True)
        PartListDetailsEnable(True)
        btnPartListDetailsOK.Text = "Add Part"
        btnPartListDetailsBrowse.Enabled = True
        PartListEditMode = True
    End Sub

    ''' <summary>
    ''' Adding and updating share one path. With no selected row, a new user-added item of the class
    ''' chosen earlier is appended to PartsList, and the field copying below fills it.
    ''' </summary>
    Private Sub btnPartListDetailsOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPartListDetailsOK.Click
        Dim item As VeltaLiaPrometheusPartListItem = PartListSelectedItem()
        If (item Is Nothing) Then
            item = New VeltaLiaPrometheusPartListItem
            item.PartSource = VeltaLiaPrometheusPartListItem.PartSourceTypes.UserAdded
            item.PartClass = PartListEditPartClass
            PartsList.Add(item)
        End If

        If (cbxPartListMfgPartNumber.Visible = True) Then
            item.MfgPartNumber = cbxPartListMfgPartNumber.Text
        Else
            item.MfgPartNumber = txtPartListMfgPartNumber.Text
        End If
        item.BomTag = txtPartListBomTag.Text
        item.DescriptionShort = txtPartListDescriptionShort.Text
        ' Unparseable text falls back to a quantity of 1 and prices of 0. A vendor price of 0 is
        ' then replaced with list price × DiscountMultiplier when the grid is rebuilt.
        item.Qty = SwDouble.Parse(txtPartListQuantity.Text, 1)
        item.MfgListPrice = SwDouble.Parse(txtPartListMfgListPrice.Text, 0)
        item.VendorPrice = SwDouble.Parse(txtPartListVendorPrice.Text, 0)
        item.IsNotTypical = chkPartListIsNotTypical.Checked
        item.PdfSubmittal = txtPartListPdfSubmittal.Text
        item.ShowOnBom = chkPartListShowOnBom.Checked

        UpdatePartListDataGridView()
        PartListDetailsClear(True, True)
        PartListEditMode = False
    End Sub

    Private Sub btnPartListDetailsCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPartListDetailsCancel.Click
        PartListDetailsClear(True, True)
        PartListEditMode = False
    End Sub

    ''' <summary>
    ''' Picks the finder dialog by part class: the selected item's class, or the class chosen for a
    ''' new custom part. Each dialog is created and initialized against the parts database once,
    ''' then reused on later clicks.
    ''' </summary>
    Private Sub btnPartListDetailsBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPartListDetailsBrowse.Click
        Dim prtf As VeltaLiaPrometheusPartListItem.PartClassTypes

        If (PartListSelectedItem IsNot Nothing) Then
            prtf = PartListSelectedItem.PartClass
        Else
            prtf = PartListEditPartClass
        End If

        Dim boolInitializeDialog As Boolean, ffPrtFind As frmDsPartFind
        If (prtf = VeltaLiaPrometheusPartListItem.PartClassTypes.Valve) Then
            ' Valve
            If (ac Is Nothing) Then
                ac = New frmDsPartFindValve
                boolInitializeDialog = True
            End If
            ffPrtFind = ac
        Else
            ' Not valve
            If (aa Is Nothing) Then
                aa = New frmDsPartFindAny
                boolInitializeDialog = True
            End If
            ffPrtFind = aa
        End If
        ' The flag is set only when a dialog was just created, so later clicks skip this
        ' initialization.
        If (boolInitializeDialog = True) Then
            SwForm.HourglassOn(Me)
            Dim dsg As New DsGlobals(False)
            dsg.Application.PartsDatabasePath = PartsDatabaseFile
            dsg.Application.IniFile = IniFile
            ffPrtFind.Initialize(dsg)
            ffPrtFind.OkButtonVisible = True
            ffPrtFind.BrowsePartsOnly = False
            ffPrtFind.Icon = Me.Icon
            SwForm.HourglassOff(Me)
        End If


        ' Set fixed values
        Dim prtSel As VeltaLiaPrometheusPartListItem = PartListSelectedItem()
        If (prtSel IsNot Nothing) Then
            ' Each fixed property value may embed an expression between <% and %>. The expression
            ' is evaluated against the current symbol values and replaced by its string result, or
            ' by an empty string when the result is empty. The evaluation parameters are built
            ' only when the first expression is found.
            If ((prtSel.PartFindPropertyValues IsNot Nothing) AndAlso (prtSel.PartFindPropertyValues.Count > 0)) Then
                Dim propVals As New SwParameterCollection
                Dim ep As SwExpressionEvaluateParameters = Nothing
                For Each p As SwParameter In prtSel.PartFindPropertyValues
                    Dim strExpression As String = String.Empty
                    Dim strPropValue As String = p.ParameterValue.Trim
                    Dim svValue As SwVariant

                    If SwString.StrInsideDelimiters(strPropValue, "<%", "%>", False, strExpression) Then
                        If (ep Is Nothing) Then
                            ep = New SwExpressionEvaluateParameters
                            ep.SymbolTableVariantCollection = GetSymbolValues()
                        End If
                        svValue = SwExpression.Evaluate(strExpression, ep)
                        If (svValue.VariantType = SwVariantType.Empty) Then
                            strPropValue = String.Empty
                        Else
                            strPropValue = svValue.CastTo(SwVariantType.String, "", -1, -1).ValString
                        End If
                    End If

                    propVals.Add(New SwParameter(p.ParameterName, strPropValue))
                Next p
                ffPrtFind.FixedPropertyValues = propVals
            End If
        End If

        ' Select a part from the list.
        If (ffPrtFind.ShowDialog() = DialogResult.OK) Then
            ' The BOM tag typed in the panel is saved before the database row is loaded and
            ' restored afterwards. This keeps the user's tag next to the newly picked part.
            Dim drPart As DataRow = ffPrtFind.SelectedDataRow
            Dim strBomTag As String = txtPartListBomTag.Text
            PartListDetailsLoad(drPart)
            txtPartListBomTag.Text = strBomTag
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds this module's parts in the system node's part manager from the grid's table. The
    ''' parts added earlier under the "Prometheus" lock are deleted first, so repeated calls replace
    ''' rather than duplicate. Nothing happens if the grid has never been bound.
    ''' </summary>
    Private Sub CopyPartsToSystemContainer()
        Dim strError As String = String.Empty
        Dim dgvParts As System.Data.DataTable = DirectCast(dgvPartList.DataSource, System.Data.DataTable)
        If (dgvParts Is Nothing) Then Exit Sub

        Dim mgr As VeltaLiaPartManager = SystemNode.PartManager

        ' Delete all parts that were previously selected by Prometheus.
        mgr.DeleteLockedParts("Prometheus", False)

        ' Copy the current parts list into the system container.
        For Each drDetails As DataRow In dgvParts.Rows
            ' The part number, BOM tag, flags and quantity come from the grid. Manufacturer, list
            ' price, multiplier, description and PDFs come from the parts database when the number
            ' is found there. The grid's vendor prices are not carried over.
            Dim p As New Node.Parts.VeltaLiaPartNode
            p.PartNumber.Value = SwDataRow.GetStringValue(drDetails, "MfgPartNumber", "", "")
            p.BomTag.Value = SwDataRow.GetStringValue(drDetails, "BomTag", "", "")
            p.ShowOnBom.Value = SwDataRow.GetBooleanValue(drDetails, "ShowOnBOM")
            p.Quantity.Value = SwDataRow.GetDoubleValue(drDetails, "Qty", 0, 0)
            p.IsNotTypical.Value = SwDataRow.GetBooleanValue(drDetails, "IsNotTypical")

            Dim drPartsDatabase As DataRow = VeltaLiaDsPartsDbInterface.GetPartRecord(p.PartNumber.Value, strError)
            If (drPartsDatabase IsNot Nothing) Then
                p.ManufacturerID.Value = SwDataRow.GetStringValue(drPartsDatabase, "MfgID", "", "")
                p.ListPrice.Value = SwDataRow.GetDoubleValue(drPartsDatabase, "MfgListPrice", 0, 0)
                p.CostMultiplier.Value = SwDataRow.GetDoubleValue(drPartsDatabase, "VendorMultiplier", 0, 0)
                p.Description.Value = SwDataRow.GetStringValue(drPartsDatabase, "Description", "", "")
                p.PdfSubmittal.Value = SwDataRow.GetStringValue(drPartsDatabase, "PdfSubmittal", "", "")
                p.PdfInstall.Value = SwDataRow.GetStringValue(drPartsDatabase, "PdfInstall", "", "")
            End If
            p.SellPriceMultiplier.Value = 1
            ' Tags the part so the next call's DeleteLockedParts("Prometheus") removes it.
            p.LockedToModule.Value = "Prometheus"

            ' Get the labor factors from the database.
            Dim strPartClass As String = SwDataRow.GetStringValue(drPartsDatabase, "CategoryClass", "", "")
            VeltaLiaDsPartsDbInterface.GetLaborFactorsFromCategoryClass(p, strPartClass)

            ' Finally, add the part to the part manager.
            mgr.AddPart(p, False)
        Next drDetails

        ' Once all parts have been added, update the part manager's list box.
        mgr.UpdateList(False)
    End Sub

    ''' <summary>
    ''' Combines the checked sections into one MergedDocumentInclude flag set. The grid is then
    ''' refreshed so the part list section uses the current PartsList before the Word template is
    ''' merged.
    ''' </summary>
    Private Sub btnCreateSubmittal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateSubmittal.Click
        Me.Cursor = Cursors.WaitCursor


        Dim docinclude As VeltaLiaPrometheusDocument.MergedDocumentInclude

        ' Build the BitMask for all items to be included in the doc.
        If (chkSumbittalIncludePointList.Checked = True) Then docinclude = docinclude Or VeltaLiaPrometheusDocument.MergedDocumentInclude.PointList
        If (chkSumbittalIncludeSequence.Checked = True) Then docinclude = docinclude Or VeltaLiaPrometheusDocument.MergedDocumentInclude.SequenceOfOperations
        If (chkSumbittalIncludeSchematic.Checked = True) Then docinclude = docinclude Or VeltaLiaPrometheusDocument.MergedDocumentInclude.Schematic
        If (chkSubmittalIncludePartList.Checked = True) Then docinclude = docinclude Or VeltaLiaPrometheusDocument.MergedDocumentInclude.PartList
        If (chkSubmittalIncludeImage.Checked = True) Then docinclude = docinclude Or VeltaLiaPrometheusDocument.MergedDocumentInclude.Image

        ' Make sure the parts list is reflected into the data set.
        UpdatePartListDataGridView()
        Dim strError As String = String.Empty
        Dim TempletePath As String = ResourcesPath & "Report Template.doc"
        Dim t As Microsoft.Office.Interop.Word.Document = VeltaLiaPrometheusDocument.GenerateMergedDocument(Me, TempletePath, docinclude, True, strError)

        Me.Cursor = Cursors.Default
        If (strError <> String.Empty) Then MessageBox.Show(strError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Builds the point list worksheet and saves its workbook as "Point List.xls" in the system
    ''' node's managed files, in the classic Excel workbook format. The error path jumps to GoodBye
    ''' so the wait cursor is always reset.
    ''' </summary>
    Private Sub btnCreatePointList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreatePointList.Click
        Me.Cursor = Cursors.WaitCursor

        Dim strError As String = String.Empty
        Dim ws As Microsoft.Office.Interop.Excel.Worksheet = VeltaLiaPrometheusSpreadsheet.GeneratePointListSpreadsheet(Me, True, strError)
        If (strError <> String.Empty) Then GoTo GoodBye
        If (ws IsNot Nothing) Then
            Dim wb As Microsoft.Office.Interop.Excel.Workbook = SwExcel.Worksheet.GetWorksheetParent(ws)
            Dim sPointListFile As String = SystemNode.FileManager.GetNodeManagedFile("Point List.xls", True)
            SwExcel.Workbook.SaveAs(wb, sPointListFile, True, Microsoft.Office.Interop.Excel.XlFileFormat.xlWorkbookNormal)
        End If

GoodBye:
        Me.Cursor = Cursors.Default
        If (strError <> String.Empty) Then MessageBox.Show(strError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

End Class
End Namespace
