' Lets the user pick a drawing file from a library folder, filtering the files by a property code
' string chosen in the SystemProperties control. Initialize, or a change of folder, first offers
' to convert tilde-named legacy files, then builds a cached list of ListViewItems from a
' per-folder index database. That list is kept in SystemItemCollection and refiltered into
' lvSystems whenever the filter changes, with no rereading of files. Selecting an item shows its
' properties and enables the buttons; Insert stores the full path in SelectedFile and hides the
' form so the caller can read it.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Types

Public Class frmLibrarySystemSelect

#Region " Constructor "
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

#End Region

    Public Property DsGlobals() As DsGlobals
        Get
            Return mvarDsGlobals
        End Get
        Set(ByVal Value As DsGlobals)
            mvarDsGlobals = Value
        End Set
    End Property
    Private mvarDsGlobals As DsGlobals

    Private Property SystemItemCollection() As Collection
        Get
            Return mvarSystemItemCollection
        End Get
        Set(ByVal Value As Collection)
            mvarSystemItemCollection = Value
        End Set
    End Property
    Private mvarSystemItemCollection As Collection

    Public Property SelectedFile() As String
        Get
            Return mvarSelectedFile
        End Get
        Set(ByVal Value As String)
            mvarSelectedFile = Value
        End Set
    End Property
    Private mvarSelectedFile As String

    ''' <summary>
    ''' Restores saved dialog settings, so DsGlobals must already be set through Initialize before
    ''' the form is shown.
    ''' </summary>
    Private Sub frmLibrarySystemSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        DsGlobals.LoadDialogParametersFromIni(Me)

    End Sub

    ''' <summary>
    ''' Must run before the form is shown: it sets the shared globals and the starting folder,
    ''' resets the filter control, then indexes the folder and fills the list, in that order.
    ''' </summary>
    Public Sub Initialize(ByVal dsGlobals As DsGlobals)

        Me.DsGlobals = dsGlobals
        fnbLibraryPath.FolderName = dsGlobals.Application.LibraryPath

        SystemProperties.Initialize(Me.DsGlobals, "")

        IndexLibraryFolder()
        PopulateSystemListView()

    End Sub

    Private Sub fnbLibraryPath_FolderNameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fnbLibraryPath.FolderNameChanged

        IndexLibraryFolder()
        PopulateSystemListView()

    End Sub

    Private Sub SystemProperties_PropertyValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemProperties.PropertyValueChanged

        PopulateSystemListView()

    End Sub

    Private Sub SystemProperties_CategoryChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SystemProperties.CategoryChanged

        PopulateSystemListView()

    End Sub

    ''' <summary>
    ''' Rebuilds SystemItemCollection with one item per .vsd file, holding the file's property code
    ''' string in Tag and its category name as a subitem. Code strings are taken from the index
    ''' database when the recorded write time still matches the file; otherwise they are read from
    ''' the file and written back to the index.
    ''' </summary>
    Private Sub IndexLibraryFolder()

        Dim strMessage As String
        Dim strSystemFileDirectory As String
        Dim acd As Aldenor.Data.SwDbConnection
        Dim adc As Aldenor.Data.SwDbCommand
        Dim strFileArray() As String
        Dim strSql As String
        Dim strFullFileName As String
        Dim lvi As ListViewItem
        Dim strPropertyCodeString As String
        Dim blnRefreshProperties As Boolean
        Dim dtCurrentFileWriteTime As Date
        Dim dtSavedWriteTime As Date
        Dim dt As DataTable
        Dim swt As Aldenor.Data.SwLookupTable
        Dim dr As DataRow

        ' Runs before the file listing so that any legacy files renamed here are listed under
        ' their new names.
        strMessage = UpdateFileNamesFromDs2002()

        SystemItemCollection = New Collection

        strFileArray = SwDirectory.DirectoryGetFiles(fnbLibraryPath.FolderName, "*.vsd")
        ' With no files the collection stays empty, so PopulateSystemListView shows nothing.
        If strFileArray Is Nothing Then
            Exit Sub
        End If

        strSystemFileDirectory = fnbLibraryPath.FolderName & "DS Library File Index.mdb"
        ' When the folder has no index yet, a blank template database from the application's
        ' Templates\Databases folder is copied in first.
        If Not SwFile.FileExists(strSystemFileDirectory) Then
            strFullFileName = SwFile.ApplicationPathWithTrailingSlash() & "Templates\Databases\DS Library File Index.mdb"
            strMessage = SwFile.FileCopy(strFullFileName, strSystemFileDirectory, True)
        End If

        strMessage = ""
        acd = New Aldenor.Data.SwDbConnection(strSystemFileDirectory)
        adc = acd.Open(strMessage)

        'Get the index for this directory
        strSql = "SELECT * FROM DSLibraryFileIndex"
        swt = Nothing
        ' If the database cannot be opened or queried, swt stays Nothing and every file's
        ' properties are read directly from the file, with nothing stored.
        If Not adc Is Nothing Then
            dt = adc.ExecuteDataTable(strSql, "Index", strMessage)
            If Not dt Is Nothing Then
                swt = New SwLookupTable(dt)
            End If
        End If

        For Each strFullFileName In strFileArray

            lvi = New ListViewItem(SwFile.FileSpecFileName(strFullFileName))

            'Determine the properties of the symbol.  In other words, look in the index and see if we have this file and its properties.
            'If the file has changed, just skip it.  We will get the propoerties fresh from the symbol
            'If file is record is there, return its property for our matching until
            Debug.WriteLine(Now & vbTab & "Getting properties for " & strFullFileName)

            blnRefreshProperties = False
            strPropertyCodeString = String.Empty
            dr = Nothing
            If swt Is Nothing Then
                blnRefreshProperties = True
            Else
                dr = swt.FindRowCaseInsensitive("FileName", SwFile.FileSpecFileName(strFullFileName), strMessage)
                If Not dr Is Nothing Then
                    ' Both times are cut to whole seconds so that sub-second differences between
                    ' the stored date and the file system time do not count as a change.
                    dtSavedWriteTime = SwDate.RoundDownToNearestSecond(SwDataRow.GetDateValue(dr, "LastModifiedDate"))
                    dtCurrentFileWriteTime = SwDate.RoundDownToNearestSecond(System.IO.File.GetLastWriteTime(strFullFileName))
                    If Date.Equals(dtSavedWriteTime, dtCurrentFileWriteTime) Then
                        strPropertyCodeString = SwDataRow.GetStringValue(dr, "PropertyCodeString", "", "")
                        blnRefreshProperties = False
                    Else
                        blnRefreshProperties = True
                    End If
                Else
                    ' The current write time is kept here because the new index row below needs
                    ' it.
                    dtCurrentFileWriteTime = SwDate.RoundDownToNearestSecond(System.IO.File.GetLastWriteTime(strFullFileName))
                    blnRefreshProperties = True
                End If
            End If

            If blnRefreshProperties Then
                ' Reading the custom property from the file is the slow path that the index avoids
                ' for unchanged files.
                strPropertyCodeString = SwOleFileProperties.GetCustomPropertyValueString(strFullFileName, "Ds.System.PropertyCodeString")
                'Store the property code string in the index
                If Not swt Is Nothing Then
                    ' An existing row whose date no longer matches is updated by its ID; a file
                    ' not yet in the index gets a new row.
                    If Not dr Is Nothing Then
                        'Update the file
                        strSql = "UPDATE DSLibraryFileIndex" & _
                                " SET  LastModifiedDate = " & SwString.StrSqlParam(dtCurrentFileWriteTime, True, False) & _
                                " PropertyCodeString = " & SwString.StrSqlParam(strPropertyCodeString, True) & _
                                " WHERE ID = " & SwDataRow.GetIntegerValue(dr, "ID", 0, 0)
                    Else
                        'Add the file to the index
                        strSql = "INSERT INTO DSLibraryFileIndex (FileName, LastModifiedDate, PropertyCodeString) VALUES ( " & _
                                SwString.StrSqlParam(SwFile.FileSpecFileName(strFullFileName), False) & _
                                SwString.StrSqlParam(dtCurrentFileWriteTime, True, False) & _
                                SwString.StrSqlParam(strPropertyCodeString, True) & ")"
                    End If
                    adc.ExecuteNonQuery(strSql, strMessage)
                End If
            End If

            lvi.SubItems.Add(SystemProperties.GetCategoryName(strPropertyCodeString))
            ' PopulateSystemListView reads this Tag back to decide whether the item passes the
            ' current filter.
            lvi.Tag = strPropertyCodeString

            SystemItemCollection.Add(lvi)

        Next

        acd.Close()

    End Sub

    ''' <summary>
    ''' Refills lvSystems from the cached items without touching the disk, then clears the details
    ''' pane and disables both buttons because no item is selected after a refill.
    ''' </summary>
    Private Sub PopulateSystemListView()

        Dim strPropertyCodeString As String
        Dim lvi As ListViewItem

        lvSystems.Items.Clear()
        If Not (SystemItemCollection Is Nothing OrElse SystemItemCollection.Count <= 0) Then

            strPropertyCodeString = SystemProperties.PropertyCodeString

            For Each lvi In SystemItemCollection
                If PropertyStringsMatch(CStr(lvi.Tag), strPropertyCodeString) Then
                    ' Items are reused on every refill, so any earlier selection is cleared before
                    ' they are re-added.
                    lvi.Selected = False
                    lvSystems.Items.Add(lvi)
                End If
            Next

        End If

        rtfFileProperties.Rtf = String.Empty
        btnInsertSystem.Enabled = False
        btnEditProperties.Enabled = False

    End Sub

    ''' <summary>
    ''' The first two characters are the category and must match exactly; each later character of
    ''' the match string must equal the file's character at that position or be "A" for any. For
    ''' example, file "PU12B" passes match "PUA2A" (A, 2=2, A) but fails "PU13", because 3 differs
    ''' from 2 at position 4.
    ''' </summary>
    Private Function PropertyStringsMatch( _
		   ByVal strFilePropertyString As String, _
		   ByVal strMatchToPropertyString As String) As Boolean

        'See if the file and match to property strings match
        'The strings match if the categories match and props in match to arre A (any) or same as props in file

        Dim intIndex As Integer
        Dim strChar As String
        Dim strMatchToChar As String

        'If blank, match anything
        If strMatchToPropertyString.Length = 0 Then Return True

        'If blank, cannot match to anything
        If strFilePropertyString.Length = 0 Then Return False

        'The first two characters represent the category.  If no match, exit
        If SwString.StrLeft(strFilePropertyString, 2) <> SwString.StrLeft(strMatchToPropertyString, 2) Then Return False

        'See if all properties in the match string match the symbol
        For intIndex = 3 To strMatchToPropertyString.Length
            strChar = Mid(strFilePropertyString, intIndex, 1)
            strMatchToChar = Mid(strMatchToPropertyString, intIndex, 1)
            If strMatchToChar = "A" OrElse strMatchToChar = strChar Then
                'See the next char in the String
            Else
                Return False
            End If
        Next

        Return True

    End Function

    Private Sub lvSystems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSystems.SelectedIndexChanged

        ' Static, so one properties form is created on the first selection and reused for later
        ' selections to produce the RTF text.
        Static frmDsSystemProperties As frmDsSystemProperties

        Dim lvi As ListViewItem
        Dim strFileName As String
        Dim objException As System.Exception

        If lvSystems.SelectedItems.Count = 0 Then
            rtfFileProperties.Rtf = String.Empty
            btnInsertSystem.Enabled = False
            btnEditProperties.Enabled = False
            Exit Sub
        End If

        lvi = lvSystems.SelectedItems(0)
        strFileName = lvi.Text

        If frmDsSystemProperties Is Nothing Then frmDsSystemProperties = New frmDsSystemProperties
        frmDsSystemProperties.Initialize(DsGlobals, fnbLibraryPath.FolderName & "\" & strFileName, 1)
        Try
            ' Any failure while building the RTF text is swallowed, leaving the pane as it was,
            ' and the buttons are still enabled.
            rtfFileProperties.Rtf = frmDsSystemProperties.GetPropertiesForRtfDisplay()
        Catch objException
        End Try
        btnInsertSystem.Enabled = True
        btnEditProperties.Enabled = True

    End Sub

    Private Sub btnInsertSystem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsertSystem.Click

        DsGlobals.SaveDialogParametersToIni(Me)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Hide rather than Close keeps the form alive, so the caller can read SelectedFile after
        ' the dialog returns.
        SelectedFile = fnbLibraryPath.FolderName & "\" & lvSystems.SelectedItems(0).Text
        Me.Hide()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Settings are saved on cancel as well, so the next opening restores them either way.
        DsGlobals.SaveDialogParametersToIni(Me)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()

    End Sub

    Private Sub btnEditProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditProperties.Click

        'Go to edit mode

        Dim frmDsSystemProperties As New frmDsSystemProperties

        frmDsSystemProperties.Initialize(DsGlobals, fnbLibraryPath.FolderName & "\" & lvSystems.SelectedItems(0).Text, 1)

        ' After a confirmed edit the file's write time has changed, so calling the folder-changed
        ' handler reindexes the folder and refreshes the list with the new properties.
        If frmDsSystemProperties.ShowDialog() = System.Windows.Forms.DialogResult.OK Then fnbLibraryPath_FolderNameChanged(Nothing, Nothing)

        frmDsSystemProperties.Dispose()

    End Sub

    ''' <summary>
    ''' Detects a legacy library, meaning any .vsd name containing "~", and with the user's consent
    ''' moves the leading code out of each such name into a custom property. The remainder after the
    ''' tilde becomes both the new file name and the summary title. The returned string is always
    ''' empty.
    ''' </summary>
    Private Function UpdateFileNamesFromDs2002() As String

        Dim fLegacyLibrary As Boolean
        Dim intIndex As Integer
        Dim strOriginalFileName As String
        Dim strFileOnly As String
        Dim strSystemName As String
        Dim strMatch As String
        Dim osf As SwOleFileProperties
        Dim strReturn As String
        Dim strFileArray() As String

        'Determine if this is a 2002 library
        strFileArray = SwDirectory.DirectoryGetFiles(fnbLibraryPath.FolderName, "*.vsd")
        If strFileArray Is Nothing Then Return String.Empty

        'Look for a filename with ~, the kewy varaible
        For Each strMatch In strFileArray
            If InStr(strMatch, "~") > 0 Then
                fLegacyLibrary = True
                Exit For
            End If
        Next
        If Not fLegacyLibrary Then Return String.Empty

        'It is a file that needs to be updated.  Ask the user if they want us to do it.
        If MessageBox.Show("The Library folder seems to contain files that were named with Designer Suite 2002, which prefixed the file name with information about the type and properties of the system.  Designer Suite 2005 stores this information in the file itself.  Do you want to update and rename the files in this directory?", "Designer Suite 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
            Return String.Empty
        Else
            ' DoEvents lets the wait cursor appear before the per-file loop starts.
            Cursor = Cursors.WaitCursor
            System.Windows.Forms.Application.DoEvents()
            'Loop thrugh and fix the file name and file summary title for each file
            For Each strMatch In strFileArray
                strOriginalFileName = SwFile.FileSpecFileName(strMatch)
                intIndex = InStr(strOriginalFileName, "~")
                If intIndex = 0 Then Continue For
                ' Takes the part before the tilde minus its last three characters. For
                ' "ABXY123~Pump.vsd" the tilde is at position 8, so 8-1-3=4 characters give "ABXY"
                ' as the code, and "Pump.vsd" becomes the new name.
                strSystemName = SwString.StrLeft(strOriginalFileName, intIndex - 1 - 3)
                strFileOnly = Mid(strOriginalFileName, intIndex + 1)
                ' The properties are written before the rename, while the file still has its
                ' original path.
                SwOleFileProperties.SetCustomPropertyValue(strMatch, "Ds.System.PropertyCodeString", strSystemName)
                osf = New SwOleFileProperties()
                osf.OpenFile(strMatch, False)
                osf.SummaryProperties.Title = strFileOnly
                osf.SaveFile()
                osf.CloseFile()
                strReturn = SwFile.FileRename(strMatch, SwFile.FileSpecPath(strMatch, True) & strFileOnly, False)
                ' A rename error asks whether to continue; answering No stops the remaining files
                ' without the completion message.
                If strReturn <> "" Then
                    Cursor = Cursors.Default
                    If MessageBox.Show(strReturn & ".  Continue with other files?", "Designer Suite 2005", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then Return String.Empty
                    Cursor = Cursors.WaitCursor
                End If
            Next
            MessageBox.Show("The files have been updated.", "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Cursor = Cursors.Default
            Return String.Empty
        End If

    End Function

End Class
