Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Tree

Namespace UI.Node.Compiler
Public Class VeltaLiaTabPageUctCxGcmDevices

   Public Overrides Function IsPageDirty() As Boolean
      Return False
   End Function

   Public Overrides Function LoadPageFromNode() As String
      'When the tab page is loaded, set the value of the Synch To Parent Device combobox to the
      'current DeviceName stored in the CxGcmDeviceContainer.GcmName property.

      'Fill the combobox w GCM nodes contained in the Devices NodeSet.
      PopulateSynchFromList(CxGcmDeviceContainer.GcmName.Value)

      CxGcmDeviceContainer.SynchRecords()

      Return String.Empty

   End Function

   Public Overrides Function SavePageToNode() As String
      Return String.Empty
   End Function

   Public Overrides Function ValidatePage() As Boolean
      Return True
   End Function

#Region "Support Methods"

   ''' <summary>
   ''' Every use of CxGcmDeviceContainer calls this again and casts QtNode at run time, so the page
   ''' only works on a VeltaLiaCxGcmDeviceContainerNode.
   ''' </summary>
   Public Function CxGcmDeviceContainer() As Aldenor.Qt.Node.Containers.VeltaLiaCxGcmDeviceContainerNode
      Return QtNode
   End Function

#Region "Child Devices"

#Region "Child Devices Event Handlers"
   Private Sub btnEditSchedules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditRecords.Click

      'Show the property sheet for the Compiler Children.
      ShowPropertySheet(True)

   End Sub

   Private Sub ShowPropertySheet(Optional boolForceRefresh As Boolean = False)
      'The Child Node Property Sheet
      If CxGcmDeviceContainer.PropertySheet Is Nothing Then

         ' The sheet is built once and stored on the container. Later calls reuse it and only
         ' repopulate when asked.
         Dim colColumns As New List(Of String)
         colColumns.AddRange(New String() {"DeviceName", "Device.GcmBlockType", "Device.GcmBlockName", _
                                           "Device.AsdAddress", "ConvertDevicePage"})

         CxGcmDeviceContainer.PropertySheet = New VeltaLiaFormPropertySheet
         CxGcmDeviceContainer.PropertySheet.Initialize(CxGcmDeviceContainer, New Aldenor.Qt.Node.Compiler.VeltaLiaCxGcmDeviceNode, colColumns)
         ' Closing the sheet hides it, so the stored instance stays usable for the next Show.
         CxGcmDeviceContainer.PropertySheet.HideOnUserClose = True
         CxGcmDeviceContainer.PropertySheet.AllowDeleteRows = False
         CxGcmDeviceContainer.PropertySheet.AllowInsertRows = False

         'populate property sheet
         CxGcmDeviceContainer.PropertySheet.PopulatePropertySheet()
      Else
         ' refresh property sheet for the parent node to show all statuses
         If boolForceRefresh Then
            CxGcmDeviceContainer.PropertySheet.PopulatePropertySheet()
         End If
      End If
      CxGcmDeviceContainer.PropertySheet.Show()
      ' Show alone leaves a minimized sheet minimized. Resetting WindowState brings it back up.
      CxGcmDeviceContainer.PropertySheet.WindowState = FormWindowState.Normal

   End Sub

   ''' <summary>
   ''' There is no Handles clause, so this runs only when it is attached to an event elsewhere.
   ''' </summary>
   Public Sub PropertySheet_DeleteRows(ByVal sender As Object, ByVal e As System.EventArgs)
      ' The CxGcmDevice for the selected rows of the DataGridView are deleted and the Property 
      ' Sheet repopulated.

      Dim cPropMgr As VeltaLiaDataGridViewManager = CxGcmDeviceContainer.PropertySheet.DataGridViewManager
      Dim dgvSelectedRows As DataGridViewSelectedRowCollection = cPropMgr.DataGridView.SelectedRows

      Dim strRows As String
      ' One row gives "selected Records". Three rows give "3 selected Records".
      strRows = SwString.IIf(dgvSelectedRows.Count = 1, "selected Records", dgvSelectedRows.Count.ToString & " selected Records")

      If VeltaLiaMessageBox.ShowConfirmMessage("Are you sure you want to delete the " & strRows, _
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Global.System.Windows.Forms.DialogResult.No Then
         Exit Sub
      End If

      Dim xCxGcmDevice As Aldenor.Qt.Node.Base.VeltaLiaNode
      Dim dgvRow As System.Windows.Forms.DataGridViewRow
      For Each dgvRow In dgvSelectedRows
         'Before Deleting the Device, remove it from the CxGcmDeviceContainer.
         'Get the CxGcmDevice From the PropMgr.
         xCxGcmDevice = cPropMgr.GetQtNode(dgvRow.Index)
         ' Rows with no node behind them are skipped.
         If Not xCxGcmDevice Is Nothing Then
            'RemoveChildNode Removes the node from it's parent and deletes it from the tempFile.
            CxGcmDeviceContainer.RemoveChildNode(xCxGcmDevice.CastToGraphNode)
            xCxGcmDevice.DeleteNode()
         End If
      Next

      'Repopulate the datagridview containing the child devices
      CxGcmDeviceContainer.PropertySheet.PopulatePropertySheet()

   End Sub

#End Region

#Region "Populate SynchWith Combobox"

   Private Sub PopulateSynchFromList(ByVal strCurrentGcmName As String)
      Dim xDeviceNode As Aldenor.Qt.Node.Devices.VeltaLiaDeviceNode
      cbxSynchToParentDevice.Items.Clear()

      Dim tnList As VeltaLiaTreeNodeList
      ' Searches the whole network tree from its root, limited to the Devices node set.
      tnList = VeltaLiaGlobals.Current.IStudioForm.NetworkTreeView.RootNode.GetDescendentNodes(False, _
                                                         VeltaLiaGraphNodeSetName.Devices)
      'Set Case to Compare for setting the selected item
      strCurrentGcmName = strCurrentGcmName.ToLower
      For Each tnNode As Aldenor.Qt.UI.Tree.VeltaLiaTreeNode In tnList
         xDeviceNode = tnNode.DataNode.CastToDeviceNode
         ' Only GCM device nodes and their subclasses are listed. Other device types are left out.
         If SwType.IsSameClassOrSubclass(xDeviceNode, GetType(Aldenor.Qt.Node.Devices.Gcm.VeltaLiaGcmDeviceNode)) Then
            cbxSynchToParentDevice.Items.Add(xDeviceNode)
            ' The match ignores case. If several names match, the last one stays selected. If none
            ' match, nothing is selected.
            If xDeviceNode.Name.Value.ToLower = strCurrentGcmName Then
               cbxSynchToParentDevice.SelectedItem = xDeviceNode
            End If
         End If
      Next
   End Sub

#Region "Event Handlers Combobox"

   ''' <summary>
   ''' Setting SelectedItem in PopulateSynchFromList also raises this event, so loading the page can
   ''' enable the button.
   ''' </summary>
   Private Sub cbxSynchToParentDevice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSynchToParentDevice.SelectedIndexChanged
      'enable the Select Button once the user selects a different GCM.
      btnSelectParent.Enabled = True
   End Sub

   ''' <summary>
   ''' Stores the combobox Text. LoadPageFromNode later matches it against each GCM Name, ignoring
   ''' case.
   ''' </summary>
   Private Sub btnSelectParent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectParent.Click

      Dim strCurrentGcmName As String = String.Empty

      'Store the currently selected GCM Name
      CxGcmDeviceContainer.GcmName.Value = cbxSynchToParentDevice.Text

   End Sub

#End Region

#End Region

#Region "Find Unlinked Device Records"

   Private Sub btnFindUnlinkedRecords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindUnlinkedRecords.Click
      'Unlinked Records are any records in the CxGcmDeviceContainer where Device = Nothing (Dead link)

      ShowPropertySheet(True)

      ' The sheet was just repopulated, so the rows line up with the container's current children.
      Dim cPropMgr As VeltaLiaDataGridViewManager = CxGcmDeviceContainer.PropertySheet.DataGridViewManager
      Dim xCxGcmDevice As Aldenor.Qt.Node.Compiler.VeltaLiaCxGcmDeviceNode
      For iRow As Integer = 0 To cPropMgr.DataGridView.Rows.Count - 1
         'grab the CxGcmDevice for the row from the cPropMgr
         xCxGcmDevice = cPropMgr.GetQtNode(iRow)
         'if the Link is dead, turn the backcolor of the cell to Yellow
         If xCxGcmDevice.Device Is Nothing Then
            For Each cCell As DataGridViewCell In cPropMgr.DataGridView.Rows(iRow).Cells
               cCell.Style.BackColor = Color.Yellow
            Next
         End If
      Next

   End Sub

#End Region

#Region "Delete Unlinked Device Records"
   Private Sub btnDeleteUnlinkedRecords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteUnlinkedRecords.Click
      'Unlinked Records are any records in the CxGcmDeviceContainer where Device = Nothing (Dead link)
      For Each xCxGcmDevice As Aldenor.Qt.Node.Compiler.VeltaLiaCxGcmDeviceNode In CxGcmDeviceContainer.GetChildNodes
         ' Unlike PropertySheet_DeleteRows, this asks for no confirmation and only removes the
         ' child from the container. DeleteNode is not called.
         If xCxGcmDevice.Device Is Nothing Then
            CxGcmDeviceContainer.RemoveChildNode(xCxGcmDevice)
         End If
      Next

      'Refresh the property sheet
      ShowPropertySheet(True)

   End Sub

#End Region

#End Region

#End Region

End Class
End Namespace
