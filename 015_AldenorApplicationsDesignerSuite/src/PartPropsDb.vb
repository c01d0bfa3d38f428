' Keeps a local part-properties database in step with a separate parts database and feeds query
' results from it into combo boxes. The constructor that takes the globals opens the
' part-properties file by name and then syncs it. Syncing compares the parts file's last write
' time with a timestamp kept in _tblConstants. When they differ, it recopies five tables into the
' local file and then stores the new timestamp. Every query method opens the shared connection,
' jumps to a Cleanup label on any failure so the connection is always closed, and reports failures
' as an error string.
Imports Aldenor.Data
Imports Aldenor.Types
Imports System.Data
Imports System.IO
Imports Aldenor.IO
Imports Aldenor.Messaging

Public Class PartPropsDb
    Private mvarPartPropsDbConnection As SwDbConnection
    Public Property PartPropsDbConnection() As SwDbConnection
        Get
            Return mvarPartPropsDbConnection
        End Get
        Set(Value As SwDbConnection)
            mvarPartPropsDbConnection = Value
        End Set
    End Property

    ''' <summary>
    ''' Chains to the file-name constructor first so the connection exists before the sync runs.
    ''' Each construction through this overload therefore refreshes the tables if the parts file has
    ''' changed.
    ''' </summary>
    Public Sub New(ByVal dsGlobals As DsGlobals)
        Me.New(DsGlobals.GetPartPropsDbFileName())

        'Local Declarations
        Dim dtStart As Date = Now()
        Dim dtStop As Date

        SynchWithPartsDatabase(dsGlobals.Application.PartsDb)

        dtStop = Now()
    End Sub
    Public Sub New(ByVal strPartPropsDbFileName As String)
        Me.PartPropsDbConnection = New SwDbConnection(strPartPropsDbFileName)
    End Sub
    ''' <summary>
    ''' Returns Nothing on failure, with the message left in strError. The connection is closed at
    ''' Cleanup even when opening it failed.
    ''' </summary>
    Public Function GetPartPropsTable(ByVal strCmd As String, ByRef strError As String) As DataTable

        'Local Declarations
        Dim bolCancel As Boolean
        Dim dbCmdRead As SwDbCommand
        Dim dt As DataTable = Nothing

        dbCmdRead = Me.PartPropsDbConnection.Open(bolCancel, strError)
        If dbCmdRead Is Nothing Then GoTo Cleanup

        dt = dbCmdRead.ExecuteDataTable(strCmd, "QueryResults", strError)
        If dt Is Nothing Then GoTo Cleanup

Cleanup:
        Me.PartPropsDbConnection.Close(bolCancel)
        Return dt
    End Function
    ''' <summary>
    ''' An empty return string means success. If the query fails, the combo box is left untouched,
    ''' because the items are cleared only after a table comes back.
    ''' </summary>
    Public Function PopulateCombobox(ByVal cbx As System.Windows.Forms.ComboBox, _
                                     ByVal strCmd As String, ByVal strColumnName As String, _
                                     ByVal boolIncludeBlank As Boolean) As String

        Dim dt As DataTable
        Dim strError As String = String.Empty
        Dim row As DataRow

        dt = GetPartPropsTable(strCmd, strError)
        If dt Is Nothing Then Return strError

        cbx.Items.Clear()
        ' The optional blank entry always sits at index 0, ahead of the row values, which keep the
        ' query's order.
        If boolIncludeBlank Then cbx.Items.Add("")
        For Each row In dt.Rows
            cbx.Items.Add(SwDataRow.GetStringValue(row, strColumnName, "", ""))
        Next

        Return strError
    End Function
    ''' <summary>
    ''' Lists trades alphabetically, with a leading blank entry so that no trade needs to be chosen.
    ''' </summary>
    Public Function PopulateInstallingTrade(ByVal cbxTrade As System.Windows.Forms.ComboBox) As String
        Return PopulateCombobox(cbxTrade, _
                                "SELECT * from tblTrades ORDER BY strTrade", _
                                "strTrade", True)
    End Function
    Public Function SynchWithPartsDatabase(ByVal pdb As PartsDb) As String

        ' Purpose: Synchs PartProps database with parts database

        'Local Declarations
        Dim bolCancel As Boolean
        Dim bolUpdate As Boolean
        Dim datePartPropsLMD As Date
        Dim datePartsDbLMD As Date
        Dim intRecord As Integer
        Dim strError As String = String.Empty
        Dim strSql As String = String.Empty
        Dim strPartsDbFileName As String
        Dim cmd As SwDbCommand

        strPartsDbFileName = pdb.PartsDbConnection.FileName
        ' A missing parts file is not treated as an error: nothing is synced and the empty string
        ' comes back.
        If Not SwFile.FileExists(strPartsDbFileName) Then Return String.Empty

        ' The file's last write time serves as a version stamp for the parts data.
        datePartsDbLMD = File.GetLastWriteTime(strPartsDbFileName)

        cmd = mvarPartPropsDbConnection.Open(bolCancel, strError)
        If cmd Is Nothing Then GoTo Cleanup

        strSql = "SELECT PartsDatabaseLMD FROM _tblConstants"
        datePartPropsLMD = SwDate.CDate(cmd.ExecuteScalar(strSql, strError))
        ' An empty stored stamp forces a full copy. Both stamps are rounded down to the second
        ' because the stored value is saved that way below. For example, a stored 5.0 s and a file
        ' time of 5.8 s past the same minute both become 5 s, so no update happens.
        If Not SwDate.IsEmptyDate(datePartPropsLMD) Then
            If SwDate.RoundDownToNearestSecond(datePartPropsLMD) <> SwDate.RoundDownToNearestSecond(datePartsDbLMD) Then
                bolUpdate = True
            Else
                bolUpdate = False
            End If
        Else
            bolUpdate = True
        End If
        If Not bolUpdate Then GoTo Cleanup

        intRecord = pdb.ExecuteScalar("SELECT COUNT(*) FROM PartProps_PartItemCodes", strError)
        If strError <> "" Then GoTo Cleanup
        ' An error or an empty PartProps_PartItemCodes stops the sync before any drop, so the
        ' existing local tables stay in place.
        If intRecord <= 0 Then GoTo Cleanup

        ' SELECT ... INTO creates its target table, so the old copy has to be removed first.
        ' A drop error, such as a table already missing, is cleared. A table that is still
        ' present makes the copy below fail and report it.
        cmd.ExecuteNonQuery("DROP TABLE tblParts", strError)
        strError = String.Empty
        ' Runs on the parts connection. The IN clause writes the result into the part-properties
        ' file and renames the columns to the local names.
        strSql = "SELECT MfgPartNumber AS strPart, ItemCode AS strItemCode, PartType AS strPartType INTO tblParts IN '" & _
                    Me.mvarPartPropsDbConnection.FileName & "' FROM PartProps_PartItemCodes"
        intRecord = pdb.ExecuteNonQuery(strSql, strError)
        If strError <> "" Then GoTo Cleanup

        ' The same drop-and-copy pattern repeats for four more tables. A failure stops the
        ' remaining copies and leaves the stamp unchanged, so the next sync sees a mismatch and
        ' redoes them all.
        cmd.ExecuteNonQuery("DROP TABLE tblPartPointList", strError)
        strError = String.Empty
        strSql = "SELECT ItemCode AS strItemCode, PointName AS strPointName, PointNameCell AS strPointNameCell, " & _
                 "SoftwareNameCell AS strSoftwareNameCell, DefaultWirePartNumber AS strDefaultWireType " & _
                 "INTO tblPartPointList IN '" & Me.mvarPartPropsDbConnection.FileName & "' FROM PartProps_ItemCodePoints"
        intRecord = pdb.ExecuteNonQuery(strSql, strError)
        If strError <> "" Then GoTo Cleanup

        cmd.ExecuteNonQuery("DROP TABLE tblPartPointTypes", strError)
        strError = String.Empty
        strSql = "SELECT ItemCode AS strItemCode, PointName AS strPointName, PointType AS intType " & _
                 "INTO tblPartPointTypes IN '" & Me.mvarPartPropsDbConnection.FileName & "' FROM PartProps_ItemCodePointTypes"
        intRecord = pdb.ExecuteNonQuery(strSql, strError)
        If strError <> "" Then GoTo Cleanup

        cmd.ExecuteNonQuery("DROP TABLE tblPartsWires", strError)
        strError = String.Empty
        strSql = "SELECT MfgPartNumber AS strPartNumber, WireColor AS strWireColor, WireType AS strWireType " & _
                 "INTO tblPartsWires IN '" & Me.mvarPartPropsDbConnection.FileName & "' FROM PartProps_WireParts"
        intRecord = pdb.ExecuteNonQuery(strSql, strError)
        If strError <> "" Then GoTo Cleanup

        cmd.ExecuteNonQuery("DROP TABLE tblWireTagTypes", strError)
        strError = String.Empty
        strSql = "SELECT WireType AS strWireType, WireTypeDescription AS strWireTypeDesc " & _
                 "INTO tblWireTagTypes IN '" & Me.mvarPartPropsDbConnection.FileName & "' FROM PartProps_WireTypes"
        intRecord = pdb.ExecuteNonQuery(strSql, strError)
        If strError <> "" Then GoTo Cleanup

        ' The stamp is written only after all five copies succeed, rounded to match the comparison
        ' above.
        strSql = "UPDATE _tblConstants SET PartsDatabaseLMD = " & SwString.StrSqlDateAccess(Aldenor.Types.SwDate.RoundDownToNearestSecond(datePartsDbLMD))
        cmd.ExecuteNonQuery(strSql, strError)
        If strError <> "" Then GoTo Cleanup

Cleanup:
        ' Reached on every path, so the connection is always closed. An empty return means the
        ' tables were synced or needed no update.
        PartPropsDbConnection.Close(bolCancel)
        Return strError
    End Function
End Class 'Class PartPropsDb
