' A dialog that pairs software files found under a source folder tree with project devices of the
' same software file type, then copies each paired file and its associated files to its device.
' Source files come from a recursive walk of folder nodes, filtered by a wildcard and a file type
' derived from SoftwareFileType. Devices come from the project graph, filtered by the same type;
' those that already hold a software file can be moved into a hidden side list. Pairing moves one
' source item and one device item out of their lists into the match list, and clearing a pair
' moves the same objects back. The action button copies and cleans up each pair, removes the pairs
' that succeeded and shows the collected messages, so SourceRootTreeNode and SoftwareFileType must
' be set before the form loads.
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.Node.SoftwareFiles

Namespace UI.Tools
Public Class VeltaLiaFormSoftwareFileCopy
  ''' <summary>
  ''' Values are stored as the integer value of the combo box items and cast back in
  ''' btnMatchByRule_Click, so each value must stay unique.
  ''' </summary>
  Private Enum MatchRule
    ExactSameName = 1
    FileNameStartsWithDeviceName = 2
  End Enum
  ''' <summary>
  ''' Shared, so every instance of this form uses one image list; an icon index is looked up by file
  ''' name in SourceFileListViewItem.RefreshItem.
  ''' </summary>
  Protected Shared mFileServerImageList As New Aldenor.IO.FileSystemImageList

  Private Class SourceFileListViewItem
    Inherits ListViewItem

    Public Property TreeNode As VeltaLiaTreeNode
    Public Property FileNode As VeltaLiaFileNode
    Public Property RelativeRootTreeNode As VeltaLiaTreeNode

    ''' <summary>
    ''' A new ListViewItem already has one cell for its own Text, so adding two gives cells 0 to 2,
    ''' and RefreshItem fills 0 and 1.
    ''' </summary>
    Public Sub New()
      Me.SubItems.AddRange(New String() {"", ""})
    End Sub
    ''' <summary>
    ''' tnRelativeRoot lets the Path column show the folder path relative to the scan root rather
    ''' than from the top of the tree.
    ''' </summary>
    Public Sub New(ByVal tnParent As VeltaLiaTreeNode, ByVal fnFile As VeltaLiaFileNode, ByVal tnRelativeRoot As VeltaLiaTreeNode)
      Me.New()
      TreeNode = tnParent
      FileNode = fnFile
      RelativeRootTreeNode = tnRelativeRoot
      RefreshItem()
    End Sub
    Public Sub RefreshItem()
      SubItems(0).Text = FileNode.GetFileName()
      SubItems(1).Text = TreeNode.GetPathByName(RelativeRootTreeNode)

      ' Me.Text is SubItems(0).Text, which was set two lines above, so the icon is chosen from the
      ' file name and this line must stay after that assignment.
      Me.ImageIndex = mFileServerImageList.GetTheFileIconIndex(Me.Text)
    End Sub
  End Class

  ''' <summary>
  ''' SoftwareFileName is empty when the device had no software file at population time; a non-empty
  ''' value is what ShowHideDevicesWithExistingSoftwareFiles uses to hide the device.
  ''' </summary>
  Private Class DestinationDeviceListViewItem
    Inherits ListViewItem

    Public Property DeviceNode As VeltaLiaDeviceNode
    Public Property SoftwareFileName As String = String.Empty

    Public Sub New()
      ' Three added cells plus the item's own cell give indices 0 to 3, which RefreshItem fills to
      ' match the four device columns.
      Me.SubItems.AddRange(New String() {"", "", ""})
    End Sub
    Public Sub New(ByVal qtnDevice As VeltaLiaDeviceNode, ByVal strSoftwareFileName As String)
      Me.New()
      DeviceNode = qtnDevice
      SoftwareFileName = strSoftwareFileName
      RefreshItem()
    End Sub
    Public Sub RefreshItem()
      SubItems(0).Text = DeviceNode.Name.Value
      SubItems(1).Text = DeviceNode.DeviceTypeDisplayText
      SubItems(2).Text = DeviceNode.GetParentDeviceAndBusName()
      SubItems(3).Text = SoftwareFileName
      Me.ImageIndex = DeviceNode.DefaultImageIndex
    End Sub
  End Class

  ''' <summary>
  ''' Keeps references to the original source and device items, so clearing a match can put the very
  ''' same objects back into their lists.
  ''' </summary>
  Private Class MatchedPairListViewItem
    Inherits ListViewItem

    Public Property SourceFileItem As SourceFileListViewItem
    Public Property DestinationDeviceItem As DestinationDeviceListViewItem
    Public Sub New()
      ' Six added cells plus the item's own give indices 0 to 6; RefreshItem fills 0 to 5 to match
      ' the six columns built at load.
      Me.SubItems.AddRange(New String() {"", "", "", "", "", ""})
    End Sub
    Public Sub New(ByVal itemSource As SourceFileListViewItem, ByVal itemDest As DestinationDeviceListViewItem)
      Me.New()
      Me.SourceFileItem = itemSource
      Me.DestinationDeviceItem = itemDest

      Me.RefreshItem()
    End Sub
    Public Sub RefreshItem()
      Me.SubItems(0).Text = SourceFileItem.FileNode.GetFileName()
      Me.SubItems(1).Text = DestinationDeviceItem.DeviceNode.Name.Value
      Me.SubItems(2).Text = DestinationDeviceItem.DeviceNode.DeviceTypeDisplayText
      Me.SubItems(3).Text = DestinationDeviceItem.DeviceNode.GetParentDeviceAndBusName()
      Me.SubItems(4).Text = DestinationDeviceItem.SoftwareFileName
      Me.SubItems(5).Text = SourceFileItem.TreeNode.GetPathByName(SourceFileItem.RelativeRootTreeNode)
      Me.ImageIndex = DestinationDeviceItem.DeviceNode.DefaultImageIndex
    End Sub
  End Class

  ''' <summary>
  ''' Root of the source scan; when it is Nothing the source list gets only its column headers and
  ''' no files.
  ''' </summary>
  Public Property SourceRootTreeNode As VeltaLiaTreeNode
  ''' <summary>
  ''' Compared as an exact string in the wildcard lookup, the source file filter, the device filter
  ''' and the post-copy step.
  ''' </summary>
  Public Property SoftwareFileType As String = String.Empty

  ''' <summary>
  ''' Maps the type to a wildcard, for example "PEM Application" gives "*.pem"; an empty or unlisted
  ''' type gives "*.*".
  ''' </summary>
  Private ReadOnly Property SoftwareFileNamePattern As String
    Get
      Select Case SoftwareFileType
        Case String.Empty : Return "*.*"
        Case "WorkPlace Tech Application" : Return "*.vsd"
        Case "Microzone Application" : Return "*.mz2"
        Case "PEM Application" : Return "*.pem"
        Case "Micronet Application" : Return "*.001"
        Case Else : Return "*.*"
      End Select
    End Get
  End Property

  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub
  ''' <summary>
  ''' List views are formatted and the match columns built before the lists are populated, and
  ''' EnableDisableControls runs last so the buttons reflect what was loaded.
  ''' </summary>
  Private Sub frmSoftwareFileImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    SwForm.LoadFormSizeFromIniFile(Me, VeltaLiaGlobals.Current.IniFile)

    lvSourceFiles.SmallImageList = mFileServerImageList.SmallImageList
    lvSourceFiles.FormatListView(View.Details, True, False)
    lvSourceFiles.FormatSetSortingArrows()
    lvSourceFiles.AlwaysShowSelection = True

    lvDestinationDevices.SmallImageList = VeltaLiaGlobals.Current.CurrentProject.NodeImageList
    lvDestinationDevices.FormatListView(View.Details, True, False)
    lvDestinationDevices.FormatSetSortingArrows()
    lvDestinationDevices.AlwaysShowSelection = True

    lvMatches.SmallImageList = VeltaLiaGlobals.Current.CurrentProject.NodeImageList
    lvMatches.FormatListView(View.Details, True, False)
    lvMatches.FormatSetSortingArrows()
    lvMatches.Columns.Clear()
    lvMatches.Columns.Add("File Name", 120, HorizontalAlignment.Left)
    lvMatches.Columns.Add("Device Name", 120)
    lvMatches.Columns.Add("Device Type", 200)
    lvMatches.Columns.Add("Device Parent/Bus", 200)
    lvMatches.Columns.Add("Existing Software File", 120)
    lvMatches.Columns.Add("Source File Path", 300)

    cbxMatchRule.Items.Add(New SwListBoxItem("Exact Same Name", MatchRule.ExactSameName))
    cbxMatchRule.Items.Add(New SwListBoxItem("File Name Starts with Device Name", MatchRule.FileNameStartsWithDeviceName))
    ' Index 0 makes Exact Same Name the default rule.
    cbxMatchRule.SelectedIndex = 0

    SwCheckBox.LockCheckBoxState(chkActionCopyFileToDevice, True)

    PopulateSourceFilesListView()
    PopulateDestinationDeviceListView()

    EnableDisableControls()

    'handle project closing
    Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
    ' These subscriptions on the shared studio form are removed in FormClosed with the same
    ' AddressOf targets.
    AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
    AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
  End Sub
  ''' <summary>
  ''' Closing this form when the project closes stops it from acting on nodes of a project that is
  ''' going away.
  ''' </summary>
  Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
    Me.Close()
  End Sub
  Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)

  End Sub

  ''' <summary>
  ''' The size saved here is read back by LoadFormSizeFromIniFile at load.
  ''' </summary>
  Private Sub frmSoftwareFileImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile)
  End Sub
  Private Sub frmSoftwareFileImport_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
    ' Detaching here lets the long-lived studio form drop its references to this closed form.
    RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
    RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
  End Sub

#Region "Software Files Listview Drag n Drop"
  Private Sub spcTop_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles spcTop.SplitterMoved
    ' Centres the match button on the splitter, for example SplitX 400 and a button width of 80
    ' give Left 360.
    btnMatchSelectedItems.Left = e.SplitX - (btnMatchSelectedItems.Width \ 2)
  End Sub
#End Region
#Region "Enable/Disable controls"
  Private Sub lvSourceFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSourceFiles.SelectedIndexChanged
    EnableDisableControls()
  End Sub
  Private Sub lvDestinationDevices_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvDestinationDevices.SelectedIndexChanged
    EnableDisableControls()
  End Sub
  Private Sub lvMatches_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvMatches.SelectedIndexChanged
    EnableDisableControls()
  End Sub
  ''' <summary>
  ''' Called after every selection change and every change to the lists; Do Actions and Clear All
  ''' depend only on the match list having items.
  ''' </summary>
  Private Sub EnableDisableControls()
    btnClearAllMatches.Enabled = (lvMatches.Items.Count > 0)
    btnClearSelectedMatch.Enabled = (lvMatches.SelectedItems.Count > 0)
    btnMatchSelectedItems.Enabled = (SelectedSourceFileListViewItem() IsNot Nothing AndAlso SelectedDestinationDeviceListViewItem() IsNot Nothing)
    btnDoActions.Enabled = (lvMatches.Items.Count > 0)
  End Sub
  ''' <summary>
  ''' Returns Nothing when nothing is selected, otherwise the first selected item, which is always a
  ''' SourceFileListViewItem because only those are added to this list.
  ''' </summary>
  Private Function SelectedSourceFileListViewItem() As SourceFileListViewItem
    If lvSourceFiles.SelectedItems.Count = 0 Then Return Nothing

    Return lvSourceFiles.SelectedItems(0)
  End Function
#End Region

  Private Sub btnPopulateSourceFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopulateSourceFiles.Click
    Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
    PopulateSourceFilesListView()
    Aldenor.Windows.Forms.SwForm.HourglassOff(Me)
  End Sub

  ''' <summary>
  ''' Each call clears the list and rebuilds its two columns before scanning from
  ''' SourceRootTreeNode.
  ''' </summary>
  Public Sub PopulateSourceFilesListView()
    Dim lvc As System.Windows.Forms.ColumnHeader
    lvSourceFiles.BeginUpdate()
    lvSourceFiles.Clear()
    lvSourceFiles.Columns.Clear()
    lvc = lvSourceFiles.Columns.Add("File Name", 110, System.Windows.Forms.HorizontalAlignment.Left)
    lvc = lvSourceFiles.Columns.Add("Path", 200)

    If SourceRootTreeNode Is Nothing Then
      ' EndUpdate is called before the early return so BeginUpdate stays paired.
      lvSourceFiles.EndUpdate()
      Return
    End If

    PopulateSourceFilesListView(SourceRootTreeNode)

    lvSourceFiles.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
    lvSourceFiles.SortByColumn(0)
    lvSourceFiles.EndUpdate()
  End Sub
  ''' <summary>
  ''' Recurses only through folder nodes; a non-folder node ends its branch, so files below it are
  ''' not listed.
  ''' </summary>
  Public Sub PopulateSourceFilesListView(ByVal tnNode As VeltaLiaTreeNode)
    If tnNode.DataNode.NodeType.Value <> VeltaLiaGraphNodeType.Folder Then Return

    AddSourceFiles(tnNode)
    For Each tn As VeltaLiaTreeNode In tnNode.Nodes
      PopulateSourceFilesListView(tn)
    Next
  End Sub
  ''' <summary>
  ''' Files are first filtered by the wildcard, then for the four named types by GetFileType, so a
  ''' .vsd file whose type is not WorkPlace Tech Application is skipped; any other type keeps every
  ''' file the wildcard returns.
  ''' </summary>
  Private Sub AddSourceFiles(ByVal tnNode As VeltaLiaTreeNode)
    Dim fileList As VeltaLiaFileList = tnNode.DataNode.GetFileList(True, SoftwareFileNamePattern, "")
    Dim fileNode As VeltaLiaFileNode

    For Each fileNode In fileList
      Select Case SoftwareFileType
        Case "WorkPlace Tech Application" : If fileNode.GetFileType(Nothing) <> "WorkPlace Tech Application" Then Continue For
        Case "Microzone Application" : If fileNode.GetFileType(Nothing) <> "Microzone Application" Then Continue For
        Case "PEM Application" : If fileNode.GetFileType(Nothing) <> "PEM Application" Then Continue For
        Case "Micronet Application" : If fileNode.GetFileType(Nothing) <> "Micronet Application" Then Continue For
      End Select

      ' Each item remembers the folder node it came from, which is later used for the path column,
      ' the associated file lookup, system association and the .wtp cleanup.
      Dim itemFile = New SourceFileListViewItem(tnNode, fileNode, SourceRootTreeNode)
      lvSourceFiles.Items.Add(itemFile)
    Next
  End Sub
#Region "Destination Devices Listview Drag n Drop"
  ''' <summary>
  ''' Holds device items taken out of view because they already have a software file, so they can be
  ''' put back when the check box is checked.
  ''' </summary>
  Private mvarHiddenDestinationDevicesList As New List(Of DestinationDeviceListViewItem)
  Private Property HiddenDestinationDevices As List(Of DestinationDeviceListViewItem)
    Get
      Return mvarHiddenDestinationDevicesList
    End Get
    Set(ByVal Value As List(Of DestinationDeviceListViewItem))
      mvarHiddenDestinationDevicesList = Value
    End Set
  End Property
#End Region
  Private Sub btnPopulateDestinationDevices_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPopulateDestinationDevices.Click
    Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
    PopulateDestinationDeviceListView()
    Aldenor.Windows.Forms.SwForm.HourglassOff(Me)
  End Sub

  ''' <summary>
  ''' Lists every device in the project graph whose GetSoftwareFileType equals SoftwareFileType,
  ''' then applies the hide rule.
  ''' </summary>
  Public Sub PopulateDestinationDeviceListView()
    Dim lvc As ColumnHeader
    Dim deviceList As VeltaLiaDeviceList
    Dim device As VeltaLiaDeviceNode
    Dim fileList As VeltaLiaFileList
    Dim itemDevice As DestinationDeviceListViewItem
    Dim strSoftwareFileName As String = String.Empty

    lvDestinationDevices.BeginUpdate()
    lvDestinationDevices.Clear()
    HiddenDestinationDevices.Clear()
    lvDestinationDevices.Columns.Clear()
    lvc = lvDestinationDevices.Columns.Add("Device Name", 110, HorizontalAlignment.Left)
    lvc = lvDestinationDevices.Columns.Add("Device Type", 130)
    lvc = lvDestinationDevices.Columns.Add("Parent Device/Bus", 130)
    lvc = lvDestinationDevices.Columns.Add("Software File", 130)

    deviceList = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.Nodes.FindAllDevices()
    For Each device In deviceList
      If device.GetSoftwareFileType() <> SoftwareFileType Then Continue For

      Select Case SoftwareFileType
        Case "WorkPlace Tech Application", "Microzone Application", "PEM Application", "Micronet Application"
          ' Reset for each device so a device without a file does not inherit the previous
          ' device's file name.
          strSoftwareFileName = String.Empty
          fileList = device.GetFileList(True, SoftwareFileNamePattern, SoftwareFileType)
          If fileList.Count > 0 Then
            ' Only the first file's name is shown; any non-empty value marks the device as already
            ' having a software file.
            strSoftwareFileName = fileList(0).Name.Value
          End If
      End Select

      itemDevice = New DestinationDeviceListViewItem(device, strSoftwareFileName)
      lvDestinationDevices.Items.Add(itemDevice)
    Next

    lvDestinationDevices.SortByColumn(0)

    ' Applied after sorting and before EndUpdate, so hidden devices never show after a repopulate.
    ShowHideDevicesWithExistingSoftwareFiles()

    lvDestinationDevices.EndUpdate()
  End Sub
  Private Function SelectedDestinationDeviceListViewItem() As DestinationDeviceListViewItem
    If lvDestinationDevices.SelectedItems.Count = 0 Then Return Nothing
    Return lvDestinationDevices.SelectedItems(0)
  End Function

  Private Sub chkShowDevicesWithSoftwareFile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowDevicesWithSoftwareFile.CheckedChanged
    ShowHideDevicesWithExistingSoftwareFiles()
  End Sub
  ''' <summary>
  ''' Checked puts every hidden item back and empties the hidden list; unchecked moves each visible
  ''' item with a software file name into it.
  ''' </summary>
  Private Sub ShowHideDevicesWithExistingSoftwareFiles()
    Dim itemDevice As DestinationDeviceListViewItem

    Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
    If chkShowDevicesWithSoftwareFile.Checked Then
      For Each itemDevice In HiddenDestinationDevices
        lvDestinationDevices.Items.Add(itemDevice)
      Next
      HiddenDestinationDevices.Clear()
    Else
      ' Items are collected first and removed in a separate loop because removing from Items while
      ' enumerating it would break the enumeration.
      For Each itemDevice In lvDestinationDevices.Items
        If itemDevice.SoftwareFileName <> String.Empty Then HiddenDestinationDevices.Add(itemDevice)
      Next

      For Each itemDevice In HiddenDestinationDevices
        lvDestinationDevices.Items.Remove(itemDevice)
      Next
    End If
    Aldenor.Windows.Forms.SwForm.HourglassOff(Me)

    EnableDisableControls()
  End Sub

#Region "Device-Software Files Listview Drag n Drop"

  Private Sub ResizeMatchListViewColumns()
    lvMatches.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
  End Sub
  Private Function SelectedMatchedPairListViewItem() As MatchedPairListViewItem
    If lvMatches.SelectedItems.Count = 0 Then Return Nothing

    Return lvMatches.SelectedItems(0)
  End Function
#End Region
  ''' <summary>
  ''' Pairs exactly one selected file with one selected device; both selections are needed, which
  ''' matches the button's enabled rule.
  ''' </summary>
  Private Sub btnMatchSelectedItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMatchSelectedItems.Click
    Dim itemSource As SourceFileListViewItem
    Dim itemDest As DestinationDeviceListViewItem

    lvMatches.BeginUpdate()
    itemSource = SelectedSourceFileListViewItem()
    itemDest = SelectedDestinationDeviceListViewItem()
    If itemSource Is Nothing OrElse itemDest Is Nothing Then Return

    MatchItems(itemSource, itemDest)
    ResizeMatchListViewColumns()
    lvMatches.EndUpdate()
  End Sub
  ''' <summary>
  ''' Removing both items from their lists means a file or device can be in only one pair at a time
  ''' through these paths.
  ''' </summary>
  Private Sub MatchItems(ByVal itemSource As SourceFileListViewItem, ByVal itemDest As DestinationDeviceListViewItem)
    Dim itemMatch As New MatchedPairListViewItem(itemSource, itemDest)

    lvMatches.Items.Add(itemMatch)
    lvSourceFiles.Items.Remove(itemSource)
    lvDestinationDevices.Items.Remove(itemDest)

    EnableDisableControls()
  End Sub
  Private Sub btnClearSelectedMatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelectedMatch.Click
    Dim itemMatch As MatchedPairListViewItem = SelectedMatchedPairListViewItem()

    If itemMatch Is Nothing Then Return

    ' The original item objects go back, and ShowHideDevicesWithExistingSoftwareFiles then hides
    ' the device again if the check box is unchecked and it has an existing file.
    lvSourceFiles.Items.Add(itemMatch.SourceFileItem)
    lvDestinationDevices.Items.Add(itemMatch.DestinationDeviceItem)
    lvMatches.Items.Remove(itemMatch)
    ShowHideDevicesWithExistingSoftwareFiles()

    EnableDisableControls()
  End Sub
  Private Sub btnClearAllMatches_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAllMatches.Click
    Dim itemMatch As MatchedPairListViewItem

    lvSourceFiles.BeginUpdate()
    lvDestinationDevices.BeginUpdate()
    lvMatches.BeginUpdate()

    ' Items are copied back before Items.Clear, since the pairs are unreachable once the match
    ' list is cleared.
    For Each itemMatch In lvMatches.Items
      lvSourceFiles.Items.Add(itemMatch.SourceFileItem)
      lvDestinationDevices.Items.Add(itemMatch.DestinationDeviceItem)
    Next
    lvMatches.Items.Clear()

    lvSourceFiles.EndUpdate()
    lvDestinationDevices.EndUpdate()
    lvMatches.EndUpdate()

    ShowHideDevicesWithExistingSoftwareFiles()
    EnableDisableControls()

  End Sub
  Private Sub btnMatchByRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMatchByRule.Click
    Dim itemSource As SourceFileListViewItem
    Dim itemDevice As DestinationDeviceListViewItem
    Dim lstSourceFiles As List(Of SourceFileListViewItem)
    Dim strSourceFileName As String
    Dim intMatchCount As Integer = 0

    Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
    lvSourceFiles.BeginUpdate()
    lvDestinationDevices.BeginUpdate()
    lvMatches.BeginUpdate()

    Select Case CType(Aldenor.Windows.Forms.SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbxMatchRule), MatchRule)
      Case MatchRule.ExactSameName
        ' A snapshot of the source items is taken because MatchItems removes each matched item
        ' from lvSourceFiles during the loop.
        lstSourceFiles = New List(Of SourceFileListViewItem)
        For Each itemSource In lvSourceFiles.Items
          lstSourceFiles.Add(itemSource)
        Next

        For Each itemSource In lstSourceFiles
          ' Comparison ignores case and the extension, for example "ahu-1.vsd" gives "AHU-1",
          ' which matches a device named "Ahu-1"; the first matching device in current list order
          ' wins, and Exit For also stops enumerating the device list right after MatchItems
          ' removed an item from it.
          strSourceFileName = Aldenor.IO.SwFile.FileSpecWithoutExt(itemSource.FileNode.GetFileName()).ToUpper()
          For Each itemDevice In lvDestinationDevices.Items
            If itemDevice.DeviceNode.Name.Value.ToUpper() = strSourceFileName Then
              MatchItems(itemSource, itemDevice)
              intMatchCount += 1
              Exit For
            End If
          Next
        Next

      Case MatchRule.FileNameStartsWithDeviceName
        lstSourceFiles = New List(Of SourceFileListViewItem)
        For Each itemSource In lvSourceFiles.Items
          lstSourceFiles.Add(itemSource)
        Next

        For Each itemSource In lstSourceFiles
          strSourceFileName = Aldenor.IO.SwFile.FileSpecWithoutExt(itemSource.FileNode.GetFileName()).ToUpper()
          For Each itemDevice In lvDestinationDevices.Items
            ' For example "VAV12_A" starts with both "VAV12" and "VAV1", and whichever device
            ' comes first in the list is used; a device with an empty name matches every file, and
            ' hidden devices are never considered.
            If strSourceFileName.StartsWith(itemDevice.DeviceNode.Name.Value.ToUpper()) = True Then
              MatchItems(itemSource, itemDevice)
              intMatchCount += 1
              Exit For
            End If
          Next
        Next

    End Select

    ResizeMatchListViewColumns()
    lvSourceFiles.EndUpdate()
    lvDestinationDevices.EndUpdate()
    lvMatches.EndUpdate()
    Aldenor.Windows.Forms.SwForm.HourglassOff(Me)

    ' The message appears only when neither rule produced any pair; either way the buttons are
    ' re-evaluated afterwards.
    If intMatchCount = 0 Then Application.VeltaLiaMessageBox.ShowMessage("There were no matches found.")
    EnableDisableControls()

  End Sub
  ''' <summary>
  ''' Processes every pair in the match list and keeps the pairs whose main file failed, so they can
  ''' be retried.
  ''' </summary>
  Private Sub btnDoActions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDoActions.Click
    Dim strError As String = String.Empty
    Dim itemMatch As MatchedPairListViewItem
    Dim lst As List(Of MatchedPairListViewItem)
    Dim lstppn As List(Of VeltaLiaGraphNode)
    Dim ml As SwMessageCollection
    Dim qtfl As VeltaLiaFileList
    Dim qtf As VeltaLiaFileNode
    Dim ppn As VeltaLiaGraphNode

    Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
    pbAction.Value = 0
    ' One increment per pair, so the bar is full after the last pair.
    pbAction.Maximum = lvMatches.Items.Count

    ml = New SwMessageCollection
    lst = New List(Of MatchedPairListViewItem)
    lstppn = New List(Of VeltaLiaGraphNode)

    For Each itemMatch In lvMatches.Items
      Aldenor.Windows.Forms.SwProgressBar.IncrementValue(pbAction)

      'copy software file
      ml.AddMessage("Copying Source File '" + itemMatch.SourceFileItem.FileNode.GetFileName() + "' to Device '" + itemMatch.DestinationDeviceItem.DeviceNode.GetParentDeviceAndBusName() + "/" + itemMatch.DestinationDeviceItem.DeviceNode.Name.Value + "':", SwMessageType.Action, 0, 0)
      ' An error on the main file logs it and skips the associated files, system association and
      ' post-copy step for that pair, which then stays in the list.
      strError = MoveSoftwareFileToDevice(itemMatch.DestinationDeviceItem.DeviceNode, itemMatch.SourceFileItem.FileNode, SoftwareFileType, ml)
      If strError <> String.Empty Then
        ml.AddMessage(strError, Aldenor.Types.SwMessageType.Error, 1, 0)
      Else
        'copy associated files
        qtfl = GetAssociatedFileList(itemMatch)
        ' Each associated file passes its own Tag as its software type; its errors are logged but
        ' do not stop the other files or keep the pair in the list.
        For Each qtf In qtfl
          strError = MoveSoftwareFileToDevice(itemMatch.DestinationDeviceItem.DeviceNode, qtf, qtf.Tag, ml)
          If strError <> String.Empty Then
            ml.AddMessage(strError, Aldenor.Types.SwMessageType.Error, 1, 0)
          End If
        Next

        'associate new device with parent system if necessary
        If chkActionAssociateDeviceWithSystem.Checked = True Then
          ' The device becomes a child of the graph node behind the source file's folder; each
          ' folder is kept once in lstppn so it is refreshed and expanded once after the loop.
          ppn = itemMatch.SourceFileItem.TreeNode.DataNode
          ppn.AddChildNode(itemMatch.DestinationDeviceItem.DeviceNode, VeltaLiaNodeMovePosition.None, Nothing)
          ml.AddMessage("Associating Device '" + itemMatch.DestinationDeviceItem.DeviceNode.Name.Value + " with System Folder", Aldenor.Types.SwMessageType.Action, 1, 0)
          If lstppn.Contains(ppn) = False Then lstppn.Add(ppn)
        End If

        'do post copy actions
        DoPostCopyActions(itemMatch, ml)

        ' Successful pairs are removed after the loop, not inside it, because lvMatches.Items is
        ' being enumerated here.
        lst.Add(itemMatch)
      End If
    Next

    lvMatches.BeginUpdate()
    For Each itemMatch In lst
      lvMatches.Items.Remove(itemMatch)
    Next
    lvMatches.EndUpdate()

    For Each ppn In lstppn
      ppn.Refresh()
      ppn.Expand(True)
    Next

    Aldenor.Windows.Forms.SwForm.HourglassOff(Me)
    EnableDisableControls()

    ' Shows every message gathered in ml, including the errors for pairs left in the match list.
    Dim mlv As VeltaLiaMessageCollectionViewer = New VeltaLiaMessageCollectionViewer
    mlv.Initialize(ml, "Results of Copying Software Files", Me.Icon, False, False)
    mlv.Show()
  End Sub
  ''' <summary>
  ''' Returns an empty string on success or the error text. When overwrite is off and the device
  ''' already has a file of that name, the copy is skipped with a message and nothing is removed.
  ''' </summary>
  Private Function MoveSoftwareFileToDevice(ByVal dev As VeltaLiaDeviceNode, ByVal file As VeltaLiaFileNode, ByVal strSoftwareFileType As String, ByVal ml As SwMessageCollection) As String
    Dim strError As String = String.Empty

    ' When the copy box is unchecked the copy is skipped and the method goes straight to the
    ' removal step.
    If chkActionCopyFileToDevice.Checked Then
      If chkActionOverwriteExistingFiles.Checked = False AndAlso dev.FileManager.FindFileByName(file.GetFileName(), False) IsNot Nothing Then
        ml.AddMessage("File '" + file.GetFileName + "' was not copied: it already exists and Overwrite Existing Files was not checked", 2, 1, 0)
        Return String.Empty
      Else
        'update file's version before adding to device
        If file.EnsureLatestVersion(strError, False, Nothing, True) = False Then Return strError
        ' The overwrite setting is passed on so the device can replace a file of the same name
        ' when it is checked.
        strError = dev.AddFile(file, Nothing, chkActionOverwriteExistingFiles.Checked)
        If strError <> String.Empty Then Return strError
        ml.AddMessage("Copied File '" + file.GetFileName() + "' to Device", 1, 1, 0)
      End If
    End If

    ' This removal depends on its own check box. A copy skipped above because the file already
    ' existed returns before it, so the file is kept.
    If chkActionRemoveFileFromFolder.Checked Then
      ' A delete error is returned at once, and the removal message is written only after a
      ' successful delete.
      strError = file.Delete()
      If strError <> String.Empty Then Return strError
      ml.AddMessage("File '" + file.GetFileName() + "' removed from System Folder", 1, 1, 0)
    End If

    Return String.Empty
  End Function
  ''' <summary>
  ''' Asks VeltaLiaSoftwareFile for the files tied to the matched source file in its folder for the
  ''' current type; each returned file carries its own type in Tag.
  ''' </summary>
  Private Function GetAssociatedFileList(ByVal item As MatchedPairListViewItem) As VeltaLiaFileList
    Return VeltaLiaSoftwareFile.GetAssociatedFileList(item.SourceFileItem.TreeNode, item.SourceFileItem.FileNode, SoftwareFileType)
  End Function
  ''' <summary>
  ''' Only for WorkPlace Tech Application with removal checked, every *.wtp file in the source
  ''' folder is deleted and a message is logged for each one; this runs once for every successful
  ''' pair.
  ''' </summary>
  Private Sub DoPostCopyActions(ByVal item As MatchedPairListViewItem, ByVal ml As SwMessageCollection)
    Select Case SoftwareFileType
      Case "WorkPlace Tech Application"
        If chkActionRemoveFileFromFolder.Checked Then
          For Each file As VeltaLiaFileNode In item.SourceFileItem.TreeNode.DataNode.GetFileList(True, "*.wtp", "")
            file.Delete()
            ml.AddMessage("Deleted WorkPlace Tech Project File '" + file.GetFileName() + "'", 1, 1, 0)
          Next
        End If
    End Select
  End Sub
End Class
End Namespace
