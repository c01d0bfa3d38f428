' A dialog that links each device on a chosen bus (the "new" instance) to a device on another
' compatible bus (the "previous" instance). Initialize must run first: it stores the source bus
' node and fills the bus list and the match-rule combo. The Match button is enabled only when both
' a previous bus and a rule are selected. Clicking it runs FindMatches, shows a report, and asks
' for confirmation. Only after that does LinkDevices write the Previous/Next QTNID
' cross-references into the project graph and refresh the network tree.
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Lon
Imports Aldenor.Qt.Node.Projects

Public Class VeltaLiaFormDeviceFindPrevious

#Region "Inner Classes"
    ''' <summary>
    ''' List box entry wrapping a bus tree node; the list box displays whatever ToString returns.
    ''' </summary>
    Private Class PreviousBusListBoxItem
        Public TreeNode As VeltaLiaTreeNode

        Public Sub New(ByVal tn As VeltaLiaTreeNode)
            TreeNode = tn
        End Sub

        ''' <summary>
        ''' Builds a display path from the node's full name path: it keeps the text after the "/"
        ''' found by StrRightAfterString and removes any trailing "/".
        ''' </summary>
        Public Shared Function CleanNetworkNodePath(ByVal tn As VeltaLiaTreeNode) As String
            Dim sPath As String
            sPath = tn.GetPathByName(Nothing)
            sPath = SwString.StrRightAfterString(sPath, "/")
            sPath = SwString.StrEnsureNoSuffix(sPath, "/")
            Return sPath
        End Function

        Public Overrides Function ToString() As String
            If TreeNode Is Nothing Then
                Return "(empty)"
            Else
                Return CleanNetworkNodePath(TreeNode)
            End If
        End Function
    End Class

    ''' <summary>
    ''' One pairing result: a device on the source bus and the device on the previous bus it
    ''' matched.
    ''' </summary>
    Private Class DeviceMatch
        Public NextDevice As VeltaLiaDeviceNode
        Public PreviousDevice As VeltaLiaDeviceNode

        Public Sub New(ByVal devNext As VeltaLiaDeviceNode, ByVal devPrevious As VeltaLiaDeviceNode)
            NextDevice = devNext
            PreviousDevice = devPrevious
        End Sub

        Public Function GetMessage() As String
            Return "Device '" & NextDevice.GetMasterChildPath("/") _
                    & "' (new instance) matches '" _
                    & PreviousDevice.GetMasterChildPath("/") _
                    & "' (previous instance)."
        End Function
    End Class

    Private Class DeviceMatchList
        Inherits List(Of DeviceMatch)

        ''' <summary>
        ''' Converts each match, in list order, into one Comment message for the report dialog.
        ''' </summary>
        Public Function GetMessageList() As SwMessageCollection
            Dim mc As New SwMessageCollection
            For Each dm As DeviceMatch In Me
                mc.AddMessage(dm.GetMessage, SwMessageType.Comment, 0, 0)
            Next
            Return mc
        End Function
    End Class
#End Region

#Region "Private Enumerations"
    ''' <summary>
    ''' Only SameName and SameLonSubnetAndNode are offered in the combo box. Under None, no Case in
    ''' FindMatches applies, so every device would count as unmatched.
    ''' </summary>
    Private Enum MatchRules
        None
        SameName
        SameLonSubnetAndNode
    End Enum
#End Region

#Region "Variables"
    Private mvarSourceTreeNode As VeltaLiaTreeNode
#End Region

#Region "Properties"
    Public Property SourceTreeNode() As VeltaLiaTreeNode
        Get
            Return mvarSourceTreeNode
        End Get
        Set(ByVal value As VeltaLiaTreeNode)
            mvarSourceTreeNode = value
        End Set
    End Property
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' tnSource must be a bus node, because PopulatePreviousBusListBox casts its DataNode to a bus.
    ''' SourceTreeNode is assigned before the list is filled, since the fill reads it.
    ''' </summary>
    Public Sub Initialize(ByVal tnSource As VeltaLiaTreeNode)
        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        txtNewBus.Text = PreviousBusListBoxItem.CleanNetworkNodePath(tnSource)
        SourceTreeNode = tnSource
        PopulateMatchRuleComboBox()
        PopulatePreviousBusListBox()
    End Sub
#End Region

#Region "Private Methods"
    Private Sub PopulateMatchRuleComboBox()
        cbxMatchRule.Items.Clear()
        ' Each item carries its MatchRules value; FindMatches reads it back as an integer.
        cbxMatchRule.Items.Add(New SwListBoxItem("Same Name", MatchRules.SameName))
        cbxMatchRule.Items.Add(New SwListBoxItem("Same Lon Subnet ID and Node ID", MatchRules.SameLonSubnetAndNode))
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Collects every bus under the network tree root. It keeps those whose type is compatible with
    ''' the source bus, and excludes the source bus itself by reference.
    ''' </summary>
    Private Sub PopulatePreviousBusListBox()
        Dim tnRoot As VeltaLiaTreeNode = VeltaLiaGlobals.Current.IStudioForm.NetworkTreeView.RootNode
        Dim tnsBuses As VeltaLiaTreeNodeList = tnRoot.GetDescendentNodes(False, VeltaLiaGraphNodeSetName.Buses)
        Dim busSource As VeltaLiaBusNode = SourceTreeNode.DataNode.CastToBus()
        lbxPreviousBus.Items.Clear()
        For Each tnBus As VeltaLiaTreeNode In tnsBuses
            If VeltaLiaBusNode.BusTypesAreCompatible(busSource.BusType.Value, tnBus.DataNode.CastToBus.BusType.Value) Then
                If tnBus IsNot SourceTreeNode Then
                    lbxPreviousBus.Items.Add(New PreviousBusListBoxItem(tnBus))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Assumes an item is selected; btnMatch, the only route here, is enabled only when
    ''' SelectedIndex &gt;= 0.
    ''' </summary>
    Private Function SelectedPreviousBusTreeNode() As VeltaLiaTreeNode
        Dim lbi As PreviousBusListBoxItem
        lbi = lbxPreviousBus.SelectedItem
        Return lbi.TreeNode
    End Function

    Private Sub EnableDisableControls()
        btnMatch.Enabled = lbxPreviousBus.SelectedIndex >= 0 AndAlso cbxMatchRule.SelectedIndex >= 0
    End Sub

    Private Sub lbxPreviousBus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbxPreviousBus.SelectedIndexChanged
        EnableDisableControls()
    End Sub

    Private Sub cbxMatchRule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxMatchRule.SelectedIndexChanged
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Each new-bus device is compared against the previous-bus devices in order, and the first hit
    ''' wins. Devices with no hit are appended to the caller's listUnmatched. The previous-bus list
    ''' is never reduced, so one previous device can be paired with several new devices.
    ''' </summary>
    Private Function FindMatches(ByVal listUnmatched As VeltaLiaDeviceList) As DeviceMatchList
        Dim busPrevious As VeltaLiaBusNode
        Dim busNext As VeltaLiaBusNode
        Dim rule As MatchRules
        Dim dl1 As VeltaLiaDeviceList
        Dim dl2 As VeltaLiaDeviceList
        Dim matches As New DeviceMatchList

        'Get the match rule:
        rule = SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbxMatchRule)

        'Get the selected previous bus:
        Dim tnBus As VeltaLiaTreeNode = SelectedPreviousBusTreeNode()

        'Get the list of devices on the new bus: 
        busNext = SourceTreeNode.DataNode
        dl1 = busNext.GetDescendentDevices(False)

        'Get the list of devices on the selected previous bus: 
        busPrevious = tnBus.DataNode
        dl2 = busPrevious.GetDescendentDevices(False)


        'Compare...
        For Each dev1 As VeltaLiaDeviceNode In dl1
            Dim bMatchFound As Boolean = False
            For Each dev2 As VeltaLiaDeviceNode In dl2
                Select Case rule
                    Case MatchRules.SameName
                        ' Case-insensitive through ToLower, so "Pump1" and "PUMP1" match.
                        bMatchFound = dev1.Name.Value.ToLower = dev2.Name.Value.ToLower
                        If bMatchFound Then
                            matches.Add(New DeviceMatch(dev1, dev2))
                            Exit For
                        End If
                    Case MatchRules.SameLonSubnetAndNode
                        bMatchFound = False
                        ' Both devices must be Lon devices and agree on both IDs. Subnet 1/node 5
                        ' against subnet 1/node 6 is no match.
                        If dev1.IsLonDevice AndAlso dev2.IsLonDevice Then
                            Dim lonDev1 As VeltaLiaLonDeviceNode
                            Dim lonDev2 As VeltaLiaLonDeviceNode
                            lonDev1 = dev1.CastToLonDevice
                            lonDev2 = dev2.CastToLonDevice
                            If lonDev1.LonSubnetId.Value = lonDev2.LonSubnetId.Value _
                            AndAlso lonDev1.LonNodeId.Value = lonDev2.LonNodeId.Value Then
                                bMatchFound = True
                                matches.Add(New DeviceMatch(dev1, dev2))
                                Exit For
                            End If
                        End If
                End Select
            Next
            ' After the inner loop, bMatchFound holds either the hit or the result of the last
            ' comparison, so it is False whenever no previous device matched.
            If Not bMatchFound Then
                listUnmatched.Add(dev1)
            End If
        Next

        Return matches
    End Function

    Private Sub btnMatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMatch.Click
        Dim dlUnmatchedNewDev As New VeltaLiaDeviceList
        Dim matches As DeviceMatchList = FindMatches(dlUnmatchedNewDev)
        ' With no matches, nothing is shown or linked beyond this message.
        If matches.Count = 0 Then
            VeltaLiaMessageBox.ShowMessage("There were no matching devices.")
            Exit Sub
        End If
        'Then show a dialog of matches:
        Dim fMessages As VeltaLiaMessageCollectionViewer
        Dim m As SwMessageCollection
        Dim sFormText As String

        m = New SwMessageCollection

        'Statistics:
        m.AddMessage("Devices Matched: " & matches.Count, SwMessageType.Comment, 0, 0)
        m.AddMessage("Devices Not Matched: " & dlUnmatchedNewDev.Count, SwMessageType.Comment, 0, 0)
        m.AddBlankMessage()

        'Matches:
        m.AddMessage("The following matches were found:", SwMessageType.Comment, 0, 0)
        ' Match lines and, further below, unmatched device paths are added at indent level 1 under
        ' their headings.
        m.AddList(matches.GetMessageList, 1)
        m.AddBlankMessage()

        'List of unmatched devices (by the new instance):
        m.AddMessage("No match was found for the following devices:", SwMessageType.Comment, 0, 0)
        For Each dev As VeltaLiaDeviceNode In dlUnmatchedNewDev
            m.AddMessage(dev.GetFullPathByName("/"), SwMessageType.Comment, 1, 0)
        Next

        sFormText = SwString.StrPlural("Match", matches.Count, "es") & " found"
        fMessages = New VeltaLiaMessageCollectionViewer
        fMessages(SwMessageType.Comment) = sFormText
        fMessages.Initialize(m, sFormText, Nothing, True, False)
        fMessages.Width += 300
        fMessages.ShowDisplayButtons = False

        ' Either cancelling the report or answering No to the confirmation leaves the graph
        ' untouched.
        If fMessages.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then Exit Sub

        If VeltaLiaMessageBox.ShowConfirmMessage("Do you want to link these devices?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then Exit Sub

        ' All matches are linked together; individual pairs cannot be chosen.
        For Each dm As DeviceMatch In matches
            LinkDevices(dm.NextDevice, dm.PreviousDevice)
        Next

        VeltaLiaGlobals.Current.IStudioForm.RefereshNetworkTree()
        VeltaLiaMessageBox.ShowMessage(SwString.StrPlural("device", matches.Count, "s") & " linked.")
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Links are stored on both sides as QTNIDs, with 0 meaning no link. Any old partner's
    ''' back-reference is cleared first, but only if it still points at this device. Example:
    ''' devNext (QTNID 40) was linked from node 12 (12.Next = 40); linking it to devPrevious 25 sets
    ''' 12.Next = 0, then 40.Previous = 25 and 25.Next = 40.
    ''' </summary>
    Private Sub LinkDevices(ByVal devNext As VeltaLiaDeviceNode, ByVal devPrevious As VeltaLiaDeviceNode)
        Dim pg As VeltaLiaProjectGraph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph

        ' Clears the old previous partner's forward link so it no longer points at devNext.
        If devNext.PreviousQtnid.Value <> 0 Then
            Dim node As VeltaLiaGraphNode
            node = pg.FindNodeByQtnid(devNext.PreviousQtnid.Value)
            If Not node Is Nothing Then
                If node.NextQtnid.Value = devNext.QTNID.Value Then
                    node.NextQtnid.Value = 0
                End If
            End If
        End If

        ' Clears the old next partner's backward link so it no longer points at devPrevious.
        If devPrevious.NextQtnid.Value <> 0 Then
            Dim node As VeltaLiaGraphNode
            node = pg.FindNodeByQtnid(devPrevious.NextQtnid.Value)
            If Not node Is Nothing Then
                If node.PreviousQtnid.Value = devPrevious.QTNID.Value Then
                    node.PreviousQtnid.Value = 0
                End If
            End If
        End If

        devNext.PreviousQtnid.Value = devPrevious.QTNID.Value
        devPrevious.NextQtnid.Value = devNext.QTNID.Value
    End Sub
#End Region
End Class
