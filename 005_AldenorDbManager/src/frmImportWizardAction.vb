' Edits one import action belonging to the wizard set that opened it. It loads the action's name,
' source file, table or SQL query and field mappings into the controls, and lists the worksheets
' of an Excel file or the tables of an Access file. It can also run a test query and copy source
' column names into field values. Initialize must run before the form is shown, because almost
' every handler reads ImportWizardSetForm and Action. Each field row's Tag holds its
' ImportWizardActionField, and the OK button writes the row state back into it. OK and Cancel both
' save the dialog settings, close any property value windows opened from here, and hide the form
' rather than dispose it.
Imports System.Data.OleDb
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Public Class frmImportWizardAction

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Owning set form. It supplies the wizard (INI settings, QLib, application title), the list of
    ''' database files and the wizard XML path behind FolderPath. Initialize assigns it.
    ''' </summary>
    Private mvarImportWizardForm As frmImportWizardSet
    Public Property ImportWizardSetForm() As frmImportWizardSet
        Get
            ImportWizardSetForm = mvarImportWizardForm
        End Get
        Set(ByVal value As frmImportWizardSet)
            mvarImportWizardForm = value
        End Set
    End Property
    ''' <summary>
    ''' Action being edited. The controls are copied into it only by btnOK_Click, but Initialize has
    ''' already replaced its Fields collection.
    ''' </summary>
    Private mvarAction As ImportWizardAction
    Public Property Action() As ImportWizardAction
        Get
            Action = mvarAction
        End Get
        Set(ByVal Value As ImportWizardAction)
            mvarAction = Value
        End Set
    End Property
    ''' <summary>
    ''' Bold font applied to update key rows, created in Initialize.
    ''' </summary>
    Private mfontBoldSubItem As Font
    ''' <summary>
    ''' Every property value window opened by btnShowPropertyValueList_Click, kept so that
    ''' OnFormClose can close them all together.
    ''' </summary>
    Private listPropertyValueDisplayForms As New List(Of frmQLibPropertyValueList)

    Public Property QueryType() As ImportWizardQueryType
        Get
            ' Derived purely from the radio buttons, and None when neither is checked.
            If optQueryTypeTable.Checked Then
                QueryType = ImportWizardQueryType.Table
            ElseIf optQueryTypeSql.Checked Then
                QueryType = ImportWizardQueryType.SqlQuery
            Else
                QueryType = ImportWizardQueryType.None
            End If
        End Get
        Set(ByVal Value As ImportWizardQueryType)
            Select Case Value 'case value insures all values are set, as enum returns ordinal and not bit mask
                ' None changes nothing, so whichever radio button was already checked stays
                ' checked.
                Case ImportWizardQueryType.None
                Case ImportWizardQueryType.Table : optQueryTypeTable.Checked = True
                Case ImportWizardQueryType.SqlQuery : optQueryTypeSql.Checked = True
            End Select
        End Set
    End Property

    Private ReadOnly Property FolderPath() As String
        Get
            ' Database file names from the list are appended directly to this folder, so they are
            ' treated as relative to the wizard XML file's location.
            Return SwFile.FileSpecPath(ImportWizardSetForm.WizardXmlFile, True)
        End Get
    End Property

    Public Overridable Sub Initialize(ByVal frmImportWizard As frmImportWizardSet, ByVal action As ImportWizardAction)
        ImportWizardSetForm = frmImportWizard
        Me.Icon = frmImportWizard.Icon
        Me.Action = action
        Me.txtActionName.Text = action.ActionName
        Me.txtActionType.Text = ImportWizard.ActionTypeToString(action.ActionType)
        ' Dialog settings are restored from the INI before the controls are filled with the
        ' action's own values.
        ImportWizardSetForm.ImportWizard.LoadDialogParametersFromIni(Me)

        'Make sure all fields are available
        Dim sourceFieldList As ImportWizardActionFieldCollection = ImportWizard.GetFieldList(action.ActionType, action.DatabaseClass)
        ' After merging, the full field list for the action type and database class becomes the
        ' action's list, so the list view below shows that complete set.
        ImportWizard.MergeFieldLists(sourceFieldList, action.Fields)
        action.Fields = sourceFieldList

        Dim fileName As String
        ' The file choices come from the set form's list box, so only files already added to the
        ' set can be picked.
        For Each fileName In frmImportWizard.lbxDatabaseFiles.Items
            Me.cbxDatabaseFile.Items.Add(fileName)
        Next
        If Not action Is Nothing Then
            ' The table name is applied only when the saved file is found in the combo. It is set
            ' after the file, because a file selection change clears cbxTableName.
            If SwComboBox.SetText(Me.cbxDatabaseFile, action.FileName) Then
                If action.TableName <> "" Then Me.cbxTableName.Text = action.TableName
            End If
        End If
        ' Setting QueryType checks a radio button, which raises CheckedChanged and so enables
        ' either the table combo or the SQL box.
        Me.QueryType = action.QueryType
        Me.txtSqlQuery.Text = action.SqlQuery

        Dim qlib As QLibrary = ImportWizardSetForm.ImportWizard.QLib
        mfontBoldSubItem = New Font(Me.lvxFields.Font, FontStyle.Bold)
        ' For update and delete actions, key fields start checked and their whole row is shown in
        ' bold.
        Dim isUpdateOrDeleteAction As Boolean = ImportWizard.ActionTypeIsUpdateOrDeleteAction(action.ActionType)
        For Each field As ImportWizardActionField In action.Fields
            ' Properties are looked up by full name, class then field, for example "Door" and
            ' "Width" give "Door.Width". Fields with no matching property get a blank description
            ' and data type.
            Dim qlProp As QLibProperty = qlib.GetPropertyByFullName(Action.DatabaseClass + "." + field.FieldName)
            Dim sDescription As String
            Dim sDataType As String
            If Not qlProp Is Nothing Then
                sDescription = qlProp.Caption
                sDataType = qlProp.DataTypeForDisplay(field.ImportEnumAs)
            Else
                sDescription = ""
                sDataType = ""
            End If
            Dim Item As New ImportFieldListViewItem(field.FieldName, sDescription, sDataType, field.Value, field.IsIncluded, qlProp, field.ImportEnumAs)
            ' Without this, the per-sub-item font and background colours set elsewhere in this
            ' form would be ignored.
            Item.UseItemStyleForSubItems = False
            If isUpdateOrDeleteAction Then
                If field.IsUpdateKey Then
                    Item.Checked = True
                    For Each subItem As ListViewItem.ListViewSubItem In Item.SubItems
                        subItem.Font = mfontBoldSubItem
                    Next
                End If
            End If
            ' The Tag links the row back to the field object that btnOK_Click updates.
            Item.Tag = field
            Me.lvxFields.Items.Add(Item)
        Next
    End Sub

    Private Sub OnFormClose()
        ' Shared by OK and Cancel so that settings are saved and child windows closed on both
        ' paths.
        ImportWizardSetForm.ImportWizard.SaveDialogParametersToIni(Me)
        For Each form As frmQLibPropertyValueList In listPropertyValueDisplayForms
            form.Close()
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Action.ActionName = Me.txtActionName.Text
        Me.Action.FileName = Me.cbxDatabaseFile.Text
        Me.Action.TableName = Me.cbxTableName.Text
        Me.Action.SqlQuery = Me.txtSqlQuery.Text
        Me.Action.QueryType = Me.QueryType

        ' Writes each row back into its field: the check state becomes IsIncluded and sub-item 4,
        ' the editable value column, becomes Value.
        For Each item As ImportFieldListViewItem In Me.lvxFields.Items
            Dim field As ImportWizardActionField = DirectCast(item.Tag, ImportWizardActionField)
            field.IsIncluded = item.Checked
            field.Value = item.SubItems(4).Text
            ' The enum mode is taken from the item, where UpdateEnumAsIntegerInItem stored the
            ' radio button choice.
            field.ImportEnumAs = item.ImportEnumAs
        Next

        OnFormClose()
        ' Hidden rather than closed, so the instance stays usable by its owner.
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Nothing is copied back into Action here, so the control edits are discarded.
        OnFormClose()
        Me.Hide()
    End Sub

    Private Sub txtActionName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtActionName.TextChanged
        ' An action must have a name before it can be accepted.
        Me.btnOK.Enabled = (Me.txtActionName.Text.Length > 0)
    End Sub

    Private Sub cbxDatabaseFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxDatabaseFile.SelectedIndexChanged
        'fires if user clicks drop down, picks a database, but the current database file name is the same as the previously selected
        Dim errMsg As String = String.Empty
        Cursor = Cursors.WaitCursor
        ' DoEvents lets the wait cursor and cleared combo repaint before the slow file access.
        Application.DoEvents()
        Dim dbFileName As String = Me.cbxDatabaseFile.Text
        Me.cbxTableName.Text = ""
        Me.cbxTableName.Items.Clear()
        ' The extension is lower-cased, so "Parts.XLS" matches "xls". Other extensions fill
        ' nothing, but they still enable the open button.
        Select Case SwFile.FileSpecFileExt(dbFileName).ToLower
            Case "xls"
                optQueryTypeTable.Text = "Entire Worksheet"
                Dim wb As Microsoft.Office.Interop.Excel.Workbook = SwExcel.Application.OpenWorkbook(FolderPath & dbFileName, True, errMsg)
                ' On failure, execution jumps past enabling the open button, leaving its state
                ' unchanged.
                If wb Is Nothing Then GoTo UpdateButtons
                Dim ws As Microsoft.Office.Interop.Excel.Worksheet
                For Each ws In wb.Worksheets
                    Me.cbxTableName.Items.Add(ws.Name)
                Next
                ' Quits the Excel instance used for reading and then cleans up leftover instances,
                ' so no Excel process stays running.
                wb.Application.Quit()
                SwExcel.Application.KillAllDeadInstances()
            Case "mdb"
                optQueryTypeTable.Text = "Table or Query"
                Dim db As New SwDbConnection(FolderPath & dbFileName)
                Dim cmd As SwDbCommand = db.Open(errMsg)
                If cmd Is Nothing Then GoTo UpdateButtons
                ' Rows are ordered by Type and then by Name, so entries of one type appear
                ' together in the combo.
                Dim sql As String = "SELECT Name FROM MSysObjects WHERE (Type = 1 AND Flags = 0) OR Type = 5 ORDER BY Type, Name"
                Dim dt As DataTable = cmd.ExecuteDataTable(sql, "TableNames", errMsg)
                ' The connection is closed before the rows are read, because the results are
                ' already in the DataTable.
                db.Close()
                If Not dt Is Nothing Then
                    'table info returns all table names, even tables with a zero length name
                    Dim dr As DataRow
                    For Each dr In dt.Rows
                        ' A null name is read as an empty string instead of failing.
                        Me.cbxTableName.Items.Add(SwDataRow.GetStringValue(dr, "Name", "", ""))
                    Next
                End If
        End Select
        Me.btnOpenDatabaseFile.Enabled = True
UpdateButtons:
        ' Runs on both the success path and the failure path, so the test button always reflects
        ' the new state.
        EnableDisableTestQueryButton()
        Cursor = Cursors.Default
        Application.DoEvents()
    End Sub

    Private Sub btnOpenDatabaseFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenDatabaseFile.Click
        Dim docPath As String = Me.FolderPath + Me.cbxDatabaseFile.Text
        ' Opens the file with whatever program the shell associates with its extension.
        Process.Start(docPath)
    End Sub

    Private Sub OnQueryTypeChanged()
        ' The table combo and the SQL box are enabled oppositely, matching the selected query
        ' type.
        Me.cbxTableName.Enabled = Me.optQueryTypeTable.Checked
        Me.txtSqlQuery.Enabled = Me.optQueryTypeSql.Checked
        EnableDisableTestQueryButton()
    End Sub
    Private Sub optQueryTypeTable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optQueryTypeTable.CheckedChanged
        OnQueryTypeChanged()
    End Sub

    Private Sub optQueryTypeSql_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optQueryTypeSql.CheckedChanged
        OnQueryTypeChanged()
    End Sub

    Private Sub UpdateSqlQueryFromTableName()
        'need an Excel sheet name with a $ appended at the end, enclosed in single brackets
        'Microsoft Query would run:   SELECT * FROM [Sheet1$]
        Me.txtSqlQuery.Text = "SELECT * FROM [" + Me.cbxTableName.Text + _
            SwString.IIf(SwFile.FileSpecFileExt(Me.cbxDatabaseFile.Text).ToLower = "xls", "$", "") + "]"
    End Sub

    Private Sub cbxTableName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxTableName.SelectedIndexChanged
        UpdateSqlQueryFromTableName()
        EnableDisableTestQueryButton()
    End Sub

    Private Sub cbxTableName_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxTableName.Leave
        ' Leaving the combo also rebuilds the query, so a table name typed by hand updates the SQL
        ' just as a picked one does.
        UpdateSqlQueryFromTableName()
        EnableDisableTestQueryButton()
    End Sub

    Private Sub txtSqlQuery_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSqlQuery.TextChanged
        EnableDisableTestQueryButton()
    End Sub

    Private Sub EnableDisableTestQueryButton()
        Dim enabled As Boolean
        ' A file must be picked from the list (SelectedIndex is -1 for typed text), and the table
        ' name or SQL must be non-blank, depending on the query type.
        If Me.cbxDatabaseFile.SelectedIndex >= 0 Then
            If Me.QueryType = ImportWizardQueryType.Table Then
                enabled = (Me.cbxTableName.Text.Trim <> "")
            Else
                enabled = (Me.txtSqlQuery.Text.Trim <> "")
            End If
        Else
            enabled = False
        End If
        Me.btnTestQuery.Enabled = enabled
    End Sub

    Private Sub btnTestQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestQuery.Click
        Dim errMsg As String = String.Empty
        Dim dt As DataTable = Nothing
        Me.lvSourceFields.Items.Clear()
        Me.btnCopySourceFieldToValue.Enabled = False
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        Dim dbFile As String = Me.cbxDatabaseFile.Text
        ' The same connection class opens both Excel and Access files.
        Dim db As New SwDbConnection(FolderPath + dbFile)
        Dim cmd As SwDbCommand = db.Open(errMsg)
        If Not cmd Is Nothing Then
            Dim sql As String
            If Me.QueryType = ImportWizardQueryType.Table Then
                ' Built the same way as UpdateSqlQueryFromTableName, so table mode runs the
                ' generated query even if the SQL box was edited.
                sql = "SELECT * FROM [" & Me.cbxTableName.Text & _
                SwString.IIf(SwFile.FileSpecFileExt(Me.cbxDatabaseFile.Text).ToLower = "xls", "$", "") & "]"
            Else
                sql = Me.txtSqlQuery.Text
            End If
            dt = cmd.ExecuteDataTable(sql, "Test", errMsg)
            db.Close()
            If Not dt Is Nothing Then
                Me.lblQueryResults.Text = dt.Rows.Count.ToString + " Records"
                'Add the column names to the source list view
                Dim dc As DataColumn
                For Each dc In dt.Columns
                    ' Column names are wrapped in brackets, for example "Part No" becomes "[Part
                    ' No]". This is the text that btnCopySourceFieldToValue_Click copies into a
                    ' field value.
                    Dim lvi As New ListViewItem("[" + dc.ColumnName + "]")
                    Me.lvSourceFields.Items.Add(lvi)
                Next
            End If
        End If
        Cursor = Cursors.Default
        ' The source list was cleared above, so the copy button is re-evaluated against the new
        ' results.
        EnableDisableCopySourceFieldToValueButton()

        'Display contents of query
        If errMsg <> "" Then
            Me.lblQueryResults.Text = "Query Error"
            MessageBox.Show("There was an error running the query: " & errMsg, _
                ImportWizardSetForm.ImportWizard.ApplicationTitle, _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Dim init As Boolean = False
            ' Above 100 rows the user is asked before the viewer opens; exactly 100 rows open
            ' without asking.
            If dt.Rows.Count > 100 Then
                If MessageBox.Show("There are " + dt.Rows.Count.ToString + _
                    " records in the query.  Would you like to display them?", _
                    "Designer Suite 2005", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    init = True
                End If
            Else
                init = True
            End If
            If init Then
                Cursor = Cursors.WaitCursor
                Application.DoEvents()
                Dim form As New frmDataTableView
                form.Initialize(dt, "Query Results", Me.Icon, True, 30)
                Cursor = Cursors.Default
                form.Show()
            End If
        End If
    End Sub

#Region " Import Fields List View "
    Private Function lvxFields_SelectedItem() As ImportFieldListViewItem
        ' Returns the first selected row, or Nothing when no row is selected.
        If Me.lvxFields.SelectedItems.Count > 0 Then
            Return DirectCast(Me.lvxFields.SelectedItems(0), ImportFieldListViewItem)
        End If
        Return Nothing
    End Function
    Private Sub lvxFields_SubItemClicked(ByVal sender As Object, ByVal e As Aldenor.Windows.Forms.Controls.ListViewEx.SubItemEventArgs) Handles lvxFields.SubItemClicked
        ' Only sub-item 4, the value column, can be edited in place, using the shared text box.
        If e.SubItem = 4 Then lvxFields.StartEditing(Me.txtFieldsListViewEditField, e.Item, e.SubItem)
    End Sub

    Private Sub lvxFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvxFields.SelectedIndexChanged
        EnableDisableCopySourceFieldToValueButton()
        EnableDisableOtherFieldProperties()
    End Sub

    Private Sub lvxFields_ItemCheck(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvxFields.ItemCheck
        ' Key fields of update or delete actions cannot be unchecked. Resetting NewValue cancels
        ' the change after the warning.
        If ImportWizard.ActionTypeIsUpdateOrDeleteAction(Me.Action.ActionType) Then
            Dim field As ImportWizardActionField = DirectCast(Me.lvxFields.Items(e.Index).Tag, ImportWizardActionField)
            If field.IsUpdateKey Then
                If e.NewValue = CheckState.Unchecked Then
                    MessageBox.Show("This is a Key Field for the Update and must be included.", _
                        ImportWizardSetForm.ImportWizard.ApplicationTitle, _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    e.NewValue = CheckState.Checked
                End If
            End If
        End If
    End Sub

    Private lviLastHighlighted As ListViewItem 'needed to track which subitems where highlighted so their
    'backcolor can be set to white when the text box loses the focus.
    Private Sub lvxFields_LostFocus(sender As Object, e As System.EventArgs) Handles lvxFields.LostFocus
        ' When focus leaves both the list and its edit box, sub-items 1 to 4 of the selected row
        ' take the form's background colour. Sub-item 0 keeps the list's own selection look.
        If Me.lvxFields.SelectedItems.Count > 0 AndAlso Not Me.txtFieldsListViewEditField.Focused Then
            lviLastHighlighted = Me.lvxFields.SelectedItems(0)
            For i As Integer = 1 To 4
                Me.lviLastHighlighted.SubItems(i).BackColor = Me.BackColor
            Next
        End If
    End Sub

    Private Sub txtFieldsListViewEditField_LostFocus(sender As Object, e As System.EventArgs) Handles txtFieldsListViewEditField.LostFocus
        ' Treats the edit box losing focus to something outside the list the same as the list
        ' losing focus.
        If Not Me.lvxFields.Focused Then
            lvxFields_LostFocus(sender, e)
        End If
    End Sub

    Private Sub lvxFields_GotFocus(sender As Object, e As System.EventArgs) Handles lvxFields.GotFocus
        ' Restores the row coloured in lvxFields_LostFocus to white, then forgets it so that the
        ' restore happens only once.
        If Not lviLastHighlighted Is Nothing Then
            For i As Integer = 1 To 4
                Me.lviLastHighlighted.SubItems(i).BackColor = Color.White
            Next
            lviLastHighlighted = Nothing
        End If
    End Sub
#End Region

#Region " Source Fields List View "
    Private Sub lvSourceFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSourceFields.SelectedIndexChanged
        EnableDisableCopySourceFieldToValueButton()
    End Sub
    Private Sub EnableDisableCopySourceFieldToValueButton()
        Dim enabled As Boolean
        ' Copying needs both a source column and a target field row to be selected.
        If Me.lvSourceFields.SelectedIndices.Count > 0 AndAlso _
                Me.lvxFields.SelectedIndices.Count > 0 Then
            enabled = True
        Else
            enabled = False
        End If
        Me.btnCopySourceFieldToValue.Enabled = enabled
    End Sub
    Private Sub btnCopySourceFieldToValue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopySourceFieldToValue.Click
        Dim newValue As String = Me.lvSourceFields.SelectedItems(0).Text
        ' Only the list cell changes; btnOK_Click later copies it into the field's Value.
        Me.lvxFields.SelectedItems(0).SubItems(4).Text = newValue
    End Sub
#End Region

    Public Function ImportFieldListSelectedItemIsEnum() As Boolean
        Dim currentItem As ImportFieldListViewItem = lvxFields_SelectedItem()
        ' True only when a row is selected, that row has a property, and the property is an
        ' enumeration.
        If Not currentItem Is Nothing AndAlso Not currentItem.qlProp Is Nothing AndAlso currentItem.qlProp.IsEnum Then Return True
        Return False
    End Function

    Private Sub EnableDisableOtherFieldProperties()
        'now, enumerated properties are listed as list instead of integer
        'this conversion occures again in the datatypefordisplay method
        'this conversion will be made permanent so that enumerations of
        ' type string will still be enumerations and integer enumerations will be saved as 
        ' enumerations of type integer.
        ' this is necessary to insure that import actions will import enumerations correctly
        ' as enumerations can be returned as strings, intergers or as enumeration of type integer
        ' say someone tries to store this as nvarchar, then there must have been a correct
        ' translation of ordinal value as integer to string value for the enumerated value
        'by storing whether to import as text or integer, the field list value will contain the 
        'correct value, and while the database command will return the text value, the
        'command parameter value can be set based on the setting
        If ImportFieldListSelectedItemIsEnum() Then
            Me.grpOtherFieldProperties.Visible = True
            Dim item As ImportFieldListViewItem = lvxFields_SelectedItem()
            ' Any value other than "String", including an empty one, selects the integer option.
            ' Checking a radio button raises CheckedChanged, which writes the choice straight back
            ' into the item.
            If item.ImportEnumAs = "String" Then
                optEnumAsText.Checked = True
            Else
                optEnumAsInteger.Checked = True
            End If
        Else
            Me.grpOtherFieldProperties.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Stores the enum mode and a matching data type label on the selected item. Switching options
    ''' fires both handlers, but each one reads the current radio state, so the result is the same.
    ''' </summary>
    Private Sub UpdateEnumAsIntegerInItem()
        Dim currentItem As ImportFieldListViewItem = lvxFields_SelectedItem()
        If Not currentItem Is Nothing Then
            If optEnumAsText.Checked Then
                currentItem.ImportEnumAs = "String"
                currentItem.DataType = "List (As String)"
            Else
                currentItem.ImportEnumAs = "Integer"
                currentItem.DataType = "List (As Integer)"
            End If
        End If
    End Sub
    Private Sub optEnumAsInteger_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optEnumAsInteger.CheckedChanged
        UpdateEnumAsIntegerInItem()
    End Sub
    Private Sub optEnumAsText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optEnumAsText.CheckedChanged
        UpdateEnumAsIntegerInItem()
    End Sub
    Private Sub btnShowPropertyValueList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowPropertyValueList.Click
        Dim currentItem As ImportFieldListViewItem = lvxFields_SelectedItem()
        If Not currentItem Is Nothing Then
            Dim qlProp As QLibProperty = currentItem.qlProp
            If Not qlProp Is Nothing Then
                ' A separate, non-modal window opens on every click. Each one is tracked so that
                ' OnFormClose can close it.
                Dim frm As New frmQLibPropertyValueList
                frm.LoadPropertyValues(qlProp)
                frm.Show()
                listPropertyValueDisplayForms.Add(frm)
            End If
        End If
    End Sub

End Class
