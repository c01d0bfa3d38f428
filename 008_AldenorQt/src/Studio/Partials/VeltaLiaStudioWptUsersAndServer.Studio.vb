' Adds studio helpers for settings and the server. It hides and restores WorkPlace Tech stencil
' folders in Visio through the ini file, writes group and user lists as XML in the config folder,
' and keeps the Everyone group in step with the users table. It also adds remote users, checks the
' database version, and provides a few UI helpers. Database work goes through VeltaLiaStudioSql
' with ? placeholders and yields an error string, which each caller checks before its next step.
' The extract routine writes HiddenStencilPaths and the restore routine reads that entry back and
' clears it.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Server

' More members the studio program (006) uses on classes of this assembly.

Partial Public Class VeltaLiaWorkPlaceTechController
    ''' <summary>
    ''' Ini section shared by the template path and the hidden stencil path list.
    ''' </summary>
    Private Const SECTION As String = "WorkPlace Tech"

    Public Shared Function GetBlankWpt5ApplicationFullPath() As String
        ' Empty when the ini has no TemplateFilePath entry.
        Return VeltaLiaGlobals.Current.IniFile.ReadEntry(SECTION, "TemplateFilePath", "")
    End Function

    ''' <summary>Takes the WorkPlace Tech stencil folders out of Visio's stencil paths and remembers them.</summary>
    Public Shared Sub ExtractWptStencilPathsFromVisio()
        Dim listHidden As New List(Of String)
        For Each strVersion As String In SwVisioApplication.VisioVersionNumbers()
            Dim strError As String = String.Empty
            Dim listPaths As List(Of String) = SwVisioApplication.GetStencilPathList(strVersion, strError)
            ' A version whose paths cannot be read is skipped and keeps its list.
            If listPaths Is Nothing OrElse strError <> String.Empty Then Continue For
            ' ToLower makes the match case-insensitive, e.g. a folder named "WorkPlace Tech Tools"
            ' matches.
            Dim listWpt As List(Of String) = listPaths.FindAll(Function(p) p.ToLower.Contains("workplace tech"))
            If listWpt.Count = 0 Then Continue For
            ' Visio's list is rewritten only for versions that had a match. The same folder found
            ' under several versions is remembered once.
            listPaths.RemoveAll(Function(p) listWpt.Contains(p))
            SwVisioApplication.SetStencilPathList(strVersion, listPaths)
            For Each strPath As String In listWpt
                If Not listHidden.Contains(strPath) Then listHidden.Add(strPath)
            Next
        Next
        ' Nothing is written when no folder was found, so a list saved by an earlier run is kept
        ' for the restore.
        If listHidden.Count > 0 Then VeltaLiaGlobals.Current.IniFile.WriteEntry(SECTION, "HiddenStencilPaths", String.Join(";", listHidden))
    End Sub

    Public Shared Sub RestoreWptStencilPathsToVisio()
        Dim strHidden As String = VeltaLiaGlobals.Current.IniFile.ReadEntry(SECTION, "HiddenStencilPaths", "")
        If strHidden = String.Empty Then Exit Sub
        ' Each remembered folder is added back, then the entry is cleared so a second restore adds
        ' nothing.
        For Each strPath As String In strHidden.Split(";"c)
            SwVisioApplication.AddStencilPathToList(strPath)
        Next
        VeltaLiaGlobals.Current.IniFile.WriteEntry(SECTION, "HiddenStencilPaths", "")
    End Sub

    Public Function OnProjectOpen(strWptFileName As String) As Boolean
        Return OnProjectOpen()
    End Function
End Class

''' <summary>The names of the user groups of this server (VeltaLiaUserGroups).</summary>
Public Class VeltaLiaUserGroupList
    Inherits List(Of String)

    Public Function SaveToEncryptedXml(boolNetwork As Boolean) As String
        Try
            ' One GroupName column, one row per name. The schema is written with the data so the
            ' file can be read back with its types.
            Dim dt As New DataTable("Groups")
            dt.Columns.Add("GroupName", GetType(String))
            For Each strGroup As String In Me
                dt.Rows.Add(strGroup)
            Next
            dt.WriteXml(VeltaLiaGlobals.Current.ConfigPath(True) & "Groups.xml", XmlWriteMode.WriteSchema)
        Catch ex As Exception
            Return "Unable to save the groups: " & ex.Message
        End Try
        Return String.Empty
    End Function
End Class

Partial Public Class VeltaLiaUserManager
    Public Const EVERYONE_GROUP_NAME As String = "Everyone"

    ''' <summary>
    ''' Makes the Everyone group hold exactly the users of VeltaLiaUsers: creates the group when it
    ''' is missing, adds the users it lacks and drops members whose user is gone.
    ''' </summary>
    Public Shared Sub ResynchEveryoneGroup()
        Dim cn As SwDbConnection = VeltaLiaDatabase.GetConnection()
        Dim strError As String = String.Empty
        Dim dt As DataTable = VeltaLiaStudioSql.ExecuteDataTable(cn, "SELECT GroupId FROM VeltaLiaUserGroups WHERE GroupName = ?", strError, EVERYONE_GROUP_NAME)
        ' The group is created only when the lookup succeeded and found no row. A failed lookup
        ' leaves its error in strError and skips every later step.
        If dt IsNot Nothing AndAlso dt.Rows.Count = 0 Then strError = VeltaLiaStudioSql.ExecuteNonQuery(cn, "INSERT INTO VeltaLiaUserGroups (GroupName) VALUES (?)", EVERYONE_GROUP_NAME)
        ' Cross-joins the group with every user and adds only the pairs not yet present, so
        ' running it again adds no duplicates.
        If strError = String.Empty Then strError = VeltaLiaStudioSql.ExecuteNonQuery(cn, "INSERT INTO VeltaLiaUserGroupMembers (GroupId, UserId) SELECT g.GroupId, u.UserId FROM VeltaLiaUserGroups g, VeltaLiaUsers u WHERE g.GroupName = ? AND NOT EXISTS (SELECT * FROM VeltaLiaUserGroupMembers m WHERE m.GroupId = g.GroupId AND m.UserId = u.UserId)", EVERYONE_GROUP_NAME)
        If strError = String.Empty Then strError = VeltaLiaStudioSql.ExecuteNonQuery(cn, "DELETE FROM VeltaLiaUserGroupMembers WHERE GroupId IN (SELECT GroupId FROM VeltaLiaUserGroups WHERE GroupName = ?) AND UserId NOT IN (SELECT UserId FROM VeltaLiaUsers)", EVERYONE_GROUP_NAME)
        If strError <> String.Empty Then VeltaLiaGlobals.WriteLine("Unable to resynchronize the Everyone group: " & strError)
    End Sub

    Public Shared Function GetGroupsFromDatabase(ByRef strError As String) As VeltaLiaUserGroupList
        Dim list As New VeltaLiaUserGroupList
        Dim dt As DataTable = VeltaLiaStudioSql.ExecuteDataTable(VeltaLiaDatabase.GetConnection(), "SELECT GroupName FROM VeltaLiaUserGroups ORDER BY GroupName", strError)
        ' A failed query gives an empty list, with the reason in strError.
        If dt Is Nothing Then Return list
        list.AddRange(dt.Rows.Cast(Of DataRow).Select(Function(dr) SwDataRow.GetStringValue(dr, "GroupName", "", "")))
        Return list
    End Function

    Public Shared Function GetUserList(ByRef strError As String, progress As Object) As VeltaLiaUserList
        Return GetUserList(strError)
    End Function

    ''' <summary>Adds a user logging in remotely to this server's users; returns the new user id (0 on error).</summary>
    Public Shared Function AddRemoteUser(intCustomerUserNumber As Integer, intCustomerAccountNumber As Integer, ByRef strError As String) As Integer
        Dim cn As SwDbConnection = VeltaLiaDatabase.GetConnection()
        strError = VeltaLiaStudioSql.ExecuteNonQuery(cn, "INSERT INTO VeltaLiaUsers (CustomerUserNumber, CustomerAccountNumber) VALUES (?, ?)", intCustomerUserNumber, intCustomerAccountNumber)
        If strError <> String.Empty Then Return 0
        ' The new id is read back by CustomerUserNumber. 0 is returned when the insert fails or no
        ' row comes back.
        Dim dt As DataTable = VeltaLiaStudioSql.ExecuteDataTable(cn, "SELECT UserId FROM VeltaLiaUsers WHERE CustomerUserNumber = ?", strError, intCustomerUserNumber)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return 0
        Return CInt(dt.Rows(0)("UserId"))
    End Function
End Class

Partial Public Class VeltaLiaUserList
    ''' <summary>Keeps a copy of the user rows in the config folder for working offline.</summary>
    Public Function SaveToEncryptedXml(boolNetwork As Boolean) As String
        Dim dt As DataTable = Nothing
        For Each user As VeltaLiaUserNode In Me
            ' Users without a row are skipped. The first row's table supplies the schema for all
            ' the others.
            If user.DataRow Is Nothing Then Continue For
            If dt Is Nothing Then dt = user.DataRow.Table.Clone()
            dt.ImportRow(user.DataRow)
        Next
        ' With no rows at all, nothing is written and success is reported.
        If dt Is Nothing Then Return String.Empty
        Try
            dt.TableName = "VeltaLiaUsers"
            dt.WriteXml(VeltaLiaGlobals.Current.ConfigPath(True) & "Users.xml", XmlWriteMode.WriteSchema)
        Catch ex As Exception
            Return "Unable to save the user list: " & ex.Message
        End Try
        Return String.Empty
    End Function
End Class

Namespace Server
    Partial Public Class VeltaLiaDatabase
        ''' <summary>Whether the server database is at least the given version (AldenorStudioVersionHistory).</summary>
        Public Shared Function DatabaseVersionIsAtLeast(strVersion As String) As Boolean
            Dim verDatabase As Version = Nothing, verMinApplication As Version = Nothing
            If GetDatabaseVersionInfo(verDatabase, verMinApplication) <> String.Empty Then Return False
            ' Any failure reading the version counts as too old. Comparison is by Version, so a
            ' database at 2.5.1 satisfies "2.5". A malformed strVersion makes New Version throw.
            Return verDatabase >= New Version(strVersion)
        End Function

        ''' <summary>The server is upgraded by its own installer; nothing is changed from here.</summary>
        Public Shared Function UpgradeServerToLatestIfPossible(strConnectionString As String, strLogPath As String, ByRef boolUpgraded As Boolean) As SwMessageCollection
            boolUpgraded = False
            Return New SwMessageCollection
        End Function
    End Class
End Namespace

Namespace UI.Configuration
    Partial Public Class VeltaLiaFormServerConfiguration
        ''' <summary>Finds files of the server's projects by name.</summary>
        Public Shared Sub ShowSearchFilesDialog()
            Dim strName As String = InputBox("Find files whose name contains:", "Search Files")
            ' Cancel and an empty entry both give an empty string and end here.
            If strName = String.Empty Then Exit Sub
            Dim strError As String = String.Empty
            ' The name is wrapped in % for a substring match; % or _ typed by the user act as LIKE
            ' wildcards.
            Dim dt As DataTable = VeltaLiaStudioSql.ExecuteDataTable(VeltaLiaDatabase.GetConnection, "SELECT * FROM VeltaLiaFiles WHERE FileName LIKE ?", strError, "%" & strName & "%")
            If strError <> String.Empty Then
                UI.Application.VeltaLiaMessageBox.ShowError(strError)
                Exit Sub
            End If
            ' The form is shown without blocking, and the grid binds straight to the result table.
            Dim form As New Form With {.Text = "Search Files - " & strName, .Size = New Size(640, 400), .StartPosition = FormStartPosition.CenterScreen}
            form.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .DataSource = dt})
            form.Show()
        End Sub
    End Class
End Namespace

Namespace UI.Node
    Partial Public Class VeltaLiaTabPageUctFiles
        ''' <summary>The program the last OpenFile started, when it started one.</summary>
        Public Property LastProcessStarted As Process

        Public Sub SelectFile(intFileId As Integer)
            For Each lvi As ListViewItem In lvFiles.Items
                Dim qtFile As VeltaLiaFileNode = TryCast(lvi.Tag, VeltaLiaFileNode)
                ' Every item is set, so the previous selection is cleared. Items not tagged with a
                ' file node are deselected.
                lvi.Selected = qtFile IsNot Nothing AndAlso qtFile.FileId.Value = intFileId
                If lvi.Selected Then lvi.EnsureVisible()
            Next
        End Sub
    End Class
End Namespace

Namespace UI.Tree
    Partial Public Class VeltaLiaTreeNode
        Public Function GetDescendentNodes() As VeltaLiaTreeNodeList
            Return GetDescendentNodes(False, VeltaLiaGraphNodeSetName.All)
        End Function
    End Class
End Namespace

Namespace Node.Stencils
    Partial Public Class VeltaLiaStencilMasterList
        ''' <summary>Writes one line per stencil master (name, class, display name and part numbers, tab-separated) to a report in the temp folder and opens it.</summary>
        Public Sub GenerateDeviceReports()
            Dim strFile As String = VeltaLiaGlobals.Current.TempFilePath(True) & "Stencil Device Report.txt"
            ' False overwrites any earlier report.
            Using writer As New Global.System.IO.StreamWriter(strFile, False)
                For Each master As VeltaLiaStencilMaster In Me
                    Dim listParts As New List(Of String)
                    If master.XmlDefaultProperties IsNot Nothing Then
                        ' A PartNumber without Item children gives its own text. One with Items
                        ' gives each Item's text instead, e.g. Items B1 and B2 give "B1, B2".
                        For Each xmlPart As Global.System.Xml.XmlNode In master.XmlDefaultProperties.SelectNodes("Properties/PartNumber[not(Item)]|Properties/PartNumber/Item")
                            listParts.Add(xmlPart.InnerText)
                        Next
                    End If
                    writer.WriteLine(String.Join(vbTab, master.StencilMasterName, master.ClassName, master.DisplayName, String.Join(", ", listParts)))
                Next
            End Using
            ' The file is opened only after the Using block has closed the writer, so the report
            ' is complete.
            Aldenor.IO.SwFile.ShellExecute(0, "open", strFile, "", "", 1)
        End Sub
    End Class
End Namespace
