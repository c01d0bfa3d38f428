' Lets the user build an ordered list of reports, each holding an ordered list of tables chosen
' from a station tree read from a .wpc XML file. lbxReports holds the ReportSetReport objects;
' selecting one copies its Tables into lbxTables (GetTablesFromReport), and each reorder, add or
' remove in lbxTables is written back by StoreTablesWithReport, which rebuilds that report's
' Tables from the list box. UpdateReportControls and UpdateTableControls refresh text boxes and
' button states, guarded by two flags so text set from the model is not written back into it. The
' StationTree is only created in the Load handler, so tree lookups and LoadWpcFile need the form
' to have loaded first.
Imports Aldenor.IO ' Aldenor.IO.SwFile.FileSpecFileName
Imports System.Xml
Imports Aldenor.Xml

Public Class frmReportSets
    Inherits System.Windows.Forms.Form
    Implements IStationTreeForm


    ''' <summary>
    ''' Wraps the tv tree view; stays Nothing until the Load handler creates it.
    ''' </summary>
    Private mvarStationTree As StationTree
    ''' <summary>
    ''' True while UpdateReportControls runs, so a nested call returns at once and
    ''' txtReportTitle_TextChanged ignores the title text being filled in from the model.
    ''' </summary>
    Private mboolInUpdateReportControls As Boolean
    ''' <summary>
    ''' True while UpdateTableControls runs or GetTablesFromReport refills lbxTables, so
    ''' txtLogHeading_TextChanged ignores changes that did not come from typing.
    ''' </summary>
    Private mboolInUpdateTableControls As Boolean

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Public Property StationTree() As StationTree
        Get
            Return Me.mvarStationTree
        End Get
        Set(ByVal Value As StationTree)
            Me.mvarStationTree = Value
        End Set
    End Property

    ''' <summary>
    ''' True once LoadWpcFile has put at least one node into the tree.
    ''' </summary>
    Public ReadOnly Property TreeExists() As Boolean
        Get
            Return (Me.tv.Nodes.Count > 0)
        End Get
    End Property

    ''' <summary>
    ''' Get returns a new Collection holding the same report objects as the list, not copies; Set
    ''' replaces the list contents. Use CloneReportSet when an independent set is needed.
    ''' </summary>
    Public Property ReportSet() As Collection
        Get
            Return GetReportSet()
        End Get
        Set(ByVal Value As Collection)
            SetReportSet(Value)
        End Set
    End Property

    ' Set the background color of all panels on this form to the background color of the form,
    ' so they will not appear as colored over.  Not sure why this is necessary, but shouldn't
    ' the Panel control be transparent?
    Private Sub SetPanelBackgroundColor(ByVal ctrl As Control)
        Dim ctlSub As Control

        ' The Is comparison matches the Panel type exactly, not derived types, and recursion only
        ' enters panels, so a panel nested inside some other kind of container keeps its own
        ' color.
        If ctrl.GetType Is GetType(Panel) Then
            ctrl.BackColor = Me.BackColor
            For Each ctlSub In ctrl.Controls
                SetPanelBackgroundColor(ctlSub)
            Next
        End If
    End Sub

    Private Sub frmReportSets_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ctl As Control

        For Each ctl In Controls
            SetPanelBackgroundColor(ctl)
        Next

        ' Captions come from character codes; what they look like depends on the font each button
        ' uses.
        Me.btnAddTableFromTree.Text = Chr(231)
        Me.btnReportUp.Text = Chr(233)
        Me.btnReportDown.Text = Chr(234)
        Me.btnLogUp.Text = Chr(233)
        Me.btnLogDown.Text = Chr(234)

        ' Runs before the tree exists; with no report selected every report, table and tree button
        ' starts disabled.
        UpdateReportControls()

        mvarStationTree = New StationTree(Me.tv)
        mvarStationTree.Form = Me
        mvarStationTree.ConfigureTree()
    End Sub

    ''' <summary>
    ''' Both buttons only hide the form, so it can be shown again with its state; edits are already
    ''' applied to the list items as they are made and are not undone here.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' SelectedItem is Nothing when no row is selected, so callers get Nothing in that case too.
    ''' </summary>
    Private Function GetCurrentReport() As ReportSetReport
        If Me.lbxReports.Items.Count = 0 Then
            Return Nothing
        End If

        If Me.lbxReports.SelectedItems Is Nothing Then
            Return Nothing
        End If

        Return Me.lbxReports.SelectedItem
    End Function

    ''' <summary>
    ''' Copies references in display order, so the collection's order is the order shown to the
    ''' user.
    ''' </summary>
    Private Function GetReportSet() As Collection
        Dim _report As ReportSetReport

        GetReportSet = New Collection
        For Each _report In Me.lbxReports.Items
            GetReportSet.Add(_report)
        Next
    End Function

    ''' <summary>
    ''' Setting SelectedIndex to 0 raises SelectedIndexChanged, which loads that report's tables and
    ''' refreshes the controls. Nothing or an empty collection just leaves the list cleared.
    ''' </summary>
    Private Sub SetReportSet(ByVal collReportSet As Collection)
        Dim _report As ReportSetReport

        Me.lbxReports.Items.Clear()
        If collReportSet Is Nothing OrElse collReportSet.Count = 0 Then Return

        For Each _report In collReportSet
            Me.lbxReports.Items.Add(_report)
        Next

        lbxReports.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Each report is replaced by its Clone result; Nothing in gives Nothing out, and an empty
    ''' collection gives a new empty one.
    ''' </summary>
    Public Function CloneReportSet(ByVal collReportSet As Collection) As Collection
        Dim _report As ReportSetReport

        If collReportSet Is Nothing Then Return Nothing
        CloneReportSet = New Collection
        For Each _report In collReportSet
            CloneReportSet.Add(_report.Clone)
        Next
    End Function

    ''' <summary>
    ''' Up and Down follow the selection's position: with three reports, index 0 enables only Down
    ''' and index 2 enables only Up. With no report the table list is cleared here; otherwise the
    ''' table list is left as GetTablesFromReport filled it.
    ''' </summary>
    Private Sub UpdateReportControls()
        Dim _report As ReportSetReport

        If Me.mboolInUpdateReportControls Then Return
        Me.mboolInUpdateReportControls = True

        _report = GetCurrentReport()

        If _report Is Nothing Then
            Me.txtReportTitle.Text = ""
            Me.txtReportTitle.Enabled = False
            Me.btnReportUp.Enabled = False
            Me.btnReportDown.Enabled = False
            Me.btnReportRemove.Enabled = False
            Me.lbxTables.Items.Clear()
        Else
            Me.txtReportTitle.Text = _report.ReportTitle
            Me.txtReportTitle.Enabled = True
            If Me.lbxReports.Items.Count = 1 Then
                Me.btnReportUp.Enabled = False
                Me.btnReportDown.Enabled = False
            Else
                Me.btnReportUp.Enabled = (Me.lbxReports.SelectedIndex > 0)
                Me.btnReportDown.Enabled = (Me.lbxReports.SelectedIndex < Me.lbxReports.Items.Count - 1)
            End If
            Me.btnReportRemove.Enabled = True
        End If

        UpdateTableControls()
        UpdateTreeControls()

        Me.mboolInUpdateReportControls = False
    End Sub

    ''' <summary>
    ''' Tables are loaded before the refresh so UpdateTableControls sees the newly selected report's
    ''' tables.
    ''' </summary>
    Private Sub lbxReports_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxReports.SelectedIndexChanged
        GetTablesFromReport()
        UpdateReportControls()
    End Sub

    Private Sub txtReportTitle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtReportTitle.TextChanged
        Dim _report As ReportSetReport

        If Me.mboolInUpdateReportControls Then Return

        _report = GetCurrentReport()
        If Not _report Is Nothing Then
            _report.ReportTitle = Me.txtReportTitle.Text
            ' Reassigning the item to its own index makes the list box redraw the entry with the
            ' edited title.
            Me.lbxReports.Items(Me.lbxReports.SelectedIndex) = _report
            ' The caret is put back at the end and focus restored so typing continues after the
            ' list update.
            Me.txtReportTitle.Select(Me.txtReportTitle.Text.Length, 0)
            Me.txtReportTitle.Focus()
        End If
    End Sub

    Private Sub btnReportAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportAdd.Click
        Dim _report As ReportSetReport

        _report = New ReportSetReport
        _report.ReportTitle = "(New Report)"
        Me.lbxReports.Items.Add(_report)
        ' Selecting the new report raises SelectedIndexChanged, which empties the table list
        ' because the new report has no tables.
        Me.lbxReports.SelectedIndex = Me.lbxReports.Items.Count - 1
        UpdateReportControls()
    End Sub

    Private Sub btnReportRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportRemove.Click
        Dim _report As ReportSetReport
        Dim intReportIndex As Integer

        _report = GetCurrentReport()
        If _report Is Nothing Then Return

        ' Confirmation is asked only when the report holds at least one table; an empty report is
        ' removed without asking.
        If Not _report.Tables Is Nothing AndAlso _report.Tables.Count > 0 Then
            If MessageBox.Show("Are you sure you want to delete this report?", "Delete Report?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
                Return
            End If
        End If

        intReportIndex = lbxReports.SelectedIndex
        Me.lbxReports.Items.RemoveAt(intReportIndex)
        If Me.lbxReports.Items.Count > 0 Then
            ' Keeps the same position or falls back to the last row: removing index 2 of three
            ' leaves two rows and selects index 1. Removing the only report leaves nothing
            ' selected.
            Me.lbxReports.SelectedIndex = Math.Min(intReportIndex, Me.lbxReports.Items.Count - 1)
        End If
        UpdateReportControls()
    End Sub

    Private Sub btnReportUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportUp.Click
        Dim intReportIndex As Integer
        Dim _report As ReportSetReport, _prevReport As ReportSetReport

        ' Only reachable with SelectedIndex above 0, because UpdateReportControls disables this
        ' button on the first row; the two entries swap and the selection follows the moved
        ' report.
        intReportIndex = Me.lbxReports.SelectedIndex
        _report = Me.lbxReports.SelectedItem
        _prevReport = Me.lbxReports.Items(intReportIndex - 1)
        Me.lbxReports.Items(intReportIndex) = _prevReport
        Me.lbxReports.Items(intReportIndex - 1) = _report
        Me.lbxReports.SelectedIndex = intReportIndex - 1
        UpdateReportControls()
    End Sub

    Private Sub btnReportDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportDown.Click
        Dim intReportIndex As Integer
        Dim _report As ReportSetReport, _nextReport As ReportSetReport

        ' Only reachable below the last row, because UpdateReportControls disables this button
        ' there.
        intReportIndex = Me.lbxReports.SelectedIndex
        _report = Me.lbxReports.SelectedItem
        _nextReport = Me.lbxReports.Items(intReportIndex + 1)
        Me.lbxReports.Items(intReportIndex) = _nextReport
        Me.lbxReports.Items(intReportIndex + 1) = _report
        Me.lbxReports.SelectedIndex = intReportIndex + 1
        UpdateReportControls()
    End Sub

    Private Function GetCurrentTable() As ReportSetTable
        If Me.lbxTables.Items.Count = 0 Then
            Return Nothing
        End If

        If Me.lbxTables.SelectedItems Is Nothing Then
            Return Nothing
        End If

        Return Me.lbxTables.SelectedItem
    End Function

    Private Sub UpdateTableControls()
        Dim _table As ReportSetTable

        If Me.mboolInUpdateTableControls Then Return
        Me.mboolInUpdateTableControls = True

        _table = GetCurrentTable()

        If _table Is Nothing Then
            Me.txtLogHeading.Text = ""
            Me.txtLogHeading.Enabled = False
            Me.btnLogUp.Enabled = False
            Me.btnLogDown.Enabled = False
            Me.btnLogRemove.Enabled = False
        Else
            ' Up and Down use the same position rule as the report buttons, applied to lbxTables.
            Me.txtLogHeading.Text = _table.ColumnHeading
            Me.txtLogHeading.Enabled = True
            If Me.lbxTables.Items.Count = 1 Then
                Me.btnLogUp.Enabled = False
                Me.btnLogDown.Enabled = False
            Else
                Me.btnLogUp.Enabled = (Me.lbxTables.SelectedIndex > 0)
                Me.btnLogDown.Enabled = (Me.lbxTables.SelectedIndex < Me.lbxTables.Items.Count - 1)
            End If
            Me.btnLogRemove.Enabled = True
        End If

        Me.mboolInUpdateTableControls = False
    End Sub

    ''' <summary>
    ''' lbxTables holds the same table objects as the report, so heading edits reach the report
    ''' directly, but order, additions and removals only reach it through this rebuild.
    ''' </summary>
    Private Sub StoreTablesWithReport()
        Dim _report As ReportSetReport, _table As ReportSetTable

        _report = GetCurrentReport()
        If _report Is Nothing Then Return

        _report.Tables = New Collection
        For Each _table In Me.lbxTables.Items
            _report.Tables.Add(_table)
        Next
    End Sub

    Private Sub GetTablesFromReport()
        Dim _report As ReportSetReport, _table As ReportSetTable

        ' Clearing can raise SelectedIndexChanged; the flag makes UpdateTableControls return at
        ' once during the refill. Afterwards no table is selected until the user picks one.
        Me.mboolInUpdateTableControls = True

        Me.lbxTables.Items.Clear()

        _report = GetCurrentReport()
        If Not (_report Is Nothing OrElse _report.Tables Is Nothing) Then
            For Each _table In _report.Tables
                Me.lbxTables.Items.Add(_table)
            Next
        End If

        Me.mboolInUpdateTableControls = False
    End Sub

    Private Sub lbxTables_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxTables.SelectedIndexChanged
        UpdateTableControls()
    End Sub

    Private Sub txtLogHeading_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLogHeading.TextChanged
        Dim _table As ReportSetTable

        If Me.mboolInUpdateTableControls Then Return

        _table = GetCurrentTable()
        If Not _table Is Nothing Then
            ' Changes the shared table object, so the current report sees the new heading without
            ' a call to StoreTablesWithReport.
            _table.ColumnHeading = Me.txtLogHeading.Text
            Me.lbxTables.Items(Me.lbxTables.SelectedIndex) = _table
            Me.txtLogHeading.Select(Me.txtLogHeading.Text.Length, 0)
            Me.txtLogHeading.Focus()
        End If
    End Sub

    Private Sub btnLogUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogUp.Click
        Dim intTableIndex As Integer
        Dim _table As ReportSetTable, _prevTable As ReportSetTable

        ' Only reachable with SelectedIndex above 0, because UpdateTableControls disables this
        ' button on the first row; the swap is then stored so the report keeps the new order.
        intTableIndex = Me.lbxTables.SelectedIndex
        _table = Me.lbxTables.SelectedItem
        _prevTable = Me.lbxTables.Items(intTableIndex - 1)
        Me.lbxTables.Items(intTableIndex) = _prevTable
        Me.lbxTables.Items(intTableIndex - 1) = _table
        Me.lbxTables.SelectedIndex = intTableIndex - 1
        UpdateTableControls()
        StoreTablesWithReport()
    End Sub

    Private Sub btnLogDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogDown.Click
        Dim intTableIndex As Integer
        Dim _table As ReportSetTable, _nextTable As ReportSetTable

        intTableIndex = Me.lbxTables.SelectedIndex
        _table = Me.lbxTables.SelectedItem
        _nextTable = Me.lbxTables.Items(intTableIndex + 1)
        Me.lbxTables.Items(intTableIndex) = _nextTable
        Me.lbxTables.Items(intTableIndex + 1) = _table
        Me.lbxTables.SelectedIndex = intTableIndex + 1
        UpdateTableControls()
        StoreTablesWithReport()
    End Sub

    Private Sub btnLogRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogRemove.Click
        Dim _table As ReportSetTable
        Dim intTableIndex As Integer

        _table = GetCurrentTable()
        If Not _table Is Nothing Then
            intTableIndex = Me.lbxTables.SelectedIndex
            Me.lbxTables.Items.RemoveAt(intTableIndex)
            If Me.lbxTables.Items.Count > 0 Then
                ' Same fallback as for reports: the same index or the last row, nothing when the
                ' list becomes empty.
                Me.lbxTables.SelectedIndex = Math.Min(intTableIndex, Me.lbxTables.Items.Count - 1)
            End If
            UpdateTableControls()
            StoreTablesWithReport()
        End If
    End Sub

    Private Sub btnUpdateLogHeadingsFromDescriptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateLogHeadingsFromDescriptions.Click
        Dim treeNode As StationNode, _table As ReportSetTable

        ' Tables whose name matches no tree node keep their current heading; matched ones take the
        ' node's description.
        For Each _table In Me.lbxTables.Items
            treeNode = Me.StationTree.FindNodeByLocalTableName(_table.TableName)
            If Not treeNode Is Nothing Then _table.ColumnHeading = treeNode.NodeDescription
        Next

        ' The list is reloaded from the report so the entries show the changed headings.
        GetTablesFromReport()
        UpdateReportControls()
    End Sub

    Private Sub UpdateTreeControls()
        Dim enable As Boolean = True, treeNode As StationNode

        ' Adding is allowed only when a tree node is selected, that node is a log, and a report is
        ' selected.
        If Not tv.SelectedNode Is Nothing Then
            treeNode = tv.SelectedNode
            If Not treeNode.IsLog Then enable = False
        Else
            enable = False
        End If

        If GetCurrentReport() Is Nothing Then enable = False

        btnAddTableFromTree.Enabled = enable
    End Sub

    Private Sub btnAddTableFromTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddTableFromTree.Click
        Dim treeNode As StationNode
        Dim _table As ReportSetTable

        ' Relies on UpdateTreeControls having enabled this button only for a selected log node
        ' with a report selected. The new table is appended without being selected.
        treeNode = tv.SelectedNode
        _table = New ReportSetTable
        _table.TableName = treeNode.TableNameLocal
        _table.LogType = treeNode.LogType
        If optHeadingFromNodeDescription.Checked Then
            _table.ColumnHeading = treeNode.NodeDescription
        Else
            _table.ColumnHeading = treeNode.NodeName
        End If
        lbxTables.Items.Add(_table)

        StoreTablesWithReport()
    End Sub

    Private Sub btnWpcFilenameBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWpcFilenameBrowse.Click
        Dim dlgSelectWpcFile As New OpenFileDialog
        Dim strError As String

        dlgSelectWpcFile.Title = "Open " & gOemEdition.ApplicationTitle & " File"
        dlgSelectWpcFile.Filter = gOemEdition.ApplicationTitle & " File (*.wpc)|*.wpc"

        If dlgSelectWpcFile.ShowDialog() = DialogResult.OK Then
            strError = OpenWpcFile(dlgSelectWpcFile.FileName)
        End If

        ' If the dialog is cancelled strError stays Nothing, which VB compares as equal to "", so
        ' no message is shown.
        If strError <> "" Then
            MessageBox.Show(strError, "Unable to Load File", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Function OpenWpcFile(ByVal strWpcFileName As String) As String
        Dim strError As String

        strError = LoadWpcFile(strWpcFileName)
        If strError <> "" Then Return strError

        ' The text box changes only after a successful load; on failure it keeps the previous
        ' name.
        Me.txtWpcFilename.Text = SwFile.FileSpecFileName(strWpcFileName)

        Return ""
    End Function

    ''' <summary>
    ''' Used by the browse button and by outside callers. It returns "" on success or an error text,
    ''' and the StationTree must already exist.
    ''' </summary>
    Public Function LoadWpcFile(ByVal strWpcFileName As String) As String
        Dim swReader As SwXmlReader
        Dim xdoWpcFile As XmlDocument
        Dim errmsg As String
        Dim xelModuleData As XmlElement
        Dim xelNodes As XmlElement

        swReader = New SwXmlReader()

        ' The file is checked against the WpcFile.xsd schema, looked up through the calling
        ' assembly; a non-empty errmsg after this call means failure.
        xdoWpcFile = swReader.LoadAndValidate(strWpcFileName, "WpcFile.xsd", Reflection.Assembly.GetCallingAssembly, errmsg)

        If errmsg <> "" Then
            Return "Unable to load '" & strWpcFileName & "': " & errmsg
        End If

        xelModuleData = SwXml.FindChildElementByName(xdoWpcFile.DocumentElement, "moduledata")
        xelNodes = SwXml.FindChildElementByName(xelModuleData, "nodes")

        ' When the file has no nodes element the tree is left unchanged and the validation result,
        ' empty here, is returned as success.
        If Not xelNodes Is Nothing Then
            Me.Cursor = Cursors.WaitCursor
            errmsg = mvarStationTree.LoadTreeFromWpuXml(xelNodes)
            Me.Cursor = Cursors.Default
            If errmsg = "" Then
                ' Post-load work on the tree runs only when loading reported no error.
                mvarStationTree.UpdateTreeAfterLoad()
                IsDirty = False
            End If
        End If

        Return errmsg
    End Function

    Private Sub tv_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect
        Dim treeNode As StationNode

        treeNode = e.Node
        ' Only log nodes supply a table name; selecting any other node blanks the box.
        If treeNode.IsLog Then
            txtTableNameFromTree.Text = treeNode.TableNameLocal
        Else
            txtTableNameFromTree.Text = ""
        End If

        UpdateTreeControls()
    End Sub

    Private Sub tv_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseDown
        Dim treeNode As StationNode

        If e.Button = MouseButtons.Right Then
            treeNode = tv.GetNodeAt(e.X, e.Y)
            If treeNode Is Nothing Then
                Exit Sub ' EXIT POINT
            End If
            ' A right-click selects the node under the pointer, which raises AfterSelect and so
            ' updates the table name box and the add button.
            treeNode.TreeView.SelectedNode = treeNode
        ElseIf e.Button = MouseButtons.Left AndAlso e.Clicks = 2 Then
            ' A left double-click acts like the add button, but only when that button is enabled.
            If btnAddTableFromTree.Enabled Then
                btnAddTableFromTree_Click(sender, New EventArgs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The getter always returns False and the setter discards its value, so the assignment in
    ''' LoadWpcFile has no lasting effect.
    ''' </summary>
    Public Property IsDirty() As Boolean Implements IStationTreeForm.IsDirty
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property


End Class
