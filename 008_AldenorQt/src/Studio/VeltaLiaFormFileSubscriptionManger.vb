' Lists the logged-in user's file subscriptions from the database in a ListView and deletes the
' selected ones. Initialize checks that a user is logged in and then calls LoadSubscriptions,
' which stores each row's subscription id in the item's Tag. The Unsubscribe button gathers those
' ids from the selection and passes them to Unsubscribe, which deletes them and reloads the list.
' The button is enabled only while rows are selected, and every reload disables it again.
Imports Aldenor.Data
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.UI.Application

''' <summary>
''' The current user's file subscriptions (VeltaLiaFileSubscriptions: a file, or every file of a
''' folder when FileId is empty), which the Windows service mails changes of; and unsubscribing.
''' </summary>
Public Class VeltaLiaFormFileSubscriptionManger
    Inherits VeltaLiaFormStudioTool

    Private WithEvents lvSubscriptions As New ListView
    Private WithEvents btnUnsubscribe As New Button

    Public Sub New()
        Me.Text = "File Subscriptions"
        lvSubscriptions.View = View.Details
        lvSubscriptions.FullRowSelect = True
        lvSubscriptions.HideSelection = False
        lvSubscriptions.Columns.Add("Project", 170)
        lvSubscriptions.Columns.Add("Folder", 150)
        lvSubscriptions.Columns.Add("File", 170)
        lvSubscriptions.Columns.Add("Last Notified", 100)
        lvSubscriptions.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lvSubscriptions.SetBounds(12, 12, 600, 385)
        btnUnsubscribe.Text = "Unsubscribe"
        btnUnsubscribe.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnUnsubscribe.SetBounds(12, 410, 90, 23)
        Me.Controls.AddRange(New Control() {lvSubscriptions, btnUnsubscribe})
    End Sub

    ''' <summary>
    ''' Reports through strError rather than a return value. On success strError ends up empty,
    ''' because LoadSubscriptions returns an empty string.
    ''' </summary>
    Public Overloads Sub Initialize(ByRef strError As String)
        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        If VeltaLiaGlobals.Current.CurrentUser Is Nothing Then
            strError = "No user is logged in."
            Exit Sub
        End If
        strError = LoadSubscriptions()
    End Sub

    Private Function LoadSubscriptions() As String
        Dim strError As String = String.Empty
        ' The LEFT JOINs keep a subscription even when its project, node or file row is missing,
        ' so such a row shows empty names instead of disappearing. The node join matches on both
        ' the node id and the project id, and the single parameter is the current user's id.
        Dim dt As DataTable = VeltaLiaStudioSql.ExecuteDataTable(VeltaLiaDatabase.GetConnection(),
            "SELECT s.SubscriptionId, s.FileId, s.LastNotified, p.ProjectName, n.Name AS NodeName, f.FileName FROM VeltaLiaFileSubscriptions s" &
            " LEFT JOIN VeltaLiaProjects p ON p.ProjectId = s.ProjectId" &
            " LEFT JOIN VeltaLiaGraphNodes n ON n.QTNID = s.NodeId AND n.ProjectId = s.ProjectId" &
            " LEFT JOIN VeltaLiaFiles f ON f.FileId = s.FileId" &
            " WHERE s.UserId = ? ORDER BY p.ProjectName, n.Name, f.FileName", strError, VeltaLiaGlobals.Current.CurrentUser.UserId.Value)
        ' A Nothing table means the query failed. The list is not cleared in that case, so the
        ' previous rows stay on screen.
        If dt Is Nothing Then Return "Unable to get the file subscriptions: " & strError
        lvSubscriptions.Items.Clear()
        For Each dr As DataRow In dt.Rows
            Dim lvi As New ListViewItem(SwDataRow.GetStringValue(dr, "ProjectName", "", ""))
            lvi.SubItems.Add(SwDataRow.GetStringValue(dr, "NodeName", "", ""))
            ' A null FileId marks a folder-wide subscription, which is shown with a placeholder
            ' rather than an empty file name.
            lvi.SubItems.Add(If(IsDBNull(dr("FileId")), "(every file of the folder)", SwDataRow.GetStringValue(dr, "FileName", "", "")))
            lvi.SubItems.Add(If(IsDBNull(dr("LastNotified")), "", CDate(dr("LastNotified")).ToString("g")))
            ' The id kept in Tag is what the Unsubscribe button reads back; it falls back to 0
            ' when the column is missing or null.
            lvi.Tag = SwDataRow.GetIntegerValue(dr, "SubscriptionId", 0, 0)
            lvSubscriptions.Items.Add(lvi)
        Next
        ' Items.Clear and the reload leave no selection, so the button is disabled to match.
        btnUnsubscribe.Enabled = False
        Return String.Empty
    End Function

    ''' <summary>Ends the given subscriptions of the user and lists the rest.</summary>
    Public Function Unsubscribe(listSubscriptionIds As List(Of Integer)) As String
        ' One connection is shared by every delete. The deletes run one at a time and stop at the
        ' first error, so ids before it stay deleted and the list is not reloaded.
        Dim cn As SwDbConnection = VeltaLiaDatabase.GetConnection()
        For Each intId As Integer In listSubscriptionIds
            ' The UserId condition limits each delete to the current user's own subscriptions,
            ' whatever ids are passed in. CurrentUser is dereferenced here, so a user must be
            ' logged in.
            Dim strError As String = VeltaLiaStudioSql.ExecuteNonQuery(cn, "DELETE FROM VeltaLiaFileSubscriptions WHERE SubscriptionId = ? AND UserId = ?", intId, VeltaLiaGlobals.Current.CurrentUser.UserId.Value)
            If strError <> String.Empty Then Return "Unable to unsubscribe: " & strError
        Next
        Return LoadSubscriptions()
    End Function

    Private Sub lvSubscriptions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvSubscriptions.SelectedIndexChanged
        btnUnsubscribe.Enabled = lvSubscriptions.SelectedItems.Count > 0
    End Sub

    Private Sub btnUnsubscribe_Click(sender As Object, e As EventArgs) Handles btnUnsubscribe.Click
        VeltaLiaMessageBox.ShowError(Unsubscribe(lvSubscriptions.SelectedItems.Cast(Of ListViewItem).Select(Function(lvi) CInt(lvi.Tag)).ToList))
    End Sub
End Class
