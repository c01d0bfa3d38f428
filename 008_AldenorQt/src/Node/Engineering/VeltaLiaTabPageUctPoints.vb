Imports Aldenor.Data
Imports Aldenor.Qt.Pz

Namespace Node.Engineering
''' <summary>
''' Property tab showing the control points of one engineering node. Point manager and TypicalOf
''' events are hooked on each load and unhooked in HideControl, so the two must stay paired.
''' </summary>
Public Class VeltaLiaTabPageUctPoints
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl


    ''' <summary>
    ''' Guards the one-time Pz table setup and module check. It is set only after setup succeeds, so
    ''' a failed Initialize is retried on the next load.
    ''' </summary>
    Private boolInitialized As Boolean = False
    ''' <summary>
    ''' Point managers whose events are currently hooked. Removal walks this list rather than the
    ''' node tree, so it unhooks exactly what was hooked even if the checkbox or child nodes have
    ''' changed since.
    ''' </summary>
    Private listHandledPointManagers As New List(Of VeltaLiaEngineeringPointManager)

#Region "QtNode"
    '  Instance of Qt.Node that is bound to this object   
    Public Shadows Property QtNode() As VeltaLiaEngineeringNode
        Get
            Return DirectCast(MyBase.QtNode, VeltaLiaEngineeringNode)
        End Get
        Set(ByVal value As VeltaLiaEngineeringNode)
            MyBase.QtNode = value
        End Set
    End Property

#End Region
#Region "PzConnection"
    Public Function PzConnection() As SwDbConnection
        Return New SwDbConnection("IC", "Pz", True)
    End Function

#End Region
#Region "LoadPageFromNode"
    '  Routine for loading properties from the Qt.Node into the page
    '
    '  Normally, this prpoerty would be invoked either (a) whenever
    '  the page is selected, or (b) even when the pages are defined
    '  (to load every page at once).  Only information that is in the
    '  Qt.Node is supposed to be loaded into the page.
    '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

    Public Overrides Function LoadPageFromNode() As String
        Dim pzErrMessage As String = String.Empty

        If Not boolInitialized Then

            Aldenor.Windows.Forms.SwForm.HourglassOn(Me.ParentForm)


            pzErrMessage = VeltaLiaPzDataTables.Initialize _
                (PzConnection, VeltaLiaPzDataTables.InitializeFlags.PartsEng, False)

            If pzErrMessage <> String.Empty Then
                ' Turn the hourglass off before the early return, otherwise the cursor stays busy.
                Aldenor.Windows.Forms.SwForm.HourglassOff(Me.ParentForm)
                Return pzErrMessage
            End If

            If VeltaLiaGlobals.Current.HasModuleSsEstimator = False Then
                Me.btnAddPoint.Enabled = False
                uctPointsDataGridView.Enabled = False
            End If

            Aldenor.Windows.Forms.SwForm.HourglassOff(Me.ParentForm)

            boolInitialized = True
        End If

        Me.uctPointsDataGridView.Initialize(Me.QtNode, QtNode.PointManager, PzConnection)

        Me.uctPointCountsSummary.Initialize(Me.QtNode)

        ' The points list and Add Point button are shown only for system nodes. Other nodes see
        ' just the point counts.
        Me.scPoints.Panel1Collapsed = Not (TypeOf QtNode Is VeltaLiaSystemNode)

        AddPointManagerEventHandlers()

        ' NumericUpDown rejects values outside 0 to 1000000, so the node's TypicalOf must stay in
        ' that range. This assignment also fires nudTypicalOf_ValueChanged, which writes the same
        ' value back to the node.
        nudTypicalOf.Value = QtNode.TypicalOf.Value
        AddHandler QtNode.TypicalOf.ValueChanged, AddressOf QtNode_TypicalOf_ValueChanged

        Aldenor.Windows.Forms.SwForm.HourglassOff(Me.ParentForm)

        Return pzErrMessage
    End Function

#End Region

    Private Sub QtNode_TypicalOf_ValueChanged(ByVal sender As Object, ByVal e As Qt.Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
        ' The node-to-control echo stops here because NumericUpDown raises ValueChanged only when
        ' its value actually differs.
        nudTypicalOf.Value = QtNode.TypicalOf.Value
    End Sub

    Private Sub nudTypicalOf_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudTypicalOf.ValueChanged
        ' The control can fire before a node is bound.
        If QtNode Is Nothing Then Exit Sub
        QtNode.TypicalOf.Value = nudTypicalOf.Value
    End Sub

    Private Sub RemovePointManagerEventHandlers()
        For Each pointManager In listHandledPointManagers
            RemoveHandler pointManager.ListChanged, AddressOf PointManager_ListChanged
            RemoveHandler pointManager.PointChanged, AddressOf PointManager_PointChanged
        Next
        listHandledPointManagers.Clear()
    End Sub
    Private Sub AddPointManagerEventHandlers()
        listHandledPointManagers.Clear()


        GetPointManagerList(QtNode)

        For Each pointManager In listHandledPointManagers
            AddHandler pointManager.ListChanged, AddressOf PointManager_ListChanged
            AddHandler pointManager.PointChanged, AddressOf PointManager_PointChanged
        Next
    End Sub

    ''' <summary>
    ''' Adds this node's manager and, when the checkbox is ticked, those of engineering descendants,
    ''' depth first. The checkbox is read only when handlers are added.
    ''' </summary>
    Private Sub GetPointManagerList(ByVal qtNode As VeltaLiaEngineeringNode)
        listHandledPointManagers.Add(qtNode.PointManager)
        If Me.chkRecursive.Checked Then
            For Each child As Graph.VeltaLiaGraphNode In qtNode.GetChildNodes
                ' A non-engineering child is skipped together with its whole subtree.
                If Not child.IsEngineeringNode Then Continue For
                Me.GetPointManagerList(DirectCast(child, VeltaLiaEngineeringNode))
            Next
        End If

    End Sub



#Region "HideControl"

    '  Routine for hiding the tab before it is removed.  QtProperty
    '  ensures that when a collection is displayed, only the controls
    '  for that page are visible.  Those controls that are visible but
    '  do not need to be visible MUST be hidden when the control is hidden.
    '  Usual reasons for this is to ensure that the control bindings are
    '  not lost.  Otherwise, nothing much...
    '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

    Public Overrides Sub HideControl()
        MyBase.HideControl()

        RemovePointManagerEventHandlers()

        ' Pairs with the AddHandler in LoadPageFromNode.
        RemoveHandler QtNode.TypicalOf.ValueChanged, AddressOf QtNode_TypicalOf_ValueChanged
    End Sub
#End Region
#Region "ClearControl"
    '  Routine for clearing the tab before it is reloaded.  This is used
    '  by VeltaLiaPageView to set all values back to unbound before it is used
    '  again.
    '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

    Protected Overrides Sub ClearControl()
        MyBase.ClearControl()
    End Sub

#End Region
#Region "ValidatePage"
    '  Routine for determining if the page is valid (should be performed
    '  prior to saving the page back to the Qt.Node.
    '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

    Public Overrides Function ValidatePage() As Boolean
        Return MyBase.ValidatePage

    End Function

#End Region
#Region "IsPageDirty"

    '  Routine for determining if the page is dirty (i.e. changed since
    '  the initial LoadPageFromNode());
    '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

    Public Overrides Function IsPageDirty() As Boolean
        Return MyBase.IsPageDirty
    End Function

#End Region
#Region "SavePageToNode"
    '  Routine for saving the page back to the QtControl (usually is done after
    '  the page is validated but prior to when the MoveNext or MovePrevious is
    '  invoked.
    '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

    Public Overrides Function SavePageToNode() As String
        Return MyBase.SavePageToNode
    End Function
#End Region
#Region "PointMaanger_ListChanged"
    Public Sub PointManager_ListChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.uctPointsDataGridView.RefreshList()
    End Sub
    Public Sub PointManager_PointChanged(ByVal sender As Object, ByVal e As VeltaLiaEngineeringPointManager.PointChangedEventArgs)
        Me.uctPointsDataGridView.RefereshPoint(e.Point)
    End Sub

#End Region
    Private Sub chkRecursive_CheckedChanged(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) Handles chkRecursive.CheckedChanged

    End Sub

    Private Sub btnAddNewPart_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs)
    End Sub

    Private Sub btnAddPoint_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) Handles btnAddPoint.Click
        Dim point As New VeltaLiaEngineeringPointNode
        QtNode.PointManager.AddPoint(point, True)

    End Sub

End Class
End Namespace
