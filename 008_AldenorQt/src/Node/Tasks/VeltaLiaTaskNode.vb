' Defines a task node whose columns are lazily created Dx value wrappers, with helpers that turn
' assignment, priority and due date into display text. Each node class keeps one shared property
' definition list. It is built on first access through InitializePropertyDefinitions, which adds
' the task columns and their storage and visibility flags on top of the base node's definitions.
' Task sets are named lists of items that carry only a description. A set can be searched
' case-insensitively, reordered by swapping two items, and copied into a fresh set built from new
' items.
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Types

Namespace Node.Tasks


  ''' <summary>
  ''' A node for one task or note, held under a graph parent, whose column values are exposed
  ''' through the Dx wrapper properties in the Columns region.
  ''' </summary>
  Public Class VeltaLiaTaskNode
    Inherits VeltaLiaNode

    ''' <summary>
    ''' Shared by every task node. It is filled once, on the first read of NodePropertyDefinitions,
    ''' and reused by all instances afterwards.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

    Private mvarParentNode As VeltaLiaGraphNode

    ''' <summary>
    ''' These backing fields stay Nothing until their column property is first read; the getters
    ''' below create them on demand.
    ''' </summary>
    Private mvarTaskId As VeltaLiaDxInteger
    Private mvarDisplayOrder As VeltaLiaDxInteger
    Private mvarCreatedBy As VeltaLiaDxInteger
    Private mvarCreationDate As VeltaLiaDxDate
    Private mvarNote As VeltaLiaDxString
    Private mvarIsTask As VeltaLiaDxBoolean
    Private mvarIsComplete As VeltaLiaDxBoolean
    Private mvarStatus As VeltaLiaDxString
    Private mvarPriority As VeltaLiaDxInteger
    Private mvarDueDate As VeltaLiaDxDate
    Private mvarCompletionDate As VeltaLiaDxDate
    Private mvarAssignedTo As VeltaLiaDxString
    Private mvarChecklistItemId As VeltaLiaDxInteger
    Private mvarIsVirtualTask As VeltaLiaDxBoolean
    Private mvarIsChecklistTask As VeltaLiaDxBoolean
    Private mvarServerDate As VeltaLiaDxDate
    Private mvarOriginalModifiedDate As VeltaLiaDxDate
    Private mvarLastModifiedDate As VeltaLiaDxDate
    ''' <summary>
    ''' Exposed through the TaskStatus property, which is also the name registered for it in
    ''' InitializePropertyDefinitions.
    ''' </summary>
    Private mvarTaskSynchStatus As VeltaLiaDxEnum(Of VeltaLiaTaskSynchStatus)
    Private mvarLastUploaded As VeltaLiaDxDate
    Private mvarLastDownloaded As VeltaLiaDxDate


    ''' <summary>
    ''' Plain field-backed storage for the owning graph node, with no validation and no change
    ''' notification.
    ''' </summary>
    Public Overloads Property ParentNode() As VeltaLiaGraphNode
      Get
        Return mvarParentNode
      End Get
      Set(ByVal value As VeltaLiaGraphNode)
        mvarParentNode = value
      End Set
    End Property

    ''' <summary>
    ''' Reads and writes the user id encoded inside the AssignedTo text. Any other AssignedTo text
    ''' is treated as free text and reported as id 0.
    ''' </summary>
    Public Overloads Property AssignedToUserId() As Integer
      Get
        Dim strAssignedToDescription As String = AssignedTo.Value

        ' Only text that starts with the exact prefix counts as a user reference, so "UserId:5"
        ' without the leading "_~" gives 0.
        If strAssignedToDescription.StartsWith("_~UserId:") Then
          ' Takes the text after the prefix and parses it, for example "_~UserId:42" gives 42.
          Return SwInteger.Parse(SwString.StrRightAfterString(strAssignedToDescription, "_~UserId:"), 0, "")
        Else
          Return 0
        End If
      End Get
      Set(ByVal value As Integer)
        ' Overwrites whatever AssignedTo held, including free text, so that setting 42 stores
        ' "_~UserId:42" and the getter reads back 42.
        AssignedTo.Value = "_~UserId:" & value.ToString()
      End Set
    End Property

    ''' <summary>
    ''' Produces the text shown for the assignee. A positive user id is resolved through the global
    ''' user list, and any other value shows the stored AssignedTo text unchanged.
    ''' </summary>
    Public Function AssignedToDisplayText(Optional ByVal options As AssignedToDisplayTextOptions = AssignedToDisplayTextOptions.None) As String
      Dim intAssignedToUserId As Integer = AssignedToUserId
      Dim qtUser As VeltaLiaUserNode

      If intAssignedToUserId > 0 Then
        ' Looks the user up in the current global user list on every call, so the result follows
        ' changes to that list.
        qtUser = VeltaLiaGlobals.Current.UserList.FindByUserId(intAssignedToUserId)

        If qtUser Is Nothing Then
          ' Returned when the encoded id has no matching user, for example a user id that is not
          ' in the current list.
          Return "(Unknown User)"
        End If

        ' Tests the ShowInitials bit with And, so any option value with bit 1 set selects
        ' initials.
        If options And AssignedToDisplayTextOptions.ShowInitials Then
          'return first and last initials
          Return qtUser.GetInitials()
        Else
          'return full first and last name
          Return qtUser.GetDisplayName()
        End If
      Else
        'single user
        Return AssignedTo.Value
      End If
    End Function

    ''' <summary>
    ''' Maps Priority 1, 2 and 3 to Low, Medium and High.
    ''' </summary>
    Public ReadOnly Property PriorityDisplayText() As String
      Get
        Select Case Priority.Value
          Case 1
            Return "Low"
          Case 2
            Return "Medium"
          Case 3
            Return "High"
          Case Else
            ' Covers 0, the value of a newly created wrapper, and any number outside 1 to 3.
            Return String.Empty
        End Select
      End Get
    End Property

    ''' <summary>
    ''' An empty due date gives empty text; any other date is formatted with the caller's format
    ''' string, passed unchanged to SwDate.Format.
    ''' </summary>
    Public ReadOnly Property DueDateDisplayText(Optional ByVal strFormatString As String = "mm/dd/yyyy") As String
      Get
        If SwDate.IsEmptyDate(DueDate.Value) Then
          Return String.Empty
        Else
          Return SwDate.Format(DueDate.Value, strFormatString)
        End If
      End Get
    End Property

    ''' <summary>
    ''' Builds the shared definition list on the first read and returns the same list to every later
    ''' caller and instance.
    ''' </summary>
    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
      Get
        If mvarNodePropertyDefinitions Is Nothing Then
          mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList

          ' Called through Me, so the most derived InitializePropertyDefinitions override fills
          ' the list.
          Me.InitializePropertyDefinitions(mvarNodePropertyDefinitions)
        End If

        Return mvarNodePropertyDefinitions
      End Get
    End Property

    ''' <summary>
    ''' Registers each task column with a property name, a display label and flags that control
    ''' storage in XML, the database and the node-local object, and visibility.
    ''' </summary>
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
      ' The base definitions must be added first, because the Description lookup below depends on
      ' the base list already holding that entry.
      MyBase.InitializePropertyDefinitions(listDefinitions)

      Dim qtPropertyDefinition As VeltaLiaNodePropertyDefinition

      ' Marks the inherited Description definition for loading from the database, in addition to
      ' its base settings.
      qtPropertyDefinition = listDefinitions.FindByPropertyName("Description")
      qtPropertyDefinition.LoadFromDatabase = True

      ' TaskId is stored only in the database, so it is neither written to XML nor shown.
      listDefinitions.AddPropertyDefinition("TaskId", "Task ID", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
      ' Most task columns use the full flag set: stored in XML, the database and the node-local
      ' object, and visible.
      listDefinitions.AddPropertyDefinition("DisplayOrder", "Display Order", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      listDefinitions.AddPropertyDefinition("CreatedBy", "Created By", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      listDefinitions.AddPropertyDefinition("CreationDate", "Creation Date", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      listDefinitions.AddPropertyDefinition("Note", "Note", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      listDefinitions.AddPropertyDefinition("IsTask", "Is Task", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      listDefinitions.AddPropertyDefinition("IsComplete", "Is Complete", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      listDefinitions.AddPropertyDefinition("Status", "Status", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      listDefinitions.AddPropertyDefinition("Priority", "Priority", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      listDefinitions.AddPropertyDefinition("DueDate", "Due Date", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      listDefinitions.AddPropertyDefinition("CompletionDate", "Completion Date", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      listDefinitions.AddPropertyDefinition("AssignedTo", "Assigned To", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      listDefinitions.AddPropertyDefinition("ChecklistItemId", "Checklist Item ID", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      ' Registered with no flags, so IsVirtualTask is not persisted anywhere and not shown.
      listDefinitions.AddPropertyDefinition("IsVirtualTask", "Completion Date", VeltaLiaNodePropertyFlags.None, "", "", "")
      listDefinitions.AddPropertyDefinition("IsChecklistTask", "", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject Or VeltaLiaNodePropertyFlags.Visible, "", "", "")
      ' ServerDate has every storage flag but not Visible. It is the only entry that passes a
      ' non-empty fourth argument, "LastUpdated".
      listDefinitions.AddPropertyDefinition("ServerDate", "", VeltaLiaNodePropertyFlags.InXml Or VeltaLiaNodePropertyFlags.InDatabase Or VeltaLiaNodePropertyFlags.InNodeLocalObject, "LastUpdated", "", "")
      ' These entries, from OriginalModifiedDate through LastDownloaded, are stored only in XML
      ' and are not visible.
      listDefinitions.AddPropertyDefinition("OriginalModifiedDate", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("LastModifiedDate", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("TaskStatus", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("LastUploaded", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("LastDownloaded", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
    End Sub

    Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)
      MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
    End Sub

#Region "Columns"
    ''' <summary>
    ''' Each column getter creates its wrapper on the first read, so callers never receive Nothing.
    ''' Because the properties are ReadOnly, callers change a column through its Value rather than
    ''' by replacing the wrapper.
    ''' </summary>
    Public ReadOnly Property TaskId() As VeltaLiaDxInteger
      Get
        If mvarTaskId Is Nothing Then
          mvarTaskId = New VeltaLiaDxInteger
        End If

        Return (mvarTaskId)
      End Get
    End Property

    Public ReadOnly Property DisplayOrder() As VeltaLiaDxInteger
      Get
        If mvarDisplayOrder Is Nothing Then
          mvarDisplayOrder = New VeltaLiaDxInteger
        End If

        Return (mvarDisplayOrder)
      End Get
    End Property

    Public ReadOnly Property AssignedTo() As VeltaLiaDxString
      Get
        If mvarAssignedTo Is Nothing Then
          mvarAssignedTo = New VeltaLiaDxString
        End If

        Return (mvarAssignedTo)
      End Get
    End Property

    Public ReadOnly Property CompletionDate() As VeltaLiaDxDate
      Get
        If mvarCompletionDate Is Nothing Then
          mvarCompletionDate = New VeltaLiaDxDate
        End If

        Return (mvarCompletionDate)
      End Get
    End Property

    Public ReadOnly Property CreationDate() As VeltaLiaDxDate
      Get
        If mvarCreationDate Is Nothing Then
          mvarCreationDate = New VeltaLiaDxDate
        End If

        Return (mvarCreationDate)
      End Get
    End Property

    Public ReadOnly Property CreatedBy() As VeltaLiaDxInteger
      Get
        If mvarCreatedBy Is Nothing Then
          mvarCreatedBy = New VeltaLiaDxInteger
        End If

        Return (mvarCreatedBy)
      End Get
    End Property

    Public ReadOnly Property DueDate() As VeltaLiaDxDate
      Get
        If mvarDueDate Is Nothing Then
          mvarDueDate = New VeltaLiaDxDate
        End If

        Return (mvarDueDate)
      End Get
    End Property
    Public ReadOnly Property IsComplete() As VeltaLiaDxBoolean
      Get
        If mvarIsComplete Is Nothing Then
          mvarIsComplete = New VeltaLiaDxBoolean
        End If

        Return (mvarIsComplete)
      End Get
    End Property

    Public ReadOnly Property IsTask() As VeltaLiaDxBoolean
      Get
        If mvarIsTask Is Nothing Then
          mvarIsTask = New VeltaLiaDxBoolean
        End If

        Return (mvarIsTask)
      End Get
    End Property

    Public ReadOnly Property Note() As VeltaLiaDxString
      Get
        If mvarNote Is Nothing Then
          mvarNote = New VeltaLiaDxString
        End If

        Return (mvarNote)
      End Get
    End Property

    Public ReadOnly Property Priority() As VeltaLiaDxInteger
      Get
        If mvarPriority Is Nothing Then
          mvarPriority = New VeltaLiaDxInteger
        End If

        Return (mvarPriority)
      End Get
    End Property

    Public ReadOnly Property ChecklistItemId() As VeltaLiaDxInteger
      Get
        If mvarChecklistItemId Is Nothing Then
          mvarChecklistItemId = New VeltaLiaDxInteger
        End If

        Return (mvarChecklistItemId)
      End Get
    End Property

    Public ReadOnly Property IsVirtualTask() As VeltaLiaDxBoolean
      Get
        If mvarIsVirtualTask Is Nothing Then
          mvarIsVirtualTask = New VeltaLiaDxBoolean
        End If

        Return (mvarIsVirtualTask)
      End Get
    End Property

    Public ReadOnly Property IsChecklistTask() As VeltaLiaDxBoolean
      Get
        If mvarIsChecklistTask Is Nothing Then
          mvarIsChecklistTask = New VeltaLiaDxBoolean
        End If

        Return (mvarIsChecklistTask)
      End Get
    End Property

    Public ReadOnly Property Status() As VeltaLiaDxString
      Get
        If mvarStatus Is Nothing Then
          mvarStatus = New VeltaLiaDxString
        End If

        Return (mvarStatus)
      End Get
    End Property

    Public ReadOnly Property ServerDate() As VeltaLiaDxDate
      Get
        If mvarServerDate Is Nothing Then
          mvarServerDate = New VeltaLiaDxDate
        End If

        Return (mvarServerDate)
      End Get
    End Property

    Public ReadOnly Property OriginalModifiedDate() As VeltaLiaDxDate
      Get
        If mvarOriginalModifiedDate Is Nothing Then
          mvarOriginalModifiedDate = New VeltaLiaDxDate
        End If

        Return (mvarOriginalModifiedDate)
      End Get
    End Property

    Public ReadOnly Property LastModifiedDate() As VeltaLiaDxDate
      Get
        If mvarLastModifiedDate Is Nothing Then
          mvarLastModifiedDate = New VeltaLiaDxDate
        End If

        Return (mvarLastModifiedDate)
      End Get
    End Property

    ''' <summary>
    ''' Backed by mvarTaskSynchStatus; the enum wrapper is typed to VeltaLiaTaskSynchStatus.
    ''' </summary>
    Public ReadOnly Property TaskStatus() As VeltaLiaDxEnum(Of VeltaLiaTaskSynchStatus)
      Get
        If mvarTaskSynchStatus Is Nothing Then
          mvarTaskSynchStatus = New VeltaLiaDxEnum(Of VeltaLiaTaskSynchStatus)
        End If

        Return (mvarTaskSynchStatus)
      End Get
    End Property

    Public ReadOnly Property LastUploaded() As VeltaLiaDxDate
      Get
        If mvarLastUploaded Is Nothing Then
          mvarLastUploaded = New VeltaLiaDxDate
        End If

        Return (mvarLastUploaded)
      End Get
    End Property

    Public ReadOnly Property LastDownloaded() As VeltaLiaDxDate
      Get
        If mvarLastDownloaded Is Nothing Then
          mvarLastDownloaded = New VeltaLiaDxDate
        End If

        Return (mvarLastDownloaded)
      End Get
    End Property
#End Region

    ''' <summary>
    ''' Used as a bit flag by AssignedToDisplayText; None is 0 and selects the full display name.
    ''' </summary>
    Public Enum AssignedToDisplayTextOptions
      None
      ShowInitials = 1
    End Enum
  End Class

  ''' <summary>
  ''' A named, ordered list of task set items. The list order is the item order.
  ''' </summary>
  Public Class VeltaLiaTaskSet
    Inherits List(Of VeltaLiaTaskSetItem)

    Private mvarSetName As String

    Public Sub New()
      ' Starts with an empty name, so SetName is never Nothing on a new set.
      mvarSetName = String.Empty
    End Sub

    Public Property SetName() As String
      Get
        Return (mvarSetName)
      End Get
      Set(ByVal value As String)
        mvarSetName = value
      End Set
    End Property

    ''' <summary>
    ''' Returns the set name, so a set shows as its name wherever ToString is used.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return SetName
    End Function

    ''' <summary>
    ''' Returns the first item whose description matches after both sides are lowercased and
    ''' trimmed, or Nothing when no item matches.
    ''' </summary>
    Public Function FindByDescription(ByVal strDescription As String) As VeltaLiaTaskSetItem
      For Each qtTaskSetItem As VeltaLiaTaskSetItem In Me
        ' For example, "  Call Client " matches an item described as "call client".
        If qtTaskSetItem.Description.Value.ToLower().Trim = strDescription.ToLower().Trim Then
          Return qtTaskSetItem
        End If
      Next

      Return Nothing
    End Function

    ''' <summary>
    ''' Both items must already be in this set, because IndexOf returns -1 for a missing item and
    ''' the indexer then throws. Passing the same item twice leaves the list unchanged.
    ''' </summary>
    Public Sub SwapItems(ByVal qtItemAbove As VeltaLiaTaskSetItem, ByVal qtItemBelow As VeltaLiaTaskSetItem)
      Dim intIndex1 As Integer = IndexOf(qtItemAbove)
      Dim intIndex2 As Integer = IndexOf(qtItemBelow)

      Me(intIndex1) = qtItemBelow
      Me(intIndex2) = qtItemAbove
    End Sub

    ''' <summary>
    ''' Returns an independent set: the items are new objects made by CopyFrom, not shared with this
    ''' set.
    ''' </summary>
    Public Function Clone() As VeltaLiaTaskSet
      Dim qtTaskSet As VeltaLiaTaskSet

      qtTaskSet = New VeltaLiaTaskSet()
      qtTaskSet.CopyFrom(Me)

      Return qtTaskSet
    End Function

    ''' <summary>
    ''' Replaces this set's name and items with copies from another set. Only each item's
    ''' Description is copied; any other node data on the items is not carried over.
    ''' </summary>
    Public Sub CopyFrom(ByVal taskSet As VeltaLiaTaskSet)
      Dim qtTaskSetItem As VeltaLiaTaskSetItem
      Dim qtNewTaskSetItem As VeltaLiaTaskSetItem

      SetName = taskSet.SetName

      ' Clear runs before the loop, so passing the set itself leaves it empty.
      Clear()

      For Each qtTaskSetItem In taskSet
        qtNewTaskSetItem = New VeltaLiaTaskSetItem
        qtNewTaskSetItem.Description.Value = qtTaskSetItem.Description.Value

        Add(qtNewTaskSetItem)
      Next
    End Sub
  End Class

End Namespace


''' <summary>
''' An item in a task set. Its Description comes from the base node, and it keeps its own shared
''' definition list, separate from the one used by task nodes.
''' </summary>
Public Class VeltaLiaTaskSetItem
Inherits Node.Base.VeltaLiaNode
Private Shared mvarNodePropertyDefinitions As Node.Base.VeltaLiaNodePropertyDefinitionList


''' <summary>
''' Builds this class's definition list once on the first read and shares it across all items.
''' </summary>
Public Overrides ReadOnly Property NodePropertyDefinitions() As Node.Base.VeltaLiaNodePropertyDefinitionList
  Get
    If mvarNodePropertyDefinitions Is Nothing Then
      mvarNodePropertyDefinitions = New Node.Base.VeltaLiaNodePropertyDefinitionList

      Me.InitializePropertyDefinitions(mvarNodePropertyDefinitions)
    End If

    Return mvarNodePropertyDefinitions
  End Get
End Property

''' <summary>
''' Adds no definitions of its own, so items carry only the base node's properties.
''' </summary>
Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As Node.Base.VeltaLiaNodePropertyDefinitionList)
  MyBase.InitializePropertyDefinitions(listDefinitions)
End Sub


''' <summary>
''' Delegates entirely to the base implementation.
''' </summary>
Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)
  MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
End Sub

End Class
