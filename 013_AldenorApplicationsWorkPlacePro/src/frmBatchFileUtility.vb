''' <summary>
''' Keeps an ordered list of utility files, saves it to and loads it from an XML batch file, and
''' runs each listed file in turn through an external executable. Each list entry is stored as
''' display text made of a utility name, a separator and the full path, and the file name is split
''' back out whenever the list is saved or run. A dirty flag is set by every list edit and cleared
''' by reset, save and initialization; PromptToSaveWpxIfDirty checks it before New, Open, Exit and
''' closing, and it returns True when that action should stop. Initialize is the entry point: it
''' sets titles and the executable path, optionally loads a file, and can run the batch at once
''' without a completion message.
''' </summary>
Public Class frmBatchFileUtility

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region " Local Constants "

    ''' <summary>
    ''' Separates the utility name from the path in each list entry; DisplayTextToFileName splits on
    ''' the first occurrence, so the name part must not contain it.
    ''' </summary>
    Private Const STR_LISTBOXSEP As String = "	   "

#End Region

#Region " Local Member Variables "

    Private mvarWpxFileName As String
    Private mvarIsDirty As Boolean
    Private mvarApplicationExeFileName As String

#End Region

#Region " Initialization "

    Public Property WpxFileName() As String
        Get
            WpxFileName = mvarWpxFileName
        End Get
        Set(ByVal Value As String)
            mvarWpxFileName = Value
        End Set
    End Property

    Public Property IsDirty() As Boolean
        Get
            IsDirty = mvarIsDirty
        End Get
        Set(ByVal Value As Boolean)
            mvarIsDirty = Value
        End Set
    End Property

    Public Property ApplicationExeFileName() As String
        Get
            ApplicationExeFileName = mvarApplicationExeFileName
        End Get
        Set(ByVal Value As String)
            mvarApplicationExeFileName = Value
        End Set
    End Property

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnMoveUp.Text = Chr(233)
        btnMoveDown.Text = Chr(234)
    End Sub

#End Region

#Region " Form Events "

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If PromptToSaveWpxIfDirty Then
            e.Cancel = True
        End If
    End Sub

#End Region

#Region " Public Interface "

    ''' <summary>
    ''' Returns the load error message, or an unset string when nothing was loaded or loading
    ''' worked. When an error occurs without auto-run, it is shown and returned before the dirty
    ''' flag is cleared. With auto-run, the error is not shown and execution goes on, so the batch
    ''' may still run on an empty list.
    ''' </summary>
    Public Function Initialize(ByVal strWpxFileName As String, ByVal boolAutoRun As Boolean, ByVal strApplicationExeFileName As String, ByVal strApplicationTitle As String) As String
        Dim strErrMsg As String

        gOemEdition.ApplicationTitle = strApplicationTitle
        Me.Text = strApplicationTitle & " - Batch File Utility"

        ApplicationExeFileName = strApplicationExeFileName

        ResetUtility()
        If strWpxFileName <> "" Then
            strErrMsg = OpenWpxFile(strWpxFileName)
            If strErrMsg <> "" And Not boolAutoRun Then
                MessageBox.Show(strErrMsg, "Unable to Load File", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return strErrMsg
            End If
        End If

        IsDirty = False

        If boolAutoRun Then
            ' The batch runs only if the Run menu item is enabled, which mnuRun_Click sets from
            ' whether the list has any items.
            If mnuRunRunBatchFile.Enabled Then
                RunBatch(True)
            End If
        End If

        Return strErrMsg
    End Function

    ''' <summary>
    ''' Empties the list and disables the item buttons; WpxFileName is kept, so later dialogs still
    ''' suggest the last file name.
    ''' </summary>
    Private Sub ResetUtility()
        lbxItems.Items.Clear()
        EnableControls()

        IsDirty = False
    End Sub

    ''' <summary>
    ''' Writes the same wputilities/moduledata/files structure that LoadWpxFile reads back, one file
    ''' element per list entry, in list order. If the file cannot be created, it returns a message
    ''' and leaves the dirty flag alone. On success it ends without a Return, so it yields Nothing,
    ''' which equals "" in the callers' string checks.
    ''' </summary>
    Public Function SaveWpxFile(ByVal strWpxFileName As String) As String
        Dim objFile As System.IO.TextWriter

        Try
            objFile = System.IO.File.CreateText(strWpxFileName)
        Catch ex As Exception
            Return "Unable to save to '" & strWpxFileName & ": " & ex.Message
        End Try

        objFile.WriteLine("<?xml version=""1.0""?>")
        objFile.WriteLine("<wputilities version=""2.0"" xmlns=""WphFile.xsd"" >")
        objFile.WriteLine("    <moduledata module=""batchfile"" version=""2.0"">")
        objFile.WriteLine("        <files>")

        For Each strItem As String In lbxItems.Items
            Dim strFileName As String = DisplayTextToFileName(strItem)
            ' The path is escaped with StrXml so that quotes or ampersands in it cannot break the
            ' attribute.
            objFile.WriteLine("            <file filename=""" & Aldenor.Types.SwString.StrXml(strFileName) & """ />")
        Next

        objFile.WriteLine("        </files>")
        objFile.WriteLine("    </moduledata>")
        objFile.WriteLine("</wputilities>")

        objFile.Close()

        IsDirty = False
    End Function

    Public Function LoadWpxFile(ByVal strWpxFileName As String) As String
        Dim strErrMsg As String
        Dim objReader As New Aldenor.Xml.SwXmlReader
        Dim objXmlDoc As System.Xml.XmlDocument
        Dim objModuleDataNode As System.Xml.XmlElement
        Dim objFilesNode As System.Xml.XmlElement
        Dim strFileName As String
        Dim objFile As System.Xml.XmlElement

        ' Validation against the schema comes first, and the list is cleared only after it passes,
        ' so a rejected file leaves the current entries in place.
        objXmlDoc = objReader.LoadAndValidate(strWpxFileName, "WphFile.xsd", System.Reflection.Assembly.GetCallingAssembly, strErrMsg)
        If strErrMsg <> "" Then
            Return "Unable to load '" & strWpxFileName & "': " & strErrMsg
        End If

        'get module node
        lbxItems.Items.Clear()
        objModuleDataNode = Aldenor.Xml.SwXml.FindChildElementByName(objXmlDoc.DocumentElement, _
            "moduledata", False)
        ' A missing moduledata or files element is not an error; the result is just an empty list.
        If Not objModuleDataNode Is Nothing Then

            'get files node
            objFilesNode = Aldenor.Xml.SwXml.FindChildElementByName(objModuleDataNode, "files", False)
            If Not objFilesNode Is Nothing Then

                'get files
                For Each objFile In Aldenor.Xml.SwXml.GetChildElements(objFilesNode)
                    strFileName = Aldenor.Xml.SwXml.GetAttributeValue(objFile, "filename", "")
                    ' File elements with no filename attribute, or an empty one, are skipped
                    ' without notice.
                    If strFileName <> "" Then
                        lbxItems.Items.Add(FileNameToDisplayText(strFileName))
                    End If
                Next objFile

            End If

        End If

        'make sure first item is selected
        If lbxItems.Items.Count > 0 Then
            lbxItems.SelectedIndex = 0
        End If

        EnableControls()

        Return strErrMsg
    End Function

#End Region

#Region " mnuFile_Popup "

    Private Sub mnuFile_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile.Popup
        ' Save is offered only when there is at least one entry, because saving an empty list is
        ' not allowed from this menu.
        mnuFileSaveWpx.Enabled = (lbxItems.Items.Count > 0)
    End Sub

#End Region

#Region " mnuFileNew_Click "

    Private Sub mnuFileNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        If PromptToSaveWpxIfDirty Then
            Exit Sub
        End If

        ResetUtility()
    End Sub

#End Region

#Region " mnuFileOpenWpx_Click "

    ''' <summary>
    ''' WpxFileName changes only when loading succeeds, so after a failed open the previous name is
    ''' still offered as the default.
    ''' </summary>
    Private Function OpenWpxFile(ByVal strWpxFileName As String) As String
        Dim strErrMsg As String

        strErrMsg = LoadWpxFile(strWpxFileName)
        If strErrMsg = "" Then
            WpxFileName = strWpxFileName
        End If

        Return strErrMsg
    End Function

    Private Sub mnuFileOpenWpx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileOpenWpx.Click
        Dim objOpenFile As New System.Windows.Forms.OpenFileDialog
        Dim strErrMsg As String

        If PromptToSaveWpxIfDirty Then
            Exit Sub
        End If

        ' The list is cleared before the dialog opens, so cancelling the dialog leaves an empty
        ' list even though the prompt has already passed.
        ResetUtility()

        objOpenFile.FileName = WpxFileName
        objOpenFile.Title = "Open " & gOemEdition.ApplicationTitle & " File"
        objOpenFile.Filter = gOemEdition.ApplicationTitle & " File (*.Wph)|*.Wph"
        If objOpenFile.ShowDialog = DialogResult.OK Then
            strErrMsg = OpenWpxFile(objOpenFile.FileName)
        End If

        If strErrMsg <> "" Then
            MessageBox.Show(strErrMsg, "Unable to Load File", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

#End Region

#Region " mnuFileSaveWpx_Click "

    ''' <summary>
    ''' Lets PromptToSaveWpxIfDirty learn whether the save it started was cancelled or failed, since
    ''' an event handler cannot return a value.
    ''' </summary>
    Private Class FileSaveWpxEventArgs
        Inherits System.EventArgs

        Public WasCancelled As Boolean
    End Class

    ''' <summary>
    ''' Returns True when the caller should abandon its action. Yes runs the save handler and passes
    ''' on its outcome, No discards the changes, and Cancel aborts. When the list is not dirty, it
    ''' returns False without asking.
    ''' </summary>
    Private Function PromptToSaveWpxIfDirty() As Boolean
        If IsDirty Then
            Select Case MessageBox.Show("Do you want to save your changes?", "Save Changes?", _
                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    Dim objResult As New FileSaveWpxEventArgs
                    mnuFileSaveWpx_Click(Me, objResult)
                    Return objResult.WasCancelled
                Case DialogResult.No
                    Return False
                Case DialogResult.Cancel
                    Return True
            End Select
        End If

        Return False
    End Function

    ''' <summary>
    ''' Called both by the menu, with plain EventArgs, and by PromptToSaveWpxIfDirty, with
    ''' FileSaveWpxEventArgs. The type checks below set WasCancelled only in the second case, so
    ''' that a cancelled dialog or a failed save stops the New, Open, Exit or close that asked for
    ''' it.
    ''' </summary>
    Private Sub mnuFileSaveWpx_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileSaveWpx.Click
        Dim objSaveFile As New System.Windows.Forms.SaveFileDialog
        Dim strErrMsg As String

        objSaveFile.Filter = gOemEdition.ApplicationTitle & " File (*.Wph)|*.Wph"
        objSaveFile.Title = "Save " & gOemEdition.ApplicationTitle & " File"
        objSaveFile.FileName = WpxFileName
        If objSaveFile.ShowDialog = DialogResult.OK Then
            strErrMsg = SaveWpxFile(objSaveFile.FileName)
            If strErrMsg = "" Then
                WpxFileName = objSaveFile.FileName
            End If
        Else
            If e.GetType Is GetType(FileSaveWpxEventArgs) Then
                CType(e, FileSaveWpxEventArgs).WasCancelled = True
            End If
        End If

        If strErrMsg <> "" Then
            MessageBox.Show(strErrMsg, "Unable to Save File", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            If e.GetType Is GetType(FileSaveWpxEventArgs) Then
                CType(e, FileSaveWpxEventArgs).WasCancelled = True
            End If
        End If
    End Sub

#End Region

#Region " mnuFileExit_Click "

    Private Sub mnuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        If PromptToSaveWpxIfDirty Then
            Exit Sub
        End If

        Me.Close()
    End Sub

#End Region

#Region " menu run e.g. batchFile,package defenition  & mnuRunruBatchFile_Click"

    ''' <summary>
    ''' Runs when the Run menu is clicked and refreshes whether running is allowed from the current
    ''' item count.
    ''' </summary>
    Private Sub mnuRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRun.Click
        mnuRunRunBatchFile.Enabled = (lbxItems.Items.Count > 0)
    End Sub

    ''' <summary>
    ''' Each entry is started with Shell and waiting enabled, so the files run one after another in
    ''' list order, and the next starts only after the previous process exits. The command line is
    ''' the executable path, then the quoted file path, then the argument WpuMisc.GetUtilityCmdArg
    ''' returns for that file.
    ''' </summary>
    Private Sub RunBatch(ByVal boolAutoRun As Boolean)
        For Each strDisplayText As String In lbxItems.Items
            Dim strFileName As String = DisplayTextToFileName(strDisplayText)
            Dim strRunCmd As String = ApplicationExeFileName & " """ & strFileName & """ " & _
                    WpuMisc.GetUtilityCmdArg(strFileName)
            Shell(strRunCmd, AppWinStyle.NormalFocus, True)
        Next

        ' An auto-run from Initialize skips the completion message so that it needs no user
        ' interaction.
        If Not boolAutoRun Then
            MessageBox.Show("Batch File Completed", gOemEdition.ApplicationTitle, MessageBoxButtons.OK)
        End If
    End Sub

    Private Sub mnuRunRunBatchFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRunRunBatchFile.Click
        RunBatch(False)
    End Sub

#End Region

#Region " File/Title Conversion "

    Private Function FileNameToDisplayText(ByVal strFileName As String) As String
        Return WpuMisc.GetUtilityName(strFileName) & STR_LISTBOXSEP & strFileName
    End Function

    ''' <summary>
    ''' For example, with a six-character utility name, InStr returns 7 (it is 1-based), and Mid
    ''' starts at 7 plus the separator length, which is the first character of the path. Text
    ''' without the separator is returned unchanged.
    ''' </summary>
    Private Function DisplayTextToFileName(ByVal strDisplayText As String) As String
        Dim intIndex As Integer

        intIndex = InStr(strDisplayText, STR_LISTBOXSEP)
        If intIndex > 0 Then
            Return Mid(strDisplayText, intIndex + Len(STR_LISTBOXSEP))
        Else
            Return strDisplayText
        End If
    End Function

#End Region

#Region " Listbox actions "

    ''' <summary>
    ''' All three buttons are disabled first and then re-enabled by position. For example, with
    ''' three items and index 2 selected, Remove and Up are enabled and Down stays disabled. The
    ''' move handlers rely on this to keep their neighbour index in range.
    ''' </summary>
    Private Sub EnableControls()
        btnRemoveItem.Enabled = False
        btnMoveUp.Enabled = False
        btnMoveDown.Enabled = False

        If lbxItems.Items.Count = 0 OrElse lbxItems.SelectedIndex = -1 Then
            ' nothing selected
            Exit Sub
        End If

        btnRemoveItem.Enabled = True

        If lbxItems.SelectedIndex <> 0 Then
            btnMoveUp.Enabled = True
        End If

        If lbxItems.SelectedIndex <> (lbxItems.Items.Count - 1) Then
            btnMoveDown.Enabled = True
        End If
    End Sub

    Private Sub lbxItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxItems.SelectedIndexChanged
        ' Keeps button states in step with every selection change, including ones made by code in
        ' the handlers below.
        EnableControls()
    End Sub

#End Region

#Region " Adding/Removing Items "

    Private Sub btnAddItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddItem.Click
        Dim objFileDialog As New System.Windows.Forms.OpenFileDialog
        Dim strDisplayText As String

        objFileDialog.FileName = ""
        objFileDialog.Title = "Select " & gOemEdition.ApplicationTitle & " File"
        objFileDialog.Filter = "All Utility Files (*.wp?)|*.wp?|Station Status Report (*.wpq)|*.wpq|Backup and Transport (*.wpb)|*.wpb|Data Collection (*.wpc)|*.wpc|Report Generator (*.wpr)|*.wpr|Batch File (*.wph)|*.wph"

        If objFileDialog.ShowDialog() = DialogResult.OK Then
            strDisplayText = FileNameToDisplayText(objFileDialog.FileName)
            lbxItems.Items.Add(strDisplayText)
            ' The new entry is appended at the end and selected, so Move Up can place it straight
            ' away.
            lbxItems.SelectedIndex = lbxItems.Items.Count - 1
            EnableControls()

            IsDirty = True
        End If

        objFileDialog.Dispose()
    End Sub

    Private Sub btnRemoveItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveItem.Click
        Dim intIndex As Integer

        intIndex = lbxItems.SelectedIndex
        ' This assumes an item is selected, which EnableControls guarantees by disabling Remove
        ' when SelectedIndex is -1.
        lbxItems.Items.RemoveAt(intIndex)
        If lbxItems.Items.Count > 0 Then
            ' The same position stays selected, clamped to the new last item. For example,
            ' removing index 2 of 3 leaves 2 items and selects Min(2, 1) = 1.
            lbxItems.SelectedIndex = Math.Min(intIndex, lbxItems.Items.Count - 1)
        End If

        IsDirty = True

        EnableControls()
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        Dim intIndex As Integer
        Dim strString1 As String
        Dim strString2 As String

        ' Swaps the selected entry with the one above it and keeps the moved entry selected. Move
        ' Up is enabled only when the index is not 0, so intIndex - 1 is valid.
        intIndex = lbxItems.SelectedIndex
        strString1 = lbxItems.SelectedItem
        strString2 = lbxItems.Items(intIndex - 1)
        lbxItems.Items(intIndex) = strString2
        lbxItems.Items(intIndex - 1) = strString1
        lbxItems.SelectedIndex = intIndex - 1

        IsDirty = True

        EnableControls()
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        Dim intIndex As Integer
        Dim strString1 As String
        Dim strString2 As String

        ' The mirror of Move Up: Move Down is disabled on the last item, so intIndex + 1 stays
        ' within the list.
        intIndex = lbxItems.SelectedIndex
        strString1 = lbxItems.SelectedItem
        strString2 = lbxItems.Items(intIndex + 1)
        lbxItems.Items(intIndex) = strString2
        lbxItems.Items(intIndex + 1) = strString1
        lbxItems.SelectedIndex = intIndex + 1

        IsDirty = True

        EnableControls()
    End Sub

#End Region

End Class
