' Reads tab-page section definitions from XML into section, row and control lists, and drives
' three chained combo boxes that attach module shapes from a Visio document to a master controller
' shape. Reading a section replaces any earlier section with the same ID, and each control takes
' its section ID as a name suffix. The module manager must be initialized after construction:
' Initialize reads the saved slot values from the master shape, scans every page for candidate
' shapes, fills the boxes and only then hooks the change handler. The handler keeps CurrentValues
' in step with the boxes, and SaveFormValuesToShape writes the slots and the link cells back to
' the shapes.
Imports System.Collections.Generic
Imports System.Xml
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Visio
Imports Aldenor.Xml.SwXml
Imports Aldenor.Types.SwString
Imports Aldenor.Windows.Forms.SwComboBox

Public Class DsUcTabPageSection
  Public Property ID As String = String.Empty
  Public Property SectionTitle As String = String.Empty
  Public Property SectionType As DsUcTabPageSectionType
  Public Property Rows As New DsUcTabPageSectionRowList
  Public Property EnablerID As String = String.Empty
  Public Property EnablerCombo As String = String.Empty
  Public Property IoPointTable As New DsUcTabPageIoPointTable
End Class

Public Class DsUcTabPageSectionList
  Inherits List(Of DsUcTabPageSection)

  Public Sub LoadFromXml(ByVal xmlSections As XmlElement,
                         ByVal controller As DsUcController)

    If xmlSections Is Nothing Then Exit Sub

    ' Each "Section" child becomes one section; a Nothing element leaves the list unchanged.
    For Each xmlSection As XmlElement In FindChildElementsByName(xmlSections, "Section")
      Dim section As New DsUcTabPageSection
      With section
        .ID = GetAttributeString(xmlSection, "ID")
        .SectionTitle = GetAttributeString(xmlSection, "SectionTitle")
        .EnablerID = GetAttributeString(xmlSection, "EnablerID")
        .EnablerCombo = GetAttributeString(xmlSection, "EnablerCombo")
        .SectionType = GetAttributeEnum(xmlSection, "SectionType", DsUcTabPageSectionType.None)
        ' ID is set before the rows load because row loading copies section.ID into each control's
        ' NameSuffix.
        .Rows.LoadFromXml(xmlSection, controller, section)
        .IoPointTable.LoadFromXml(xmlSection, controller)
      End With

      ' A section with the same ID is removed before the new one is appended, so a later
      ' definition replaces an earlier one but moves to the end of the list. Removing inside For
      ' Each works only because Exit For leaves the loop before the enumerator moves on.
      For Each s As DsUcTabPageSection In Me
        If s.ID = section.ID Then
          Remove(s)
          Exit For
        End If
      Next

      Me.Add(section)
    Next

  End Sub

End Class

'_________________________________________________________________DsUcTabPageSection

Public Class DsUcTabPageSectionRow
  Public Property Controls As New DsUcTabPageControlList
  Public Property EnablerID As String = String.Empty
  Public Property EnablerCombo As String = String.Empty
  Public Section As DsUcTabPageSection
End Class

Public Class DsUcTabPageSectionRowList
  Inherits List(Of DsUcTabPageSectionRow)

  Public Sub LoadFromXml(ByVal xmlSection As XmlElement,
                         ByVal controller As DsUcController,
                         ByVal section As DsUcTabPageSection)

    For Each xmlRow As XmlElement In FindChildElementsByName(xmlSection, "Row")

      Dim row As New DsUcTabPageSectionRow
      With row
        ' Back-reference from each row to the section that owns it.
        .Section = section
        .EnablerID = GetAttributeString(xmlRow, "EnablerID")
        .EnablerCombo = GetAttributeString(xmlRow, "EnablerCombo")
        ' The row's enabler attributes are also copied onto its control list, so both carry the
        ' same values.
        .Controls.EnablerID = GetAttributeString(xmlRow, "EnablerID")
        .Controls.EnablerCombo = GetAttributeString(xmlRow, "EnablerCombo")

        For Each xmlControl As XmlElement In FindChildElementsByName(xmlRow, "Control")
          Dim control As DsUcTabPageControl = DsUcTabPageControl.CreateFromXml(xmlControl, controller)
          ' For example, a section with ID "S2" gives every control in all its rows the suffix
          ' "S2"; with no section or an empty ID the suffix is left unchanged.
          If Not section Is Nothing AndAlso section.ID <> String.Empty Then
            control.NameSuffix = section.ID
          End If
          .Controls.Add(control)
        Next

        Me.Add(row)
      End With

    Next

  End Sub

End Class

'_________________________________________________________________DsUcTabPageXpModuleManager

Public Class DsUcTabPageXpModuleManager
  ''' <summary>
  ''' Arrays declared with bound 3 have four elements; only indices 1 to 3 are used, so a slot
  ''' number equals the module position IO1 to IO3.
  ''' </summary>
  Public ComboBox(3) As ComboBox
  Public CurrentValues(3) As String
  Public MasterControllerShape As DsShape
  Public XpShapes As New List(Of DsShape)
  Public CurrentModuleShapes As New List(Of DsShape)
  ''' <summary>
  ''' True while RefreshComboBoxes is rebuilding the boxes, so a nested refresh returns at once.
  ''' </summary>
  Private IgnoreEvents As Boolean = False

  ''' <summary>
  ''' The section needs at least three rows whose second control (index 1) is a ComboBox; row i-1
  ''' feeds slot i.
  ''' </summary>
  Public Sub New(ByVal tp As DsUcTabPage,
                 ByVal section As DsUcTabPageSection)
    For i As Integer = 1 To 3
      ComboBox(i) = DirectCast(section.Rows(i - 1).Controls(1).Control, ComboBox)
    Next
    tp.XpModuleManager = Me
  End Sub

  Public Sub New(ByVal cbxModule1 As ComboBox,
                 ByVal cbxModule2 As ComboBox,
                 ByVal cbxModule3 As ComboBox)
    ComboBox(1) = cbxModule1
    ComboBox(2) = cbxModule2
    ComboBox(3) = cbxModule3
  End Sub

  ''' <summary>
  ''' Order matters: slot values are loaded before the refresh so the boxes can select them, the
  ''' scan comes before the refresh because the item lists come from XpShapes, and handlers are
  ''' added last so filling the boxes is not taken as an edit. The return value is always empty.
  ''' </summary>
  Public Function Initialize(ByVal shpMasterControllerShape As DsShape) As String
    MasterControllerShape = shpMasterControllerShape
    LoadValuesFromShape()
    ScanForXpModuleShapes(shpMasterControllerShape.Shape.Document)
    RefreshComboBoxes()
    AddEventHandlers()
    Return String.Empty
  End Function

  Private Sub AddEventHandlers()
    For i As Integer = 1 To 3
      AddHandler ComboBox(i).SelectedIndexChanged, AddressOf OnComboBoxSelectedIndexChanged
    Next
  End Sub

  Private Sub RemoveEventHandlers()
    For i As Integer = 1 To 3
      RemoveHandler ComboBox(i).SelectedIndexChanged, AddressOf OnComboBoxSelectedIndexChanged
    Next
  End Sub

  Private Sub ScanForXpModuleShapes(ByVal visDoc As Document)
    XpShapes.Clear()

    ' The master's Prop.P11 tag decides which in-use modules belong to this controller.
    Dim currentMasterControllerBomTag As String = MasterControllerShape.GetCellStringValue("Prop.P11").Trim
    For Each pg As Page In visDoc.Pages
      For Each shp As Shape In pg.Shapes

        Dim dsShp As New DsShape(shp)
        If Not IsXpModuleShape(dsShp) Then Continue For

        ' A recorded shape ID that is not the shape's own ID is treated as stale: the flags are
        ' cleared and the shape is offered as free. A module truly in use is kept only if its
        ' parent tag matches this master, and it is then also listed in CurrentModuleShapes.
        If dsShp.GetCellBooleanValue("Prop.DsIoModuleInUse") Then
          Dim inUseById As Integer = dsShp.GetCellIntegerValue("Prop.DsIoModuleInUseShapeId")
          If dsShp.Shape.ID <> inUseById Then
            dsShp.SetCellBooleanValue("Prop.DsIoModuleInUse", False)
            dsShp.SetCellIntegerValue("Prop.DsIoModuleInUseShapeId", 0)
          Else
            Dim moduleParentBomTag As String = dsShp.GetCellStringValue("Prop.DsIoModuleParent")
            If moduleParentBomTag = currentMasterControllerBomTag Then
              CurrentModuleShapes.Add(dsShp)
            Else
              Continue For
            End If
          End If
        End If

        ' Display-class shapes whose Prop.P12 contains "-S" are never offered.
        Const XpDisplayRoleString As String = "-S"
        Dim roleString As String = dsShp.GetCellStringValue("Prop.P12")
        If roleString.Contains(XpDisplayRoleString) AndAlso
            IsXpDisplayShape(dsShp) Then Continue For
        ' Only the first shape with a given Prop.P11 tag is kept, so duplicate tags appear once.
        If GetModuleShape(dsShp.GetCellStringValue("Prop.P11")) Is Nothing Then
          XpShapes.Add(dsShp)
        End If
      Next
    Next
  End Sub

  Private Sub LoadValuesFromShape()
    CurrentValues(1) = MasterControllerShape.GetCellStringValue("Prop.DsIoModule1")
    CurrentValues(2) = MasterControllerShape.GetCellStringValue("Prop.DsIoModule2")
    CurrentValues(3) = MasterControllerShape.GetCellStringValue("Prop.DsIoModule3")
  End Sub

  Private Sub EnableDisableControls()
    If ComboBox(1).SelectedIndex = -1 Then
      ComboBox(2).SelectedIndex = -1
      ComboBox(2).Enabled = False
      ComboBox(3).SelectedIndex = -1
      ComboBox(3).Enabled = False
    Else
      ComboBox(2).Enabled = True
    End If
    If ComboBox(2).SelectedIndex = -1 Then
      ComboBox(3).SelectedIndex = -1
      ComboBox(3).Enabled = False
    Else
      ComboBox(3).Enabled = True
    End If
  End Sub

  Public Sub RefreshComboBoxes()
    If IgnoreEvents Then Exit Sub
    Debug.WriteLine(Now & vbTab & "XpModule ComboBox Refresh")
    ' Handlers are detached so that clearing items and setting SelectedIndex below do not re-enter
    ' OnComboBoxSelectedIndexChanged.
    RemoveEventHandlers()
    IgnoreEvents = True

    Dim isDisplayShape As Boolean

    ' Index 0 of each box is an empty entry, so SelectedIndex > 0 means a real module is chosen.
    ComboBox(1).Items.Clear()
    ComboBox(1).Items.Add(String.Empty)
    For Each shp As DsShape In XpShapes
      ComboBox(1).Items.Add(shp.GetCellStringValue("Prop.P11"))
    Next
    SetSelectedStringValue(ComboBox(1), CurrentValues(1))

    isDisplayShape = IsXpDisplayShape(GetModuleShape(CurrentValues(1)))
    ' Box 2 opens only when box 1 holds a non-display module. Example: tags A, B and display D;
    ' with A in slot 1, box 2 lists "", B, D; choosing D there keeps box 3 disabled, while
    ' choosing B gives box 3 "", D.
    If Not (ComboBox(1).SelectedIndex > 0 AndAlso Not isDisplayShape) Then
      ComboBox(2).SelectedIndex = -1
      ComboBox(2).Enabled = False
      ComboBox(3).SelectedIndex = -1
      ComboBox(3).Enabled = False

    Else
      ComboBox(2).Enabled = True
      ComboBox(2).Items.Clear()
      ComboBox(2).Items.Add(String.Empty)
      For Each shp As DsShape In XpShapes
        Dim bomTag As String = shp.GetCellStringValue("Prop.P11")
        If bomTag <> CurrentValues(1) Then ComboBox(2).Items.Add(bomTag)
      Next
      SetSelectedStringValue(ComboBox(2), CurrentValues(2))

      isDisplayShape = IsXpDisplayShape(GetModuleShape(CurrentValues(2)))
      If Not (ComboBox(2).SelectedIndex > 0 AndAlso Not isDisplayShape) Then
        ComboBox(3).SelectedIndex = -1
        ComboBox(3).Enabled = False

      Else
        ComboBox(3).Enabled = True
        ComboBox(3).Items.Clear()
        ComboBox(3).Items.Add(String.Empty)
        ' Box 3 lists only display-class shapes, including any already picked in slots 1 and 2.
        For Each shp As DsShape In XpShapes
          If Not IsXpDisplayShape(shp) Then Continue For
          ComboBox(3).Items.Add(shp.GetCellStringValue("Prop.P11"))
        Next
        SetSelectedStringValue(ComboBox(3), CurrentValues(3))
      End If
    End If

    IgnoreEvents = False
    AddEventHandlers()
  End Sub

  Public Sub SaveFormValuesToShape()
    With MasterControllerShape
      .SetCellStringValue("Prop.DsIoModule1", CurrentValues(1))
      .SetCellStringValue("Prop.DsIoModule2", CurrentValues(2))
      .SetCellStringValue("Prop.DsIoModule3", CurrentValues(3))
      Dim moduleParentBomTag As String = .GetCellStringValue("Prop.P11")

      ' Every module previously attached to this master is unlinked first, so a module dropped
      ' from a slot keeps no stale parent or names; modules still chosen are linked again below.
      For Each shpXp As DsShape In CurrentModuleShapes
        shpXp.SetCellBooleanValue("Prop.DsIoModuleInUse", False)
        shpXp.SetCellIntegerValue("Prop.DsIoModuleInUseShapeId", 0)
        shpXp.SetCellIntegerValue("Prop.DsIoModulePosition", 0)
        shpXp.SetCellStringValue("Prop.DsIoModuleParent", String.Empty)
        shpXp.SetCellStringValue("User.FromIoModuleName", String.Empty)
        shpXp.SetCellStringValue("User.ToIoModuleName", String.Empty)
        shpXp.SetCellStringValue("User.IoModuleName", String.Empty)
      Next

      ' The master points to IO1 only when slot 1 has a value.
      If CurrentValues(1) <> String.Empty Then
        .SetCellStringValue("User.ToIoModuleName", "To: " & moduleParentBomTag & ":IO1")
      Else
        .SetCellStringValue("User.ToIoModuleName", String.Empty)
      End If

      For i As Integer = 1 To 3
        ' A slot whose tag matches no shape in XpShapes is skipped.
        Dim shp As DsShape = GetModuleShape(CurrentValues(i))
        If shp Is Nothing Then Continue For

        shp.SetCellBooleanValue("Prop.DsIoModuleInUse", True)
        shp.SetCellIntegerValue("Prop.DsIoModuleInUseShapeId", shp.Shape.ID)
        shp.SetCellIntegerValue("Prop.DsIoModulePosition", i)
        shp.SetCellStringValue("Prop.DsIoModuleParent", moduleParentBomTag)
        shp.SetCellStringValue("User.IoModuleName", moduleParentBomTag & ":IO" & i.ToString)
        ' Example with master tag C1 and slots A, B, empty: A gets IoModuleName "C1:IO1", From
        ' "To: C1" and To "To: C1:IO2"; B gets "C1:IO2", From "To: C1:IO1" and an empty To, since
        ' slot 3 is empty.
        shp.SetCellStringValue("User.FromIoModuleName", "To: " & moduleParentBomTag & IIf(i > 1, ":IO" & _
                                                                                         (i - 1).ToString, ""))

        If i < 3 AndAlso CurrentValues(i + 1) <> String.Empty Then
          shp.SetCellStringValue("User.ToIoModuleName", "To: " & moduleParentBomTag & _
                                                         ":IO" & (i + 1).ToString)
        Else
          shp.SetCellStringValue("User.ToIoModuleName", String.Empty)
        End If
      Next
    End With
  End Sub

  Private Sub OnComboBoxSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    ' All three slots are reread before and after the refresh, because the refresh may clear the
    ' boxes after the one that changed.
    For i As Integer = 1 To 3
      CurrentValues(i) = GetSelectedItemAsString(ComboBox(i))
    Next
    RefreshComboBoxes()
    For i As Integer = 1 To 3
      CurrentValues(i) = GetSelectedItemAsString(ComboBox(i))
    Next
  End Sub

  Private Function IsXpModuleShape(ByVal shp As DsShape) As Boolean
    If shp Is Nothing Then Return False
    ' Only the text after the last "." of the class name is compared, and the "xP" prefix test is
    ' case-sensitive.
    Dim shapeClassName As String = StrRightAfterLastString(shp.GetShapeClassName, ".")
    Return shapeClassName.StartsWith("xP")
  End Function

  Private Function IsXpDisplayShape(ByVal shp As DsShape) As Boolean
    If shp Is Nothing Then Return False
    Dim shapeClassName As String = StrRightAfterLastString(shp.GetShapeClassName, ".")
    Return shapeClassName = "xPDisplay"
  End Function

  ''' <summary>
  ''' Returns the first XpShapes entry whose Prop.P11 equals the tag, or Nothing. Shapes skipped
  ''' during the scan are never found.
  ''' </summary>
  Private Function GetModuleShape(ByVal strBomTag As String) As DsShape
    For Each shp As DsShape In XpShapes
      If shp.GetCellStringValue("Prop.P11") = strBomTag Then Return shp
    Next
    Return Nothing
  End Function

End Class
