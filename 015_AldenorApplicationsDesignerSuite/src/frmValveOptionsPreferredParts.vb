' Lets the user choose which valve bodies, actuators and valve assemblies are flagged as preferred
' (top) parts, then saves that choice. Initialize loads one DataTable per part category from the
' parts database and binds whichever category's radio button is checked to the grid. The user
' checks rows or imports a list from a text file, and these edits change only the in-memory
' tables. OK writes the flagged part numbers to the database, to the preferred-parts text file and
' to the application's cached tables. The shared SynchPreferredPartsToDatabase applies an existing
' text file to the database without opening the form.
Option Explicit On
Option Strict On

Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Windows.Forms.SwForm
Imports Aldenor.Windows.Forms.SwDataGridView

Public Class frmValveOptionsPreferredParts

#Region " Enums "
    ''' <summary>
    ''' The non-zero values double as indexes into mvarPartsDataTables, so their numbers must stay 1
    ''' to 3 and match the slots used by the loops below.
    ''' </summary>
    Public Enum PartsTableType
        None = 0
        ValveBodies = 1
        Actuators = 2
        ValveAssemblies = 3
    End Enum
#End Region ' Enums

#Region " Member Variables "
    Private mvarOptionsForm As frmValveOptions
    ''' <summary>
    ''' Four slots indexed by PartsTableType. Slot 0 (None) is never loaded, and a slot stays
    ''' Nothing until its category has been loaded without error.
    ''' </summary>
    Private mvarPartsDataTables(3) As DataTable
#End Region ' Member Variables

#Region " Public Properties "
    Public Property OptionsForm() As frmValveOptions
        Get
            Return mvarOptionsForm
        End Get
        Set(ByVal value As frmValveOptions)
            mvarOptionsForm = value
        End Set
    End Property
    Default Public Property PartsDataTables(ByVal index As Integer) As DataTable
        Get
            Return mvarPartsDataTables(index)
        End Get
        Set(ByVal value As System.Data.DataTable)
            mvarPartsDataTables(index) = value
        End Set
    End Property
    ''' <summary>
    ''' Checks the radio buttons in a fixed order and returns the first one that is checked, or None
    ''' when none is. Callers use the result as an index into PartsDataTables.
    ''' </summary>
    Public ReadOnly Property CurrentPartsTable() As PartsTableType
        Get
            If optValveBodies.Checked Then
                Return PartsTableType.ValveBodies
            ElseIf optActuators.Checked Then
                Return PartsTableType.Actuators
            ElseIf optValveAssemblies.Checked Then
                Return frmValveOptionsPreferredParts.PartsTableType.ValveAssemblies
            Else
                Return PartsTableType.None
            End If
        End Get
    End Property
#End Region ' Public Properties

#Region " Form Events "
    Private Sub frmOptionsColumnOrder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MakeLastColumnFill(dgvPreferredParts)

    End Sub ' frmOptionsColumnOrder_Load
    ''' <summary>
    ''' Hide keeps the form object and its loaded tables alive. Checkbox changes made before Cancel
    ''' stay in those tables, because a later Initialize does not force a reload.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Hide()

    End Sub ' btnCancel_Click
#End Region ' Form Events

#Region " Initialization "

    ''' <summary>
    ''' Loads the three categories in order and skips the remaining loads after the first error. For
    ''' example, if valve bodies fail, actuators and assemblies are not queried here. Checking the
    ''' assemblies button then binds the grid through its CheckedChanged handler, which loads that
    ''' table again on demand if it is still missing.
    ''' </summary>
    Public Function Initialize(ByVal frmOptions As frmValveOptions) As String
        '-----------------------------------------------------------------------
        'Returns: String: '' if no error, else error message
        '-----------------------------------------------------------------------
        Dim strError As String
        strError = String.Empty

        OptionsForm = frmOptions

        strError = Me.LoadPartsTable(PartsTableType.ValveBodies)
        If strError = String.Empty Then strError = Me.LoadPartsTable(PartsTableType.Actuators)
        If strError = String.Empty Then strError = Me.LoadPartsTable(PartsTableType.ValveAssemblies)
        optValveAssemblies.Checked = True

        If OptionsForm.StandAloneValveSizer Then
            Me.Text = "Edit Preferred Parts List"
            lblHeading1.Text = "Check the parts to show when the ""Show Only Preferred Parts"" checkbox is selected."
        Else
            Me.Text = "Edit Top Parts List"
            lblHeading1.Text = "Check the parts to show when the ""Show Only Top Parts"" checkbox is selected."
        End If

        Return strError

    End Function ' Initialize

    Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click
        Dim strError As String = String.Empty

        ' The wait cursor and DoEvents let the cursor repaint before the database and file updates
        ' block the UI thread.
        Cursor = Cursors.WaitCursor
        Application.DoEvents()

        strError = UpdatePreferredPartsFlagEverywhere()

        Cursor = Cursors.Default
        Application.DoEvents()

        ' On any error the dialog stays open, so the user can retry without losing the checked
        ' rows.
        If Not strError = String.Empty Then
            MessageBox.Show("Unable to save preferred parts: " & strError, OptionsForm.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        DialogResult = System.Windows.Forms.DialogResult.OK
        Hide()

    End Sub

    ''' <summary>
    ''' Returns the cached table unless boolForceReload is set. For Actuators the query is "SELECT
    ''' Parts.MfgPartNumber, Description, IsTopPart FROM Parts_Actuators LEFT JOIN Parts ON
    ''' Parts_Actuators.MfgPartNumber = Parts.MfgPartNumber ORDER BY Parts.MfgPartNumber".
    ''' </summary>
    Private Function LoadPartsTable(ByVal intTable As PartsTableType, Optional ByVal boolForceReload As Boolean = False) As String
        '-----------------------------------------------------------------------
        'Returns: String: '' if ok, else error message
        '-----------------------------------------------------------------------
        Dim strError As String = String.Empty

        ' Without an options form there is no database path, so the load is skipped and reported
        ' as success.
        If OptionsForm Is Nothing Then Return String.Empty

        If boolForceReload OrElse PartsDataTables(intTable) Is Nothing Then
        Else
            Return strError
        End If

        HourglassOn(Me)

        Dim strSql As String = String.Empty
        Dim strTable As String = String.Empty
        Select Case intTable
            Case PartsTableType.ValveBodies
                strTable = "Parts_ValveBodies"
            Case PartsTableType.Actuators
                strTable = "Parts_Actuators"
            Case PartsTableType.ValveAssemblies
                strTable = "qryParts_ValveAssembliesEx"
        End Select
        strSql = "SELECT Parts.MfgPartNumber, Description, IsTopPart FROM " & strTable & " LEFT JOIN Parts ON " & strTable & ".MfgPartNumber = Parts.MfgPartNumber ORDER BY Parts.MfgPartNumber"

        Dim DbConnection As New SwDbConnection(OptionsForm.DsGlobals.Application.PartsDatabasePath)
        Dim Table As DataTable = DbConnection.ExecuteDataTable(strSql, "Parts", strError)

        ' When no table comes back, any table loaded earlier stays in its slot and the error
        ' string is returned.
        If Table Is Nothing Then
            ' Leave anything already in PartsDataTable here
        Else
            PartsDataTables(intTable) = Table
        End If
        HourglassOff(Me)

        Return strError

    End Function ' LoadPartsTable

    Private Sub optValveBodies_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optValveBodies.CheckedChanged
        ReloadPartTable()

    End Sub
    Private Sub optActuators_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optActuators.CheckedChanged
        ReloadPartTable()

    End Sub
    Private Sub optValveAssemblies_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optValveAssemblies.CheckedChanged
        ReloadPartTable()

    End Sub

    ''' <summary>
    ''' Shared by all three radio buttons. It loads the chosen category lazily and leaves the grid
    ''' bound to its current source if loading fails.
    ''' </summary>
    Private Sub ReloadPartTable()

        If PartsDataTables(CurrentPartsTable) Is Nothing Then
            Dim strError As String = LoadPartsTable(CurrentPartsTable)
            If PartsDataTables(CurrentPartsTable) Is Nothing Then
                Return
            End If
        End If

        ' Columns come from the designer, so automatic generation is turned off to stop the
        ' query's columns from being added again.
        dgvPreferredParts.AutoGenerateColumns = False
        dgvPreferredParts.DataSource = PartsDataTables(CurrentPartsTable)

    End Sub

    ''' <summary>
    ''' Sets the flag on the DataRow behind each selected grid row. Nothing is saved until OK.
    ''' </summary>
    Private Sub btnCheckHighlightedParts_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCheckHighlightedParts.Click
        Dim Table As DataTable = PartsDataTables(CurrentPartsTable)
        For Each Row As DataGridViewRow In dgvPreferredParts.SelectedRows
            Dim drv As DataRowView = DirectCast(Row.DataBoundItem, DataRowView)
            Dim DataRow As DataRow = drv.Row
            DataRow("IsTopPart") = True
        Next

    End Sub

    Private Sub btnUncheckHighlightedParts_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUncheckHighlightedParts.Click
        Dim Table As DataTable = PartsDataTables(CurrentPartsTable)
        For Each Row As DataGridViewRow In dgvPreferredParts.SelectedRows
            Dim drv As DataRowView = DirectCast(Row.DataBoundItem, DataRowView)
            Dim DataRow As DataRow = drv.Row
            DataRow("IsTopPart") = False
        Next

    End Sub

    ''' <summary>
    ''' The database update and the text file write are both attempted. A database error takes
    ''' precedence over a file error: if only the file write fails, its message is returned. The
    ''' cached tables are updated whatever the outcome.
    ''' </summary>
    Private Function UpdatePreferredPartsFlagEverywhere() As String
        Dim Lists As List(Of String)() = GetPreferredPartLists()
        Dim strError As String = UpdatePreferredPartsFlagInDatabase(Lists, OptionsForm.DsGlobals.Application.PartsDatabasePath)
        Dim strFileError As String = WritePreferredPartsToTxtFile(Lists, OptionsForm.PreferredPartsTextFile)
        If strError = String.Empty Then strError = strFileError

        Dim lookup As Hashtable = GetPreferredPartsHashTable(Lists)
        UpdatePreferredPartsFlagInCacheTables(Lists, lookup)
        Return strError

    End Function

    ''' <summary>
    ''' Returns four slots. Slot 0 stays Nothing, and slots 1 to 3 always hold a list, which is
    ''' empty when that category was never loaded. CurrentRows includes unsaved checkbox edits.
    ''' </summary>
    Private Function GetPreferredPartLists() As List(Of String)()
        Dim Lists(3) As List(Of String)
        For TableIndex As Integer = 1 To 3
            Dim PartsList As New List(Of String)
            Dim Table As DataTable = PartsDataTables(TableIndex)
            If Table IsNot Nothing Then
                Dim View As New DataView(Table, "IsTopPart = True", String.Empty, DataViewRowState.CurrentRows)
                For Each drv As DataRowView In View
                    Dim strMfgPartNumber As String = SwDataRow.GetStringValue(drv.Row, "MfgPartNumber", "", "")
                    PartsList.Add(strMfgPartNumber)
                Next
            End If
            Lists(TableIndex) = PartsList
        Next

        Return Lists

    End Function ' GetPreferredPartLists
    ''' <summary>
    ''' Builds a set keyed by part number, with values left as Nothing. Capacity is the total count,
    ''' so duplicates are added once: lists {Nothing, [A,B], [B], [C]} give capacity 4 and keys A, B
    ''' and C.
    ''' </summary>
    Private Shared Function GetPreferredPartsHashTable(ByVal lists As List(Of String)()) As Hashtable
        Dim intTotalLength As Integer
        For Each Array As List(Of String) In lists
            If Array Is Nothing Then
            Else
                intTotalLength += Array.Count
            End If
        Next
        Dim ht As New Hashtable(intTotalLength)
        For Each list As List(Of String) In lists
            If list Is Nothing Then
            Else
                For Each item As String In list
                    If ht.ContainsKey(item) Then
                    Else
                        ht.Add(item, Nothing)
                    End If
                Next
            End If
        Next

        Return ht

    End Function ' GetPreferredPartsHashTable

    ''' <summary>
    ''' Writes one part number per CRLF-terminated line in category order. A number flagged in two
    ''' categories is written twice, and empty lists produce an empty file.
    ''' </summary>
    Private Function WritePreferredPartsToTxtFile(ByVal lists As List(Of String)(), ByVal strTextFileName As String) As String
        Dim strError As String = String.Empty
        Dim SBText As New System.Text.StringBuilder()
        For Each list As List(Of String) In lists
            If list Is Nothing Then
            Else
                For Each item As String In list
                    SBText.Append(item & vbCrLf)
                Next
            End If
        Next

        strError = SwFile.FileWriteAll(strTextFileName, SBText.ToString)

        Return strError

    End Function ' WritePreferredPartsToTxtFile

    ''' <summary>
    ''' First clears the flag on every part, then sets it one part at a time. The first failing
    ''' statement jumps to Quit, leaving the flags cleared up to that point, and the connection is
    ''' closed on every path.
    ''' </summary>
    Private Function UpdatePreferredPartsFlagInDatabase(ByVal lists As List(Of String)(), ByVal strPartsDbFileName As String) As String
        Dim strError As String = String.Empty

        Dim DbConnection As New SwDbConnection(strPartsDbFileName)
        Dim DbCommand As SwDbCommand = DbConnection.Open(strError)

        If DbCommand Is Nothing Then
            ' strError has our error message
        Else
            Dim strSql As String = "UPDATE Parts SET IsTopPart = False"
            DbCommand.ExecuteNonQuery(strSql, strError)
            If Not strError = String.Empty Then GoTo Quit

            For Each list As List(Of String) In lists
                If list Is Nothing Then
                Else

                    For Each strMfgPartNumber As String In list
                        ' StrSql is applied to each part number before it is concatenated into the
                        ' statement.
                        strSql = "UPDATE Parts SET IsTopPart = True WHERE MfgPartNumber = " & SwString.StrSql(strMfgPartNumber)
                        DbCommand.ExecuteNonQuery(strSql, strError)
                        If Not strError = String.Empty Then GoTo Quit
                    Next
                End If
            Next
        End If

Quit:
        DbConnection.Close()

        Return strError

    End Function ' UpdatePreferredPartsFlagInDatabase

    ''' <summary>
    ''' Index positions match PartsTableType, so slot 0 is a blank placeholder. Membership in ht
    ''' decides each row's flag.
    ''' </summary>
    Private Sub UpdatePreferredPartsFlagInCacheTables(ByVal lists As List(Of String)(), ByVal ht As Hashtable)
        Dim PartsTableNames As String() = {"", "ValveBodies", "Actuators", "ValveAssemblies"}

        For TableIndex As Integer = 1 To 3
            Dim Table As DataTable = OptionsForm.DsGlobals.Application.PartsDb.GetDataTableFromCache(PartsTableNames(TableIndex))
            Dim intMfgPartNumberOrdinal As Integer = Table.Columns.IndexOf("MfgPartNumber")
            Dim intIsTopPartOrdinal As Integer = Table.Columns.IndexOf("IsTopPart")

            For Each Row As DataRow In Table.Rows
                Dim strMfgPartNumber As String = Row(intMfgPartNumberOrdinal).ToString()
                ' DBNull converts to an empty string, so rows without a part number keep their
                ' existing flag.
                If strMfgPartNumber = String.Empty Then
                Else
                    Dim boolPreferred As Boolean = ht.ContainsKey(strMfgPartNumber)
                    Row(intIsTopPartOrdinal) = boolPreferred
                End If
            Next
        Next
    End Sub ' UpdatePreferredPartsFlagInCacheTables
    ''' <summary>
    ''' Replaces the flag on every row of all three dialog tables. A part missing from ht becomes
    ''' unchecked, so an import overrides earlier checks rather than adding to them.
    ''' </summary>
    Private Sub UpdatePreferredPartsFlagInDataGridView(ByVal lists As List(Of String)(), ByVal ht As Hashtable)

        For TableIndex As Integer = 1 To 3
            Dim Table As DataTable = PartsDataTables(TableIndex)
            Dim intMfgPartNumberOrdinal As Integer = Table.Columns.IndexOf("MfgPartNumber")
            Dim intIsTopPartOrdinal As Integer = Table.Columns.IndexOf("IsTopPart")

            For Each Row As DataRow In Table.Rows
                Dim strMfgPartNumber As String = Row(intMfgPartNumberOrdinal).ToString()
                Dim boolPreferred As Boolean = ht.ContainsKey(strMfgPartNumber)
                Row(intIsTopPartOrdinal) = boolPreferred
            Next
        Next
    End Sub ' UpdatePreferredPartsFlagInDataGridView

    Private Sub btnExport_Click(sender As Object, e As System.EventArgs) Handles btnExport.Click

        ' An empty file name means the save dialog was cancelled.
        Dim strFileName As String = SwFile.GetFileSave("", "Preferred Parts.txt", "Save Preferred Parts List As...", "Text Files (*.txt)|*.txt", ".txt")
        If strFileName = String.Empty Then Exit Sub

        HourglassOn(Me)

        ' Exports the current in-memory selection, including edits not yet saved with OK.
        Dim Lists As List(Of String)() = Me.GetPreferredPartLists()
        Dim strError As String = Me.WritePreferredPartsToTxtFile(Lists, strFileName)

        HourglassOff(Me)

        If Not strError = String.Empty Then
            MessageBox.Show("Unable to save to '" & strFileName & "': " & strError, OptionsForm.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Preferred Part List exported to '" & strFileName, OptionsForm.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub btnImport_Click(sender As Object, e As System.EventArgs) Handles btnImport.Click
        Dim strError As String = String.Empty
        Dim strContents As String

        Dim strFileName As String = SwFile.GetFileOpen("", "Preferred Parts.txt", "Import Preferred Parts List From...", "Text Files (*.txt)|*.txt", True)
        If strFileName = String.Empty Then Exit Sub

        strContents = SwFile.FileReadAll(strFileName, strError)
        If strError = String.Empty Then
            ' Part numbers may be separated by CRLF, spaces, commas, semicolons or tabs, and empty
            ' entries are dropped. For example, "A, B;C" yields A, B and C. A part number that
            ' contains a space is therefore split in two.
            Dim Items As String() = strContents.Split(New String() {vbCrLf, " ", ",", ";", Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
            ' A single list at index 0 is enough, because GetPreferredPartsHashTable only needs
            ' the union of all part numbers.
            Dim Lists(0) As List(Of String)
            Lists(0) = New List(Of String)(Items)

            Dim lookup As Hashtable = GetPreferredPartsHashTable(Lists)
            UpdatePreferredPartsFlagInDataGridView(Lists, lookup)
        End If

        If Not strError = String.Empty Then
            MessageBox.Show("Unable to import from '" & strFileName & "': " & strError, OptionsForm.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show("Preferred Part List imported from '" & strFileName, OptionsForm.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Does the same as the OK path's database step, but takes its part numbers straight from the
    ''' text file and needs no form instance. Separators match the import button's.
    ''' </summary>
    Public Shared Function SynchPreferredPartsToDatabase(ByVal strPartsDbFileName As String, ByVal strPreferredPartsTextFile As String) As String
        Dim strError As String = String.Empty
        Dim strContents As String

        ' Starts as Nothing so that Quit can tell whether a connection was created before a file
        ' read error jumped there.
        Dim db As SwDbConnection = Nothing

        strContents = SwFile.FileReadAll(strPreferredPartsTextFile, strError)
        If Not strError = String.Empty Then GoTo Quit

        Dim MfgPartNumberArray As String() = strContents.Split(New String() {vbCrLf, " ", ",", ";", Chr(9)}, StringSplitOptions.RemoveEmptyEntries)

        db = New SwDbConnection(strPartsDbFileName)
        Dim DbCommand As SwDbCommand = db.Open(strError)

        If DbCommand Is Nothing Then
            ' strError has our error message
        Else
            Dim strSql As String = "UPDATE Parts SET IsTopPart = False"
            DbCommand.ExecuteNonQuery(strSql, strError)
            If Not strError = String.Empty Then GoTo Quit

            For Each strMfgPartNumber As String In MfgPartNumberArray
                strSql = "UPDATE Parts SET IsTopPart = True WHERE MfgPartNumber = " & SwString.StrSql(strMfgPartNumber)
                DbCommand.ExecuteNonQuery(strSql, strError)
                If Not strError = String.Empty Then GoTo Quit
            Next
        End If

Quit:
        If db IsNot Nothing Then db.Close()

        ' Any failure, whether reading the file or updating the database, is reported with the
        ' text file's name prefixed.
        If Not strError = String.Empty Then
            strError = "Unable to import from '" & strPreferredPartsTextFile & "': " & strError
        End If

        Return strError

    End Function ' SynchPreferredPartsToDatabase

#End Region ' Initialization

End Class
