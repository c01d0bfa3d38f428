' Edits an import wizard set that is stored as an XML file, and turns it into an import script
' that runs against an output database. Initialize must be called first. It stores the owning
' wizard, restores the dialog layout and records the XML path. It then loads the Properties and
' Actions elements into the controls and lists the .xls and .mdb files in the same folder. Each
' list view item carries its ImportWizardAction in Tag, so checking, editing and deleting act on
' the objects in the shared Actions collection. OK rebuilds Actions in list order and rewrites the
' XML. Run builds a script document, saves it as ImportScript.xml beside the set file and hands it
' to ImportScript.ExecuteScript.
Imports System.ComponentModel

Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Xml

''' <summary>
''' Several handlers use ImportWizard and Actions without a null check, so Initialize has to run
''' before the user can interact with the form.
''' </summary>
Public Class frmImportWizardSet
    Inherits System.Windows.Forms.Form

#Region " Class Constants "

#End Region

#Region " Class Member Variables "
    ''' <summary>
    ''' Owning wizard: it supplies the icon, the title for message boxes, ini persistence of the
    ''' dialog layout, action type display names, and the ImportWizardForm that prepares the
    ''' destination database.
    ''' </summary>
    Private mvarImportWizard As ImportWizard
    ''' <summary>
    ''' The list view item Tags point at the objects in this collection, so changes made through the
    ''' action dialogs land here in place. It is assigned when an Actions element is loaded and
    ''' again when OK is pressed.
    ''' </summary>
    Private mvarActions As ImportWizardActionCollection
    ''' <summary>
    ''' Full path of the set XML file. FolderPath, the database file list and the generated
    ''' ImportScript.xml are all derived from its folder.
    ''' </summary>
    Private mvarWizardXmlFile As String
    ''' <summary>
    ''' Set by edits to the text boxes and by adding, editing or deleting actions. Cleared after a
    ''' load or save. Read only by the Cancel prompt.
    ''' </summary>
    Private mvarIsDirty As Boolean

    ''' <summary>
    ''' Created in the Load handler around the priority text box with the number-only validation
    ''' type. Keeping it in a field ties its lifetime to the form's.
    ''' </summary>
    Private swtxtDatabasePriorityWrapper As SwTextboxWrapper
#End Region

#Region " Class Constructor and Destructor "
    ''' <summary>
    ''' Does nothing beyond the designer setup; Initialize performs the real loading.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Public Class Properties "
    Public Property ImportWizard() As ImportWizard
        Get
            Return mvarImportWizard
        End Get
        Set(ByVal Value As ImportWizard)
            mvarImportWizard = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter only swaps the collection reference. The list view is not refreshed, so callers
    ''' that replace Actions call PopulateActionsListView themselves.
    ''' </summary>
    Public Property Actions() As ImportWizardActionCollection
        Get
            Return mvarActions
        End Get
        Set(ByVal Value As ImportWizardActionCollection)
            mvarActions = Value

        End Set
    End Property

    Public Property WizardXmlFile() As String
        Get
            Return mvarWizardXmlFile
        End Get
        Set(ByVal Value As String)
            mvarWizardXmlFile = Value
        End Set
    End Property

    Public Overridable Property IsDirty() As Boolean
        Get
            Return mvarIsDirty
        End Get
        Set(ByVal Value As Boolean)
            mvarIsDirty = Value
        End Set
    End Property

    ''' <summary>
    ''' Callers append a bare file name directly to this value, as in FolderPath &amp;
    ''' "ImportScript.xml", so the result is expected to end with a path separator.
    ''' </summary>
    Private ReadOnly Property FolderPath() As String
        Get
            Return SwFile.FileSpecPath(WizardXmlFile, True)
        End Get
    End Property

    ''' <summary>
    ''' Read live from the text box, so every generated query and message uses whatever name is
    ''' currently typed, even if it has not been saved.
    ''' </summary>
    Public ReadOnly Property DatabaseName() As String
        Get
            Return txtDatabaseName.Text
        End Get
    End Property

#End Region

#Region " Class Methods "

    ''' <summary>
    ''' Runs when the form is first shown, which in normal use comes after Initialize has filled the
    ''' controls.
    ''' </summary>
    Private Sub frmImportWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The wrapper must exist before the user types in the priority box. Both the saved XML and
        ' the generated INSERT read that box as a number.
        swtxtDatabasePriorityWrapper = New SwTextboxWrapper(txtDatabasePriority.TextBox, SwTextboxWrapper.SwTextboxValidationType.aswvtNumberOnly, -1)

        ' Move Up and Down action buttons use the Wingdings font to display alternate characters
        btnMoveActionUp.Text = Chr(233)
        btnMoveActionDown.Text = Chr(234)
    End Sub

    ' Returns an empty string on success, error message if unable to load 
    Public Function Initialize(ByVal wizard As ImportWizard, ByVal strWizardXmlFile As String) As String
        ' The order of steps matters. ImportWizard must be set before the ini load, and before
        ' LoadWizardXmlFile, because PopulateActionsListView calls
        ' ImportWizard.ActionTypeToString. WizardXmlFile must be set before txtFolderPath is
        ' filled, because FolderPath reads it.
        Me.Icon = wizard.ApplicationIcon

        Me.ImportWizard = wizard
        Me.ImportWizard.LoadDialogParametersFromIni(Me)

        ' Wires the up and down buttons to reorder lvActions. That order matters because
        ' btnOK_Click saves the actions in list view order.
        SwListView.MoveItemUpDownSetup(lvActions, btnMoveActionUp, btnMoveActionDown, False, Nothing)

        Me.WizardXmlFile = strWizardXmlFile
        ' The fitted text is for display only. Every real file path is built from the FolderPath
        ' property, not from this text box.
        txtFolderPath.Text = SwFile.FileSpecFitControlWidth(FolderPath, txtFolderPath.TextBox, "", -1)

        ' An empty string means the set loaded. Otherwise the caller receives a message naming the
        ' file.
        Return LoadWizardXmlFile(strWizardXmlFile)
    End Function

    Private Sub frmImportWizardSet_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' Pairs with the LoadDialogParametersFromIni call in Initialize so the next open restores
        ' this layout.
        ImportWizard.SaveDialogParametersToIni(Me)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Rebuilding from the list view, rather than keeping Actions as it was, picks up any
        ' reordering done with the move buttons. The Tags are the same action objects, so edits
        ' and check states carry over.
        Dim newActions As New ImportWizardActionCollection

        For Each lvItem As ListViewItem In lvActions.Items
            newActions.Add(DirectCast(lvItem.Tag, ImportWizardAction))
        Next lvItem

        Actions = newActions
        ' If the write fails, the message is shown and the form stays open with DialogResult
        ' untouched, so the user can retry or cancel.
        Dim strError As String = SaveWizardXmlFile(WizardXmlFile)
        If strError <> String.Empty Then
            MessageBox.Show(strError, ImportWizard.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        DialogResult = DialogResult.OK
        Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The discard prompt appears only when IsDirty is set. Answering Cancel keeps the dialog
        ' open.
        If IsDirty Then
            If MessageBox.Show("Close this form and discard any changes that you made?", ImportWizard.ApplicationTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
                Exit Sub
            End If
        End If
        ' The XML file is not rewritten on this path, so the file on disk keeps its previous
        ' contents.
        DialogResult = DialogResult.Cancel
    End Sub
    ' Returns empty string on success, error message on failure
    Private Function LoadWizardXmlFile(ByVal strWizardXmlFile As String) As String
        Dim strError As String = String.Empty
        Dim XmlReader As New SwXmlReader
        Dim xmlDoc As System.Xml.XmlDocument = XmlReader.LoadAndValidate(strWizardXmlFile, "SwImportWizard.xsd", System.Reflection.Assembly.GetCallingAssembly(), strError)

        ' On a load or validation failure, no control is touched and the returned message has the
        ' form "Unable to load '<path>': <error>".
        If strError <> "" Then
            LoadWizardXmlFile = "Unable to load '" & strWizardXmlFile & "': " & strError
            Exit Function
        End If

        With xmlDoc.DocumentElement
            ' Both the Properties and Actions elements are optional. When one is missing, the
            ' controls it would fill keep their current contents.
            Dim xmlProps As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlDoc.DocumentElement, "Properties", False)

            If xmlProps IsNot Nothing Then
                txtDatabaseName.Text = SwXml.GetAttributeString(xmlProps, "DatabaseName", "")
                ' A missing DatabasePriority attribute shows as "0". Setting the text boxes raises
                ' TextChanged and sets IsDirty, which is why IsDirty is cleared again after
                ' loading.
                txtDatabasePriority.Text = SwXml.GetAttributeInteger(xmlProps, "DatabasePriority", 0).ToString()
            End If

            Dim xmlActions As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlDoc.DocumentElement, "Actions", False)
            If xmlActions IsNot Nothing Then
                ' LoadFromXml can report a problem through strError while still returning a
                ' collection. The list is filled either way, and the message is returned to the
                ' caller at the end.
                Me.Actions = ImportWizardActionCollection.LoadFromXml(xmlActions, strError)
                PopulateActionsListView()
            End If

            ' Lists the database files in the folder of the file just loaded. Those names later
            ' become the databases section of the generated script.
            PopulateDatabaseFilesList(SwFile.FileSpecPath(strWizardXmlFile, True))
            IsDirty = False

            ' Can be non-empty even though the controls were populated, when the action parsing
            ' reported an error.
            Return strError
        End With
    End Function

    ' Returns empty string on success, error message on failure
    Private Function SaveWizardXmlFile(ByVal strWizardXmlFile As String) As String
        ' Builds the document as text. Only the database name is passed through SwString.StrXml;
        ' the priority is written as typed, relying on the number-only wrapper.
        Dim strbuild As New System.Text.StringBuilder

        ' Uses the same namespace as the schema that LoadWizardXmlFile validates against, so the
        ' saved file can be loaded again.
        strbuild.Append("<ImportWizard xmlns=""SwImportWizard.xsd"">" & vbCrLf)
        strbuild.Append("    <Properties DatabaseName=""" & SwString.StrXml(txtDatabaseName.Text) & """ DatabasePriority=""" & txtDatabasePriority.Text & """ />" & vbCrLf)
        strbuild.Append(Actions.ToXmlString("Actions", 1))
        strbuild.Append("</ImportWizard >" & vbCrLf)

        ' FileWriteAll's result becomes this function's result: an empty string on success,
        ' otherwise an error message.
        SaveWizardXmlFile = SwFile.FileWriteAll(strWizardXmlFile, strbuild.ToString)
        IsDirty = False
    End Function

    ''' <summary>
    ''' Clears and refills the list from Actions, then refreshes the button states. Always returns
    ''' an empty string.
    ''' </summary>
    Public Function PopulateActionsListView() As String

    Dim lvItem As ListViewItem

    lvActions.Items.Clear()

    For Each anAction As ImportWizardAction In Actions
        ' The item is created without text, so column 0 shows only the check box. Subitems 1 to 4
        ' hold the name, type, file and table or query. btnEditAction_Click writes back to these
        ' same indices.
        lvItem = New ListViewItem
        lvItem.SubItems.Add(anAction.ActionName)
        lvItem.SubItems.Add(ImportWizard.ActionTypeToString(anAction.ActionType))
        lvItem.SubItems.Add(anAction.FileName)
        lvItem.SubItems.Add(anAction.TableNameOrQueryForDisplay)
        lvItem.Tag = anAction
        ' The check box starts out matching IsEnabled. After that, lvActions_ItemCheck keeps the
        ' two in step.
        lvItem.Checked = anAction.IsEnabled

        lvActions.Items.Add(lvItem)
    Next

    ' Clearing the items drops the selection, so Edit and Delete must be disabled again.
    EnableDisableActionButtons()

        PopulateActionsListView = ""
    End Function

    ''' <summary>
    ''' Lists the bare names of the .xls files, then the .mdb files, in strFolderPath.
    ''' GenerateImportScriptXml turns each entry into a database. Always returns an empty string.
    ''' </summary>
    Public Function PopulateDatabaseFilesList(ByVal strFolderPath As String) As String
        Dim file As String

        lbxDatabaseFiles.Items.Clear()

        For Each file In SwDirectory.DirectoryGetFiles(strFolderPath, "*.xls")
            lbxDatabaseFiles.Items.Add(SwFile.FileSpecFileName(file))
        Next file

        For Each file In SwDirectory.DirectoryGetFiles(strFolderPath, "*.mdb")
            lbxDatabaseFiles.Items.Add(SwFile.FileSpecFileName(file))
        Next file

        Return String.Empty
    End Function

    ''' <summary>
    ''' Also fires when a load fills the box; LoadWizardXmlFile clears the flag afterwards.
    ''' </summary>
    Private Sub txtDatabaseName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDatabaseName.TextChanged
        IsDirty = True
    End Sub

    Private Sub txtDatabasePriority_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDatabasePriority.TextChanged
        IsDirty = True
    End Sub

    Private Sub btnOpenDatabaseFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenDatabaseFile.Click
        ' SelectedItem is concatenated as a bare file name. The button is enabled only after the
        ' selection changes, so normally a file is selected here.
        Dim strFileToOpen As String = FolderPath & lbxDatabaseFiles.SelectedItem

        Try
            ' Process.Start opens the file with whatever program the shell associates with its
            ' extension. Any failure is swallowed, so the user gets no message.
            Process.Start(strFileToOpen)
        Catch ex As Exception
            ' Just Ignore the error
        End Try
    End Sub

    Private Sub lbxDatabaseFiles_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lbxDatabaseFiles.DoubleClick
        ' A double-click on a file reuses the Open button's logic.
        btnOpenDatabaseFile_Click(sender, e)
    End Sub

    Private Sub lbxDatabaseFiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxDatabaseFiles.SelectedIndexChanged
        ' The button is enabled on the first selection change and is not disabled again anywhere
        ' in this form.
        btnOpenDatabaseFile.Enabled = True
    End Sub

    Private Sub EnableDisableActionButtons()
        ' Edit and Delete read SelectedItems(0), so they are enabled only while an item is
        ' selected. Run needs at least one checked action.
        btnEditAction.Enabled = lvActions.SelectedIndices().Count > 0
        btnDeleteAction.Enabled = lvActions.SelectedIndices().Count > 0
        btnRunActions.Enabled = SwListView.AnyCheckedItems(lvActions)
    End Sub

    Private Sub lvActions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvActions.SelectedIndexChanged
        EnableDisableActionButtons()
    End Sub

    Private Sub lvActions_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvActions.ItemCheck
        ' ItemCheck fires before the check state changes, so the new state is read from
        ' e.NewValue. The AnyCheckedItems overload is given e so it can count the pending state.
        DirectCast(lvActions.Items.Item(e.Index).Tag, ImportWizardAction).IsEnabled = (e.NewValue = CheckState.Checked)
        btnRunActions.Enabled = SwListView.AnyCheckedItems(lvActions, e)
    End Sub

    Private Sub btnAddAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAction.Click
        ' The add dialog receives this form through Initialize. The Finally block disposes it on
        ' every path, including both early exits.
        Dim frmVar As New frmImportWizardActionAdd

        Try
            frmVar.Initialize(Me)
            frmVar.Icon = Me.Icon

            If frmVar.ShowDialog() = DialogResult.Cancel Then
                Exit Sub
            End If

            ' A dialog that closes without Cancel but produces no action also leaves the
            ' collection unchanged.
            If frmVar.Action Is Nothing Then
                Exit Sub
            End If

            Actions.Add(frmVar.Action)
            ' The new action is appended to the collection, and the list is rebuilt from it, so
            ' the action appears last.
            PopulateActionsListView()
            IsDirty = True
        Finally
            frmVar.Dispose()
        End Try
    End Sub

    Private Sub btnEditAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditAction.Click
        ' Safe to index 0 only because EnableDisableActionButtons disables this button when
        ' nothing is selected.
        Dim lvItem As ListViewItem = lvActions.SelectedItems.Item(0)
        Dim action As ImportWizardAction = DirectCast(lvItem.Tag, ImportWizardAction)
        Dim frmAction As frmImportWizardAction

        ' LoadLookupTable actions are edited in the derived frmImportWizardActionLLT form. Every
        ' other type uses the base action form.
        Select Case action.ActionType
            Case ImportWizardActionType.LoadLookupTable
                frmAction = New frmImportWizardActionLLT()
            Case Else
                frmAction = New frmImportWizardAction()
        End Select

        frmAction.Initialize(Me, action)

        If frmAction.ShowDialog() = DialogResult.OK Then
            ' Change any values that need changing in the listview, the action object is already modified
            lvItem.SubItems.Item(1).Text = action.ActionName
            lvItem.SubItems.Item(3).Text = action.FileName
            lvItem.SubItems.Item(4).Text = action.TableNameOrQueryForDisplay
            IsDirty = True
        End If

        frmAction.Dispose()
    End Sub

    Private Sub btnDeleteAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAction.Click
        If MessageBox.Show("Are you sure you want to delete this action?", ImportWizard.ApplicationTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
            Exit Sub
        End If

        ' Removes the item from the list and its Tag object from Actions, so a later OK or Run no
        ' longer sees it.
        Dim lvItem As ListViewItem = lvActions.SelectedItems.Item(0)
        lvActions.Items.Remove(lvItem)
        Actions.Remove(lvItem.Tag)
        IsDirty = True
    End Sub

    Private Sub btnRunActions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunActions.Click

        ' Collects the messages from preparing the destination and from running the script. Both
        ' sets are shown together in the output log.
        Dim swReturn As New SwMessageCollection
        Dim swMessages As SwMessageCollection
        Dim strOutputDatabaseFileName As String = String.Empty
        ' The string returned here is what RunActions receives as the output database file name.
        ' When it is empty, the run is abandoned.
        Dim strMessage As String = ImportWizard.ImportWizardForm.PrepareDestinationDatabase(swReturn, strOutputDatabaseFileName)
        Dim frmOutput As frmImportWizardOutputLog

        If strMessage = String.Empty Then
            MessageBox.Show("Unable to start Updates: " & strOutputDatabaseFileName, ImportWizard.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        ' DoEvents lets the wait cursor appear before the long, blocking script run begins.
        Application.DoEvents()

        swMessages = RunActions(strMessage)

        swReturn.AddList(swMessages, 0)

        ' Display the log file for the user
        frmOutput = New frmImportWizardOutputLog
        frmOutput.Initialize(swReturn, ImportWizard.ApplicationIcon)
        frmOutput.Show()

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Generates the script, saves it as ImportScript.xml in the set's folder (replacing any
    ''' earlier one), and executes it with FolderPath, the folder holding the database files named
    ''' in the script.
    ''' </summary>
    Public Function RunActions(ByVal strOutputDatabaseFileName As String) As SwMessageCollection
        Dim strError As String
        Dim xmlDoc As System.Xml.XmlDocument = GenerateImportScriptXml(strOutputDatabaseFileName)
        Dim strScriptFile As String = FolderPath & "ImportScript.xml"
        Dim swReturn As SwMessageCollection = Nothing

        strError = SwXml.Save(xmlDoc, strScriptFile)

        If strError = String.Empty Then
            swReturn = ImportScript.ExecuteScript(strScriptFile, FolderPath, False, Nothing)
        End If

        ' If the save fails, the script is not run and the result holds a single Error message
        ' with the save error.
        If strError <> String.Empty Then
            swReturn = New SwMessageCollection
            swReturn.Add(New SwMessage(strError, SwMessageType.Error, 0))
        End If

        Return swReturn
    End Function


    ''' <summary>
    ''' Action order in the script: select the output database; delete and re-insert this set's
    ''' DatabaseNames row; user lookup tables; the property value lookup; sensor and actuator
    ''' lookups when needed; each enabled action's data steps; and finally compaction. The lookups
    ''' come first because LOOKUP, MERGEFLAGTEXT and MAPTEXTLIST in the later field expressions name
    ''' the tables they create.
    ''' </summary>
    Public Function GenerateImportScriptXml(ByVal strOutputDatabaseFileName As String) As System.Xml.XmlDocument
        Dim xmlDoc As New System.Xml.XmlDocument
        Dim xmlElem As System.Xml.XmlElement

        ' Create the root element of the document
        xmlElem = xmlDoc.CreateElement("importscript")
        SwXml.SetAttributeValue(xmlElem, "xmlns", "SwImportScript.xsd", True)
        xmlDoc.AppendChild(xmlElem)

        ' Add the Databases
        Dim xmlDatabases As System.Xml.XmlElement = xmlDoc.CreateElement("databases")
        xmlElem.AppendChild(xmlDatabases)

        ' Add the root output database
        Dim xmlDatabase As System.Xml.XmlElement = xmlDoc.CreateElement("database")
        ' The "_Output" tag is what later actions name in querydb or database to work against the
        ' output database.
        SwXml.SetAttributeValue(xmlDatabase, "tag", "_Output", True)
        SwXml.SetAttributeValue(xmlDatabase, "dbtype", SwFile.FileSpecFileExt(strOutputDatabaseFileName).ToUpper(), True)
        SwXml.SetAttributeValue(xmlDatabase, "filename", strOutputDatabaseFileName.ToUpper(), True)
        xmlDatabases.AppendChild(xmlDatabase)

        ' Each listed file becomes a database whose tag and filename are both the bare name, for
        ' example "Parts.xls". An action's FileName, written as its querydb, refers to one of
        ' these tags.
        For Each matchedFile As String In lbxDatabaseFiles.Items
            xmlDatabase = xmlDoc.CreateElement("database")
            SwXml.SetAttributeValue(xmlDatabase, "tag", matchedFile, True)
            SwXml.SetAttributeValue(xmlDatabase, "dbtype", SwFile.FileSpecFileExt(matchedFile).ToUpper(), True)
            SwXml.SetAttributeValue(xmlDatabase, "filename", matchedFile, True)
            xmlDatabases.AppendChild(xmlDatabase)
        Next matchedFile

        ' Add the actions
        Dim xmlActions As System.Xml.XmlElement = xmlDoc.CreateElement("actions")
        xmlElem.AppendChild(xmlActions)


        ' Select Output Database Action
        Dim xmlAction As System.Xml.XmlElement = xmlDoc.CreateElement("selectdatabase")
        SwXml.SetAttributeValue(xmlAction, "tag", "Select Output Database", True)
        SwXml.SetAttributeValue(xmlAction, "message", "Selecting Output Database '" & strOutputDatabaseFileName & "'", True)
        SwXml.SetAttributeValue(xmlAction, "database", "_Output", True)
        xmlActions.AppendChild(xmlAction)

        ' Remove Database Name Action
        Dim strQuery As String = "DELETE FROM DatabaseNames " & _
                        "WHERE DatabaseName = " & SwString.StrSql(DatabaseName)
        xmlAction = GenerateImportScriptActionExecuteQuery(xmlDoc, strQuery, "Add Database Name Record", "Removing Database Name '" & DatabaseName & "'")
        xmlActions.AppendChild(xmlAction)

        ' Add Database Name row
        strQuery = "INSERT INTO DatabaseNames (DatabaseName, DatabaseSearchPriority) " & _
                        "VALUES (" & SwString.StrSql(DatabaseName) & ", " & Val(txtDatabasePriority.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
        xmlAction = GenerateImportScriptActionExecuteQuery(xmlDoc, strQuery, "Add Database Name Record", "Adding Database Name '" & DatabaseName & "' with Priority " & txtDatabasePriority.Text)
        xmlActions.AppendChild(xmlAction)

        ' These flags make a table's delete step appear once even when several actions import into
        ' it. With AddNewParts and AddNewPartsExtended both enabled, the script gets one DELETE
        ' FROM [Parts] followed by two imports.
        Dim ActuatorsDeleted As Boolean = False
        Dim PartsDeleted As Boolean = False
        Dim SensorsDeleted As Boolean = False
        Dim ValveAssembliesDeleted As Boolean = False
        Dim ValveBodiesDeleted As Boolean = False

        ' Load any Lookup tables first
        For Each anAction As ImportWizardAction In Actions
            ' User lookup tables are emitted in this first pass, before any import that might
            ' reference them. The second pass has no case for this type, so they are not emitted
            ' twice.
            If anAction.ActionType = ImportWizardActionType.LoadLookupTable AndAlso anAction.IsEnabled Then
                xmlAction = GenerateImportScriptActionLoadLookupTable(xmlDoc, anAction)
                xmlActions.AppendChild(xmlAction)
            End If
        Next anAction

        ' Load the Property Valeu lookup table
        strQuery = "SELECT * FROM qryPropertyValueIndex"
        xmlAction = xmlDoc.CreateElement("loadlookuptable")
        SwXml.SetAttributeValue(xmlAction, "tag", "Load Property Values", True)
        SwXml.SetAttributeValue(xmlAction, "message", "Loading Property Values Lookup Table", True)
        SwXml.SetAttributeValue(xmlAction, "tabledest", "QLibraryPropertyValues", True)
        SwXml.SetAttributeValue(xmlAction, "querydb", "_Output", True)
        SwXml.SetAttributeValue(xmlAction, "querysql", strQuery, True)
        xmlActions.AppendChild(xmlAction)

        ' If we have any Sensors or Actuators, load the Sensor and Actuator Lookup Tables
        If Actions.ContainsActionType(ImportWizardActionType.AddSensorDetail) Then
            ' The sensor lookup tables are loaded only when the collection contains a sensor
            ' detail action, whose temporary Display fields merge flag text from them.
            GenerateImportScriptLoadSensorLookupTables(xmlActions)
        End If
        ' Valve assembly actions also need the actuator tables, because their
        ' ValveAssemblySignalRangeCodes field maps through SignalRangeValues.
        If Actions.ContainsActionType(ImportWizardActionType.AddActuatorDetail) OrElse Actions.ContainsActionType(ImportWizardActionType.AddValveAssemblyDetail) Then
            GenerateImportScriptLoadActuatorLookupTables(xmlActions)
        End If

        ' Continue checking for other lookup table and/or Sensor/Actuator/ValveAssemblyand executable action.
        For Each anAction As ImportWizardAction In Actions
            ' The second pass goes through the enabled actions in collection order, which is the
            ' order the user arranged in the list.
            If anAction.IsEnabled Then
                Select Case anAction.ActionType
                    Case ImportWizardActionType.AddCompanies
                        Dim xmlFields As System.Xml.XmlElement = Nothing
                        xmlAction = GenerateImportScriptActionDeleteRecords(xmlDoc, anAction, "Companies", "Removing old Companies in Database '" + DatabaseName + "'")
                        xmlActions.AppendChild(xmlAction)

                        ' Because xmlFields is passed ByRef, it now refers to the fields element
                        ' inside the appended action. The Locale field added next therefore ends
                        ' up in the script.
                        xmlAction = GenerateImportScriptActionImportRecords(xmlDoc, anAction, "Companies", "Adding New Companies to Database '" + DatabaseName + "'", xmlFields)
                        xmlActions.AppendChild(xmlAction)

                        Dim xmlField As System.Xml.XmlElement = xmlDoc.CreateElement("field")
                        SwXml.SetAttributeValue(xmlField, "name", "Locale", True)
                        SwXml.SetAttributeValue(xmlField, "value", "2", True)
                        xmlFields.AppendChild(xmlField)

                    Case ImportWizardActionType.AddDiscountMultipliers
                        Dim xmlFields As System.Xml.XmlElement = Nothing
                        xmlAction = GenerateImportScriptActionDeleteRecords(xmlDoc, anAction, "DiscountMultipliers", "Removing old Discount Multipliers in Database '" + DatabaseName + "'")
                        xmlActions.AppendChild(xmlAction)

                        xmlAction = GenerateImportScriptActionImportRecords(xmlDoc, anAction, "DiscountMultipliers", "Adding New Discount Multipliers to Database '" + DatabaseName + "'", xmlFields)
                        xmlActions.AppendChild(xmlAction)
                    Case ImportWizardActionType.AddNewParts, ImportWizardActionType.AddNewPartsExtended
                        Dim xmlFields As System.Xml.XmlElement = Nothing

                        ' If we are importing both, we only want to delete the parts once before adding both, otherwise the second add would delete the parts the first one added
                        If PartsDeleted = False Then
                            xmlAction = GenerateImportScriptActionDeleteRecords(xmlDoc, anAction, "Parts", "Removing old Parts in Database '" + DatabaseName + "'")
                            xmlActions.AppendChild(xmlAction)
                            PartsDeleted = True
                        End If

                        xmlAction = GenerateImportScriptActionImportRecords(xmlDoc, anAction, "Parts", "Adding New Parts to Database '" + DatabaseName + "'", xmlFields)
                        xmlActions.AppendChild(xmlAction)
                    Case ImportWizardActionType.UpdateCompanies
                        Dim xmlKeyField, xmlFields As System.Xml.XmlElement
                        ' The key is PartDbCompanyCode alone. The DatabaseName field that
                        ' ImportRecords always adds is then removed, so it is not among the fields
                        ' the update writes.
                        Dim keyFields As String = "PartDbCompanyCode"
                        xmlAction = GenerateImportScriptActionUpdateRecords(xmlDoc, anAction, "Companies", keyFields, "Updating Company Records in Database '" + DatabaseName + "'", xmlFields)
                        xmlActions.AppendChild(xmlAction)
                        xmlKeyField = SwXml.FindChildElementByAttributeValue(xmlFields, "name", "DatabaseName")
                        xmlFields.RemoveChild(xmlKeyField)
                    Case ImportWizardActionType.UpdateDiscountMultipliers
                        Dim xmlKeyField, xmlFields As System.Xml.XmlElement
                        Dim keyFields As String = "VendorID;DiscountCode"
                        xmlAction = GenerateImportScriptActionUpdateRecords(xmlDoc, anAction, "DiscountMultipliers", keyFields, "Updating Discount Multipliers in Database '" + DatabaseName + "'", xmlFields)
                        xmlActions.AppendChild(xmlAction)
                        xmlKeyField = SwXml.FindChildElementByAttributeValue(xmlFields, "name", "DatabaseName")
                        xmlFields.RemoveChild(xmlKeyField)
                    Case ImportWizardActionType.UpdateExistingParts, ImportWizardActionType.UpdateExistingPartsExtended
                        Dim xmlFields As System.Xml.XmlElement = Nothing
                        ' Unlike the companies update, DatabaseName stays in both the fields and
                        ' the key, so matching parts is limited to this set's database.
                        Dim keyFields As String = "DatabaseName;MfgID;MfgPartNumber"
                        xmlAction = GenerateImportScriptActionUpdateRecords(xmlDoc, anAction, "Parts", keyFields, "Updating Parts in Database '" + DatabaseName + "'", xmlFields)
                        xmlActions.AppendChild(xmlAction)
                    Case ImportWizardActionType.DeleteExistingParts
                        Dim xmlFields As System.Xml.XmlElement = Nothing
                        Dim keyFields As String = "DatabaseName;MfgID;MfgPartNumber"
                        ' This six-argument overload emits an importrecords element with querytype
                        ' "delete" and the given key fields, not an executequery DELETE.
                        xmlAction = GenerateImportScriptActionDeleteRecords(xmlDoc, anAction, "Parts", keyFields, "Deleting Parts in Database '" + DatabaseName + "'", xmlFields)
                        xmlActions.AppendChild(xmlAction)
                    Case ImportWizardActionType.AddPartItemCodes
                        ' For each PartProps table, an add is a delete of this database's rows
                        ' followed by an import. An update instead matches on the key fields
                        ' shown.
                        GenerateImportScriptActionAddPartPropsRecords(xmlDoc, anAction, xmlActions, "PartProps_PartItemCodes", "Part Item Codes")
                    Case ImportWizardActionType.UpdatePartItemCodes
                        GenerateImportScriptActionUpdatePartPropsRecords(xmlDoc, anAction, xmlActions, "PartProps_PartItemCodes", "Part Item Codes", "MfgID;MfgPartNumber")
                    Case ImportWizardActionType.AddItemCodePoints
                        GenerateImportScriptActionAddPartPropsRecords(xmlDoc, anAction, xmlActions, "PartProps_ItemCodePoints", "Item Code Points")
                    Case ImportWizardActionType.UpdateItemCodePoints
                        GenerateImportScriptActionUpdatePartPropsRecords(xmlDoc, anAction, xmlActions, "PartProps_ItemCodePoints", "Item Code Points", "ItemCode;PointName")
                    Case ImportWizardActionType.AddItemCodePointTypes
                        GenerateImportScriptActionAddPartPropsRecords(xmlDoc, anAction, xmlActions, "PartProps_ItemCodePointTypes", "Item Code Point Types")
                    Case ImportWizardActionType.UpdateItemCodePointTypes
                        GenerateImportScriptActionUpdatePartPropsRecords(xmlDoc, anAction, xmlActions, "PartProps_ItemCodePointTypes", "Item Code Point Types", "ItemCode;PointName")
                    Case ImportWizardActionType.AddWireParts
                        GenerateImportScriptActionAddPartPropsRecords(xmlDoc, anAction, xmlActions, "PartProps_WireParts", "Wire Parts")
                    Case ImportWizardActionType.UpdateWireParts
                        GenerateImportScriptActionUpdatePartPropsRecords(xmlDoc, anAction, xmlActions, "PartProps_WireParts", "Wire Parts", "MfgID;MfgPartNumber")
                    Case ImportWizardActionType.AddWireTypes
                        GenerateImportScriptActionAddPartPropsRecords(xmlDoc, anAction, xmlActions, "PartProps_WireTypes", "Wire Types")
                    Case ImportWizardActionType.UpdateWireTypes
                        GenerateImportScriptActionUpdatePartPropsRecords(xmlDoc, anAction, xmlActions, "PartProps_WireTypes", "Wire Types", "WireType")
                    Case ImportWizardActionType.AddSensorDetail
                        Dim xmlFields As System.Xml.XmlElement = Nothing
                        If SensorsDeleted = False Then
                            xmlAction = GenerateImportScriptActionDeleteRecords(xmlDoc, anAction, "Parts_Sensors", "Removing old Sensor Records in Database '" + DatabaseName + "'")
                            xmlActions.AppendChild(xmlAction)
                            SensorsDeleted = True
                        End If

                        ' Add the temp fields
                        GenerateImportScriptAddSensorCalculatedFields(anAction)

                        xmlAction = GenerateImportScriptActionImportRecords(xmlDoc, anAction, "Parts_Sensors", "Adding New Sensor Records for the Parts to Database '" + DatabaseName + "'", xmlFields)
                        xmlActions.AppendChild(xmlAction)

                        ' Remove the temp fields
                        anAction.Fields.RemoveTemporaryFields()
                    Case ImportWizardActionType.AddValveBodyDetail
                        ' Valve bodies are deleted once and imported like parts, with no
                        ' calculated fields.
                        Dim xmlFields As System.Xml.XmlElement = Nothing
                        If ValveBodiesDeleted = False Then
                            xmlAction = GenerateImportScriptActionDeleteRecords(xmlDoc, anAction, "Parts_ValveBodies", "Removing old Valve Body Records in Database '" + DatabaseName + "'")
                            xmlActions.AppendChild(xmlAction)
                            ValveBodiesDeleted = True
                        End If

                        xmlAction = GenerateImportScriptActionImportRecords(xmlDoc, anAction, "Parts_ValveBodies", "Adding New Valve Body Records for the Parts to Database '" + DatabaseName + "'", xmlFields)
                        xmlActions.AppendChild(xmlAction)
                    Case ImportWizardActionType.AddActuatorDetail
                        Dim xmlFields As System.Xml.XmlElement = Nothing
                        ' Follows the same once-only delete, add temporary fields, import, remove
                        ' temporary fields sequence as the sensor case.
                        If ActuatorsDeleted = False Then
                            xmlAction = GenerateImportScriptActionDeleteRecords(xmlDoc, anAction, "Parts_Actuators", "Removing old Actuator Records in Database '" + DatabaseName + "'")
                            xmlActions.AppendChild(xmlAction)
                            ActuatorsDeleted = True
                        End If

                        ' Add the temp fields
                        GenerateImportScriptAddActuatorCalculatedFields(anAction)

                        xmlAction = GenerateImportScriptActionImportRecords(xmlDoc, anAction, "Parts_Actuators", "Adding New Actuator Records for the Parts to Database '" + DatabaseName + "'", xmlFields)
                        xmlActions.AppendChild(xmlAction)

                        anAction.Fields.RemoveTemporaryFields()
                    Case ImportWizardActionType.AddValveAssemblyDetail
                        Dim xmlFields As System.Xml.XmlElement = Nothing
                        If ValveAssembliesDeleted = False Then
                            xmlAction = GenerateImportScriptActionDeleteRecords(xmlDoc, anAction, "Parts_ValveAssemblies", "Removing old Valve Assembly Records in Database '" + DatabaseName + "'")
                            xmlActions.AppendChild(xmlAction)
                            ValveAssembliesDeleted = True
                        End If

                        ' Add the temp fields
                        GenerateImportScriptAddValveAssemblyCalculatedFields(anAction)

                        xmlAction = GenerateImportScriptActionImportRecords(xmlDoc, anAction, "Parts_ValveAssemblies", "Adding New Valve Assembly Records for the Parts to Database '" + DatabaseName + "'", xmlFields)
                        xmlActions.AppendChild(xmlAction)

                        ' Remove the temp fields
                        anAction.Fields.RemoveTemporaryFields()
                End Select
            End If
        Next anAction

        ' Compaction comes last so it runs after every write to the output database.
        xmlAction = xmlDoc.CreateElement("compactdatabase")
        SwXml.SetAttributeValue(xmlAction, "tag", "Compact Output Database", True)
        SwXml.SetAttributeValue(xmlAction, "message", "Compacting Output Database '" & strOutputDatabaseFileName & "'", True)
        xmlActions.AppendChild(xmlAction)

        Return xmlDoc
    End Function
    ''' <summary>
    ''' The query always runs against the "_Output" database.
    ''' </summary>
    Private Function GenerateImportScriptActionExecuteQuery(ByVal xmlDoc As System.Xml.XmlDocument, ByVal strCmd As String, ByVal strActionName As String, ByVal strMessage As String) As System.Xml.XmlElement
        Dim xmlAction As System.Xml.XmlElement = xmlDoc.CreateElement("executequery")
        SwXml.SetAttributeValue(xmlAction, "tag", strActionName, True)
        SwXml.SetAttributeValue(xmlAction, "message", strMessage, True)
        SwXml.SetAttributeValue(xmlAction, "querydb", "_Output", True)
        SwXml.SetAttributeValue(xmlAction, "querysql", strCmd, True)
        Return xmlAction
    End Function

    ''' <summary>
    ''' Deletes every row in the bracketed table that belongs to the current set. With table Parts
    ''' and name Main, the query is DELETE FROM [Parts] WHERE DatabaseName = followed by StrSql of
    ''' "Main".
    ''' </summary>
    Private Function GenerateImportScriptActionDeleteRecords(ByVal xmlDoc As System.Xml.XmlDocument, ByVal action As ImportWizardAction, ByVal strTableName As String, ByVal strMessage As String) As System.Xml.XmlElement
        Dim strQuery As String = "DELETE FROM [" & strTableName & "] " & _
                        "WHERE DatabaseName = " & SwString.StrSql(DatabaseName)
        Return GenerateImportScriptActionExecuteQuery(xmlDoc, strQuery, action.ActionName, strMessage)
    End Function

    ''' <summary>
    ''' Reads rows from the action's source file with its query and writes them to strTableName. The
    ''' fields element comes back through ByRef xmlFields so callers can add or remove fields
    ''' afterwards.
    ''' </summary>
    Private Function GenerateImportScriptActionImportRecords(ByVal xmlDoc As System.Xml.XmlDocument, ByVal action As ImportWizardAction, ByVal strTableName As String, ByVal strMessage As String, ByRef xmlFields As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim xmlAction As System.Xml.XmlElement = xmlDoc.CreateElement("importrecords")
        SwXml.SetAttributeValue(xmlAction, "tag", action.ActionName, True)
        SwXml.SetAttributeValue(xmlAction, "message", strMessage, True)
        SwXml.SetAttributeValue(xmlAction, "tabledest", strTableName, True)
        SwXml.SetAttributeValue(xmlAction, "class", action.DatabaseClass, True)
        SwXml.SetAttributeValue(xmlAction, "querydb", action.FileName, True)
        SwXml.SetAttributeValue(xmlAction, "querysql", action.GetQueryCommand, True)

        xmlFields = xmlDoc.CreateElement("fields")
        xmlAction.AppendChild(xmlFields)

        ' The first field always stamps each row with this set's DatabaseName, as a quoted
        ' literal: Main becomes 'Main'.
        Dim xmlField As System.Xml.XmlElement = xmlDoc.CreateElement("field")
        SwXml.SetAttributeValue(xmlField, "name", "DatabaseName", True)
        SwXml.SetAttributeValue(xmlField, "value", "'" & DatabaseName & "'", True)
        xmlFields.AppendChild(xmlField)

        For Each anImportWizardActionField As ImportWizardActionField In action.Fields
            If anImportWizardActionField.IsIncluded Then
                xmlField = xmlDoc.CreateElement("field")
                SwXml.SetAttributeValue(xmlField, "name", anImportWizardActionField.FieldName, True)
                ' For fields imported as enum strings, the source value is translated through
                ' QLibraryPropertyValues. With class Part, field Color and value [Color], the
                ' result is LOOKUP(QLibraryPropertyValues, 'Part.Color.' & [Color],
                ' PropertyValueFullName, PropertyValue, 0).
                If anImportWizardActionField.ImportEnumAs = "String" Then
                    Dim strFieldProperty As String = action.DatabaseClass & "." & anImportWizardActionField.FieldName
                    Dim strLookupFunc As String = "LOOKUP(QLibraryPropertyValues, '" & strFieldProperty & ".' & " & anImportWizardActionField.Value & ", PropertyValueFullName, PropertyValue, 0)"
                    SwXml.SetAttributeValue(xmlField, "value", strLookupFunc, True)
                Else
                    SwXml.SetAttributeValue(xmlField, "value", anImportWizardActionField.Value, True)
                End If

                ' The autocalcvalue attribute is written only when the flag is true; otherwise it
                ' is left out.
                If anImportWizardActionField.AutoCalcValue Then
                    SwXml.SetAttributeValue(xmlField, "autocalcvalue", "true", True)
                End If

                xmlFields.AppendChild(xmlField)
            End If
        Next anImportWizardActionField

        Return xmlAction
    End Function

    Private Function GenerateImportScriptActionUpdateRecords(ByVal xmlDoc As System.Xml.XmlDocument, ByVal action As ImportWizardAction, ByVal strTableName As String, ByVal strKeyFields As String, ByVal strMessage As String, ByRef xmlFields As System.Xml.XmlElement) As System.Xml.XmlElement
        ' Builds the same importrecords element, then marks it as an update keyed on a
        ' semicolon-separated field list such as "DatabaseName;MfgID;MfgPartNumber".
        Dim xmlAction As System.Xml.XmlElement = GenerateImportScriptActionImportRecords(xmlDoc, action, strTableName, strMessage, xmlFields)

        SwXml.SetAttributeValue(xmlAction, "querytype", "update", True)
        SwXml.SetAttributeValue(xmlAction, "keyfields", strKeyFields, True)

        Return xmlAction
    End Function

    Private Function GenerateImportScriptActionDeleteRecords(ByVal xmlDoc As System.Xml.XmlDocument, ByVal action As ImportWizardAction, ByVal strTableName As String, ByVal strKeyFields As String, ByVal strMessage As String, ByRef xmlFields As System.Xml.XmlElement) As System.Xml.XmlElement
        ' Same as the update overload, but with querytype "delete", so source rows select which
        ' rows to remove by their key fields.
        Dim xmlAction As System.Xml.XmlElement = GenerateImportScriptActionImportRecords(xmlDoc, action, strTableName, strMessage, xmlFields)

        SwXml.SetAttributeValue(xmlAction, "querytype", "delete", True)
        SwXml.SetAttributeValue(xmlAction, "keyfields", strKeyFields, True)

        Return xmlAction
    End Function

    ''' <summary>
    ''' Copies the result of the action's query on its own source file into the table named by
    ''' LookupTableName.
    ''' </summary>
    Private Function GenerateImportScriptActionLoadLookupTable(ByVal xmlDoc As System.Xml.XmlDocument, ByVal action As ImportWizardAction) As System.Xml.XmlElement
        Dim xmlAction As System.Xml.XmlElement = xmlDoc.CreateElement("loadlookuptable")
        SwXml.SetAttributeValue(xmlAction, "tag", action.ActionName, True)
        SwXml.SetAttributeValue(xmlAction, "message", "Loading Lookup Table '" & action.LookupTableName & "'", True)
        SwXml.SetAttributeValue(xmlAction, "tabledest", action.LookupTableName, True)
        SwXml.SetAttributeValue(xmlAction, "querydb", action.FileName, True)
        SwXml.SetAttributeValue(xmlAction, "querysql", action.GetQueryCommand, True)

        Return xmlAction
    End Function

    ' This method generates the code for inserting the PartProp records 
    Private Sub GenerateImportScriptActionAddPartPropsRecords(ByVal xmlDoc As System.Xml.XmlDocument, ByVal action As ImportWizardAction, ByVal xmlActions As System.Xml.XmlElement, ByVal strTableName As String, ByVal strRecordsDescription As String)
        Dim xmlAction As System.Xml.XmlElement

        Dim xmlFields As System.Xml.XmlElement = Nothing
        ' The delete step is emitted on every call; there is no once-only flag here as there is
        ' for parts.
        xmlAction = GenerateImportScriptActionDeleteRecords(xmlDoc, action, strTableName, "Removing old " & strRecordsDescription & " in Database '" + DatabaseName + "'")
        xmlActions.AppendChild(xmlAction)
        xmlAction = GenerateImportScriptActionImportRecords(xmlDoc, action, strTableName, "Adding New " & strRecordsDescription & " to Database '" + DatabaseName + "'", xmlFields)
        xmlActions.AppendChild(xmlAction)
    End Sub


    ' This method generates the code for updating the PartProp Records
    Private Sub GenerateImportScriptActionUpdatePartPropsRecords(ByVal xmlDoc As System.Xml.XmlDocument, ByVal action As ImportWizardAction, ByVal xmlActions As System.Xml.XmlElement, ByVal strTableName As String, ByVal strRecordsDescription As String, ByVal strKeyFields As String)
        Dim xmlAction As System.Xml.XmlElement
        Dim xmlKeyField As System.Xml.XmlElement

        Dim xmlFields As System.Xml.XmlElement = Nothing
        ' The DatabaseName field that ImportRecords adds is removed right after the element is
        ' built, so strKeyFields alone identifies the rows.
        xmlAction = GenerateImportScriptActionUpdateRecords(xmlDoc, action, strTableName, strKeyFields, "Updating " & strRecordsDescription & " in Database '" + DatabaseName + "'", xmlFields)
        xmlActions.AppendChild(xmlAction)
        xmlKeyField = SwXml.FindChildElementByAttributeValue(xmlFields, "name", "DatabaseName")
        xmlFields.RemoveChild(xmlKeyField)
    End Sub

    Private Sub GenerateImportScriptLoadSensorLookupTables(ByVal xmlActions As System.Xml.XmlElement)
        Dim strQuery As String

        ' Each flag field gets a lookup table named after the field plus "Text". For example,
        ' PowerSourceFlags loads into PowerSourceFlagsText, the table that
        ' GenerateImportScriptAddSensorCalculatedFields names in MERGEFLAGTEXT.
        For Each strFieldName As String In New String() {"TempTransmitterSignalTypeFlags", "RhTransmitterSignalTypeFlags", "OtherSensorSignalTypeFlags", "PowerSourceFlags"}
            ' The aliases BitNumber and DisplayText are the column names that the MERGEFLAGTEXT
            ' expressions pass in.
            strQuery = "SELECT PropertyValue as BitNumber, PropertyDisplayText as DisplayText " & _
                       "FROM qryPropertyValueIndex " & _
                       "WHERE PropertyFullName = 'Database.Part.Sensor." & strFieldName & "' " & _
                       "ORDER BY PropertyValue"
            Dim xmlAction As System.Xml.XmlElement = xmlActions.OwnerDocument.CreateElement("loadlookuptable")
            SwXml.SetAttributeValue(xmlAction, "tag", "Load Sensor." & strFieldName & " Lookup Table", True)
            SwXml.SetAttributeValue(xmlAction, "message", "Loading " & SwString.StrUncram(strFieldName) & " Bit Flags Lookup Table", True)
            SwXml.SetAttributeValue(xmlAction, "tabledest", strFieldName & "Text", True)
            SwXml.SetAttributeValue(xmlAction, "querydb", "_Output", True)
            SwXml.SetAttributeValue(xmlAction, "querysql", strQuery, True)
            xmlActions.AppendChild(xmlAction)
        Next strFieldName

    End Sub

    Private Sub GenerateImportScriptLoadActuatorLookupTables(ByVal xmlActions As System.Xml.XmlElement)
        Dim strQuery As String
        ' The table name ActuatorPowerSourceFlagText must match the one used in the
        ' ActuatorPowerSourceDisplay expression in
        ' GenerateImportScriptAddActuatorCalculatedFields.
        strQuery = "SELECT PropertyValue as BitNumber, PropertyDisplayText as DisplayText " & _
                   "FROM qryPropertyValueIndex " & _
                   "WHERE PropertyFullName = 'Database.Part.Actuator.ActuatorPowerSourceFlags' " & _
                   "ORDER BY PropertyValue"
        Dim xmlAction As System.Xml.XmlElement = xmlActions.OwnerDocument.CreateElement("loadlookuptable")
        SwXml.SetAttributeValue(xmlAction, "tag", "Load Sensor.ActuatorPowerSourceFlags Lookup Table", True)
        SwXml.SetAttributeValue(xmlAction, "message", "Loading Actuator Power SourceFlags Bit Flags Lookup Table", True)
        SwXml.SetAttributeValue(xmlAction, "tabledest", "ActuatorPowerSourceFlagText", True)
        SwXml.SetAttributeValue(xmlAction, "querydb", "_Output", True)
        SwXml.SetAttributeValue(xmlAction, "querysql", strQuery, True)
        xmlActions.AppendChild(xmlAction)

        ' PropertyDisplayText and PropertyValue are the column names that the MAPTEXTLIST
        ' expressions for actuators and valve assemblies read from SignalRangeValues.
        strQuery = "SELECT PropertyDisplayText, PropertyValue " & _
                           "FROM qryPropertyValueIndex " & _
                           "WHERE PropertyFullName = 'Database.Part.Actuator.ActuatorSignalRange' " & _
                           "ORDER BY PropertyDisplayOrder"
        xmlAction = xmlActions.OwnerDocument.CreateElement("loadlookuptable")
        SwXml.SetAttributeValue(xmlAction, "tag", "Load Actuators.ActuatorSignalRange Lookup Table", True)
        SwXml.SetAttributeValue(xmlAction, "message", "Loading Actuator Signal Range Lookup Table", True)
        SwXml.SetAttributeValue(xmlAction, "tabledest", "SignalRangeValues", True)
        SwXml.SetAttributeValue(xmlAction, "querydb", "_Output", True)
        SwXml.SetAttributeValue(xmlAction, "querysql", strQuery, True)
        xmlActions.AppendChild(xmlAction)

    End Sub

    ''' <summary>
    ''' For each base name, adds an auto-calculated Flags field starting at "0" and a Display field
    ''' that merges flag text. For PowerSource, these are PowerSourceFlags and
    ''' MERGEFLAGTEXT(PowerSourceFlagsText, PowerSourceFlags, BitNumber, DisplayText, '; '). All are
    ''' marked temporary so RemoveTemporaryFields can strip them afterwards.
    ''' </summary>
    Private Sub GenerateImportScriptAddSensorCalculatedFields(ByVal action As ImportWizardAction)
        Dim importField As ImportWizardActionField

        ' Add the Parts_Sensor_CalcFields
        For Each baseFieldName As String In New String() {"TempTransmitterSignalType", "RhTransmitterSignalType", "OtherSensorSignalType", "PowerSource"}

            importField = New ImportWizardActionField
            importField.FieldName = baseFieldName & "Flags"
            importField.Value = "0"
            importField.IsIncluded = True
            importField.AutoCalcValue = True
            importField.IsTemporary = True
            action.Fields.AddField(importField)

            importField = New ImportWizardActionField
            importField.FieldName = baseFieldName & "Display"
            importField.Value = "MERGEFLAGTEXT(" & baseFieldName & "FlagsText, " & baseFieldName & "Flags, BitNumber, DisplayText, '; ')"
            importField.IsIncluded = True
            importField.IsTemporary = True
            action.Fields.AddField(importField)
        Next
    End Sub

    ''' <summary>
    ''' Adds four temporary fields. Two are auto-calculated and start at "0".
    ''' ActuatorPowerSourceDisplay merges flag text from ActuatorPowerSourceFlagText, and
    ''' ActuatorSignalRangeCodes maps signal range text through SignalRangeValues.
    ''' </summary>
    Private Sub GenerateImportScriptAddActuatorCalculatedFields(ByVal action As ImportWizardAction)
        Dim importField As ImportWizardActionField

        importField = New ImportWizardActionField
        importField.FieldName = "ActuatorFilterString"
        importField.Value = "0"
        importField.IsIncluded = True
        importField.AutoCalcValue = True
        importField.IsTemporary = True
        action.Fields.AddField(importField)

        importField = New ImportWizardActionField
        importField.FieldName = "ActuatorPowerSourceFlags"
        importField.Value = "0"
        importField.IsIncluded = True
        importField.AutoCalcValue = True
        importField.IsTemporary = True
        action.Fields.AddField(importField)

        importField = New ImportWizardActionField
        importField.FieldName = "ActuatorPowerSourceDisplay"
        importField.Value = "MERGEFLAGTEXT(ActuatorPowerSourceFlagText, ActuatorPowerSourceFlags, BitNumber, DisplayText, '; ')"
        importField.IsIncluded = True
        importField.IsTemporary = True
        action.Fields.AddField(importField)

        importField = New ImportWizardActionField
        importField.FieldName = "ActuatorSignalRangeCodes"
        importField.Value = "MAPTEXTLIST(SignalRangeValues, ActuatorSignalRange, PropertyDisplayText, PropertyValue, ',', '|', 3)"
        importField.IsIncluded = True
        importField.IsTemporary = True
        action.Fields.AddField(importField)
    End Sub

    Private Sub GenerateImportScriptAddValveAssemblyCalculatedFields(ByVal action As ImportWizardAction)
        Dim importField As ImportWizardActionField

        importField = New ImportWizardActionField

        importField = New ImportWizardActionField
        ' The only field kept for valve assemblies maps ValveAssemblySignalRange through
        ' SignalRangeValues, the table loaded by GenerateImportScriptLoadActuatorLookupTables.
        importField.FieldName = "ValveAssemblySignalRangeCodes"
        importField.Value = "MAPTEXTLIST(SignalRangeValues, ValveAssemblySignalRange, PropertyDisplayText, PropertyValue, ',', '|', 3)"
        importField.IsIncluded = True
        importField.IsTemporary = True
        action.Fields.AddField(importField)
    End Sub

#End Region

End Class
