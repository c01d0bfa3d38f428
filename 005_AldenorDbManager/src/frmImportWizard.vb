''' <summary>
''' A form that lists import sets, lets the user add, edit, delete and check them, and runs the
''' checked sets against a destination database. An import set is any subfolder of the manager path
''' that holds an ImportWizard.xml file. Initialize must be called before anything else: it links
''' the form and the ImportWizard to each other, loads the dialog and apply settings from the ini
''' file, and fills the list. The checked folders are kept in the ini entry "SelectedSets" as a
''' semicolon-joined list. That entry is rewritten on every check change and read back each time the
''' list is filled. Running updates first resolves or copies the destination database, then runs
''' each checked set in list order and gathers all messages into one log window.
''' </summary>
Public Class frmImportWizard

    ''' <summary>
    ''' The list item keeps both values as properties for later lookups and also adds them as
    ''' subitems. Because the item's own text is left empty, the two values appear in the columns
    ''' after the first one.
    ''' </summary>
    Private Class ImportSetsListViewItem

        Inherits ListViewItem

        Public Overridable Property DatabaseName As String

        Public Overridable Property FolderName As String

        Public Sub New(ByVal strDatabaseName As String, ByVal strFolderName As String)
            MyBase.New()
            Me.DatabaseName = strDatabaseName
            Me.FolderName = strFolderName
            SubItems.Add(strDatabaseName)
            SubItems.Add(strFolderName)
        End Sub
    End Class

    Private mvarImportWizard As ImportWizard
    Private mvarApplyParams As ImportWizardApplyDatabaseParameters

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property ImportWizard As ImportWizard
        Get
            Return mvarImportWizard
        End Get
        Set(Value As ImportWizard)
            mvarImportWizard = Value
        End Set
    End Property

    Public Overridable Property ApplyParams As ImportWizardApplyDatabaseParameters
        Get
            Return mvarApplyParams
        End Get
        Set(Value As ImportWizardApplyDatabaseParameters)
            mvarApplyParams = Value
        End Set
    End Property

    ''' <summary>
    ''' The order of these steps matters. ImportWizard must be set before the ini calls. ApplyParams
    ''' must be created before the RTF description is built. PopulateImportSetsListView reads the
    ''' wizard's path and ini file, so it has to run last.
    ''' </summary>
    Public Sub Initialize(ByVal impWizard As ImportWizard)
        ImportWizard = impWizard
        impWizard.ImportWizardForm = Me
        Me.Icon = impWizard.ApplicationIcon
        txtDbManagerPath.Text = impWizard.DbManagerPath
        ImportWizard.LoadDialogParametersFromIni(Me)
        ApplyParams = New ImportWizardApplyDatabaseParameters
        ApplyParams.LoadFromIni(impWizard.IniFile, impWizard.IniFileSection)
        Me.rtfApplyDescription.rtf = ApplyParams.ToRtfString(ImportWizard.CurrentDatabaseFile)
        PopulateImportSetsListView()
    End Sub

    ''' <summary>
    ''' The dialog settings loaded in Initialize are written back every time the form closes.
    ''' </summary>
    Private Sub frmImportWizard_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ImportWizard.SaveDialogParametersToIni(Me)
    End Sub

    ''' <summary>
    ''' The list is rebuilt from scratch. Only direct subdirectories that contain ImportWizard.xml
    ''' are listed. The database name comes from the DatabaseName attribute of the Properties
    ''' element, and only after the file validates against the schema. If loading fails or the
    ''' element is missing, the item shows "{ERROR}" instead.
    ''' </summary>
    Private Sub PopulateImportSetsListView()
        Dim strErrors As String = String.Empty
        lvImportSets.Items.Clear()
        For Each strDirectory In IO.SwDirectory.DirectoryGetDirectories(ImportWizard.DbManagerPath, "*.")
            Dim strXmlFile As String = strDirectory & "\ImportWizard.xml"
            If IO.SwFile.FileExists(strXmlFile) Then
                Dim strDatabaseName As String = "{ERROR}"
                Dim xRead As New Xml.SwXmlReader
                Dim xDoc = xRead.LoadAndValidate(strXmlFile, "SwImportWizard.xsd", System.Reflection.Assembly.GetCallingAssembly, strErrors)
                If (Not xDoc Is Nothing) Then
                    Dim xProperties = Xml.SwXml.FindChildElementByName(xDoc.DocumentElement, "Properties")
                    If (Not xProperties Is Nothing) Then
                        strDatabaseName = Xml.SwXml.GetAttributeString(xProperties, "DatabaseName")
                    End If
                Else
                    xDoc = Nothing
                End If
                xDoc = Nothing
                ' The folder name is the last segment of the directory path. Other code uses it to
                ' rebuild the path to the set's xml file.
                Dim strFolderName As String = IO.SwFile.FileSpecFileName(strDirectory)
                Dim lvItem As New ImportSetsListViewItem(strDatabaseName, strFolderName)
                lvImportSets.Items.Add(lvItem)
            End If
        Next

        'Now see if there is a list of selected sets, and if so, use it to check all the sets. 
        Dim strSelectedSets As String = ImportWizard.IniFile.ReadEntry(ImportWizard.IniFileSection, "SelectedSets")
        ' Folder names are matched case-insensitively. Only the first matching item is checked. An
        ' empty ini entry splits into a single empty string, which matches no listed folder.
        Dim strFolders As String() = strSelectedSets.Split(CChar(";"))
        For Each strFolderName As String In strFolders
            For Each lvItem As ImportSetsListViewItem In lvImportSets.Items
                If lvItem.FolderName.ToLower = strFolderName.ToLower Then
                    lvItem.Checked = True
                    Exit For
                End If
            Next
        Next

        'Now correct the enabled/disabled states
        EnableDisableImportSetButtons()

    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's Checked state changes. So when e is given, its NewValue is
    ''' used for that one item, and every other item uses its current state. Example: A is checked
    ''' and the user checks C in the list A, B, C. With e.Index = 2, the saved value is "A;C".
    ''' </summary>
    Private Sub SaveSelectedSetList(Optional ByVal e As ItemCheckEventArgs = Nothing)
        Dim strSelectedSets As String = String.Empty
        For Each lvItem As ImportSetsListViewItem In lvImportSets.Items
            Dim blnChecked As Boolean
            If e IsNot Nothing AndAlso e.Index = lvItem.Index Then
                blnChecked = e.NewValue
            Else
                blnChecked = lvItem.Checked
            End If
            If blnChecked Then
                If strSelectedSets <> String.Empty Then
                    strSelectedSets &= ";"
                End If
                strSelectedSets &= lvItem.FolderName
            End If
        Next
        ImportWizard.IniFile.WriteEntry(ImportWizard.IniFileSection, "SelectedSets", strSelectedSets)
    End Sub

    Private Sub EnableDisableImportSetButtons()
        ' Edit and Delete both read SelectedItems(0), so they are only enabled while at least one
        ' item is selected.
        btnImportSetEdit.Enabled = (lvImportSets.SelectedIndices.Count > 0)
        btnImportSetDelete.Enabled = (lvImportSets.SelectedIndices.Count > 0)
    End Sub

    Private Sub btnApplyToDatabaseSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyToDatabaseSelect.Click
        Dim frmApply As New frmImportWizardSelectDatabases
        ' The selection dialog edits the shared ApplyParams object. The description and the ini
        ' entry are refreshed only when that dialog returns OK.
        frmApply.Initialize(ImportWizard, ApplyParams)
        If frmApply.ShowDialog() = DialogResult.OK Then
            Me.rtfApplyDescription.rtf = ApplyParams.ToRtfString(ImportWizard.CurrentDatabaseFile)
            ApplyParams.SaveToIni(ImportWizard.IniFile, ImportWizard.IniFileSection)
        End If
        frmApply.Dispose()
    End Sub
    Private Sub lvImportSets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvImportSets.SelectedIndexChanged
        EnableDisableImportSetButtons()
    End Sub

    Private Sub lvImportSets_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles lvImportSets.ItemCheck
        ' The event args are passed along with the list when deciding whether Run is enabled. The
        ' selected-set list is then saved with the pending check value.
        btnRunUpdates.Enabled = Windows.Forms.SwListView.AnyCheckedItems(lvImportSets, e)
        SaveSelectedSetList(e)
    End Sub

    Private Sub btnImportSetAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImportSetAdd.Click
        Dim frmImportSetAdd As New frmImportWizardSetAdd
        frmImportSetAdd.Initialize(ImportWizard)
        ' The add dialog is shown again only when the chosen folder already exists. Any copy
        ' attempt, whether it succeeds or fails, ends the loop, and so does closing the dialog
        ' without OK.
        Do While frmImportSetAdd.ShowDialog = System.Windows.Forms.DialogResult.OK
            ' The set name is appended directly to DbManagerPath, with no separator inserted.
            Dim strNewDirectory As String = ImportWizard.DbManagerPath & frmImportSetAdd.ImportSetName
            If System.IO.Directory.Exists(strNewDirectory) Then
                MessageBox.Show("The folder '" & strNewDirectory & "' already exists", ImportWizard.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                Dim strTemplateDirectory As String = ImportWizard.DbManagerTemplatePath & frmImportSetAdd.TemplateName
                Dim strError As String = IO.SwDirectory.DirectoryCopy(strTemplateDirectory, strNewDirectory)
                If strError <> "" Then
                    MessageBox.Show(strError, ImportWizard.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    Dim strXmlFile As String = strNewDirectory & "\ImportWizard.xml"
                    Dim strText As String = IO.SwFile.FileReadAll(strXmlFile)
                    ' The template's {DATABASENAME} placeholder is replaced with the XML-escaped
                    ' name, so characters such as < or & cannot break the file.
                    strText = strText.Replace("{DATABASENAME}", Aldenor.Types.SwString.StrXml(frmImportSetAdd.DatabaseName))
                    IO.SwFile.FileWriteAll(strXmlFile, strText)
                    PopulateImportSetsListView()
                End If
                Exit Do
            End If
        Loop
        frmImportSetAdd.Dispose()
    End Sub

    Private Sub btnImportSetEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImportSetEdit.Click
        ' This relies on the Edit button being enabled only while an item is selected. The list is
        ' rebuilt afterwards because editing may change the set's database name.
        Dim lvItem As ImportSetsListViewItem = lvImportSets.SelectedItems(0)
        Dim frmImportSet As New frmImportWizardSet
        frmImportSet.Initialize(ImportWizard, ImportWizard.DbManagerPath & lvItem.FolderName & "\ImportWizard.xml")
        frmImportSet.ShowDialog()
        frmImportSet.Dispose()
        PopulateImportSetsListView()
    End Sub

    Private Sub btnImportSetDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImportSetDelete.Click
        If MessageBox.Show("Are you sure you want to delete this Import Set, along with all the files in the directory?", ImportWizard.ApplicationTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        Dim lvItem As ImportSetsListViewItem = lvImportSets.SelectedItems(0)
        ' The set's folder is deleted recursively. The list is refreshed even when an error is
        ' reported, so it matches whatever remains on disk.
        Dim strError As String = IO.SwDirectory.DirectoryDelete(ImportWizard.DbManagerPath & lvItem.FolderName, True)
        If strError <> "" Then
            MessageBox.Show(strError, ImportWizard.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        PopulateImportSetsListView()
    End Sub


    ''' <summary>
    ''' This returns the first checked database name that AddUnique rejects as already present, or
    ''' an empty string when every checked name is distinct.
    ''' </summary>
    Private Function AnyDuplicateCheckedDatabaseNames() As String
        Dim arrList As New ArrayList
        Dim lvItem As ImportSetsListViewItem
        For Each lvItem In lvImportSets.CheckedItems
            If Not Types.SwArrayList.AddUnique(arrList, lvItem.DatabaseName) Then
                Return lvItem.DatabaseName
            End If
        Next
        Return String.Empty
    End Function
    ''' <summary>
    ''' An empty return value means failure, and strError explains why. In direct mode the target
    ''' file is returned without any copy. In copy mode the source and the destination are each
    ''' chosen as either the current database or a named file. The source is then copied over the
    ''' destination, and the copy is logged to ml.
    ''' </summary>
    Public Function PrepareDestinationDatabase(ByVal ml As Types.SwMessageCollection, ByRef strError As String) As String
        Dim strCurrent As String
        Dim strDestination As String

        strError = String.Empty

        If ApplyParams.ApplyHow = ImportWizardApplyHowType.ApplyToDirect Then
            If ApplyParams.ApplyDirectTo = ImportWizardApplyWhichType.ApplyToCurrent Then
                Return ImportWizard.CurrentDatabaseFile
            Else
                Return ApplyParams.ApplyDirectToAnotherFileName
            End If
        End If

        If ApplyParams.ApplyToCopyStart = ImportWizardApplyWhichType.ApplyToCurrent Then
            strCurrent = ImportWizard.CurrentDatabaseFile
        Else
            strCurrent = ApplyParams.ApplyToCopyStartFileName
        End If

        If ApplyParams.ApplyToCopySave = ImportWizardApplyWhichType.ApplyToCurrent Then
            strDestination = ImportWizard.CurrentDatabaseFile
        Else
            strDestination = ApplyParams.ApplyToCopySaveFileName
        End If

        ' The comparison ignores case. For example, "Data\Main.db" and "data\MAIN.DB" count as the
        ' same file, so no copy is made.
        If strCurrent.ToLower = strDestination.ToLower Then
            strError = "You specified that the updates should be applied to a copy of a database, but the database to copy from and the database to save to are the same."
            Return String.Empty
        End If
        strError = IO.SwFile.FileCopy(strCurrent, strDestination)
        If strError <> "" Then
            Return String.Empty
        End If
        ml.Add(New Types.SwMessage("Copied the source database '" & strCurrent & "' to '" & strDestination, Types.SwMessageType.Comment))
        ' The blank comment message separates the copy note from the output of the sets that
        ' follow.
        ml.Add(New Types.SwMessage("", Types.SwMessageType.Comment))
        Return strDestination
    End Function

    Private Sub btnRunUpdates_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRunUpdates.Click

        Dim ml As New Types.SwMessageCollection
        Dim strError As String = String.Empty
        Dim strDatabaseFile As String = PrepareDestinationDatabase(ml, strError)
        ' An empty file name is PrepareDestinationDatabase's failure signal. Its strError is
        ' appended to the message shown here.
        If strDatabaseFile = String.Empty Then
            MessageBox.Show("Unable to start Updates: " & strError, ImportWizard.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' The callback is optional. When it returns a non-empty error, every set is skipped, but
        ' the log is still shown with that error.
        If (Not ImportWizard.PreImportValidateSourceDatabaseCallback Is Nothing) Then
            Dim strValidateError As String = ImportWizard.PreImportValidateSourceDatabaseCallback(strDatabaseFile)
            If (strValidateError <> String.Empty) Then
                ml.AddMessage(strValidateError, Types.SwMessageType.Error)
                GoTo gtViewLog
            End If
        End If

        Cursor = Cursors.WaitCursor
        ' DoEvents lets the wait cursor appear before the long run of sets begins.
        Application.DoEvents()
        ' Each checked set gets a fresh frmImportWizardSet loaded from its own xml file. Every set
        ' runs against the same database file, in list order. Each set's messages are appended to
        ' the shared log, followed by a blank separator line.
        For Each lvItem As ImportSetsListViewItem In lvImportSets.CheckedItems
            Dim frmSet As New frmImportWizardSet
            frmSet.Initialize(ImportWizard, ImportWizard.DbManagerPath & lvItem.FolderName & "\ImportWizard.xml")

            Dim ml2 = frmSet.RunActions(strDatabaseFile)
            ml.AddList(ml2)

            ml.Add(New Types.SwMessage("", Types.SwMessageType.Comment))
            frmSet.Dispose()

        Next
gtViewLog:
        ' The log is opened modelessly with Show, so this method does not dispose it. The cursor
        ' is restored on both the normal path and the validation-error path.
        Dim frmLog As New frmImportWizardOutputLog
        frmLog.Initialize(ml, ImportWizard.ApplicationIcon)
        frmLog.Show()
        Cursor = Cursors.Default
    End Sub
End Class
