' Holds the controls of one tab page group, loads or merges them from XML, and wires
' enable/disable events between them. LoadFromXml reads group-level enabler settings and matches
' child elements to existing controls by ID, updating a match or creating a new control. The two
' Create…EnablerEvents methods run once the WinForms controls exist. They link each dependent
' control's Tag info to the enabler checkboxes or comboboxes, then fire each enabler once so the
' dependents start in a consistent state.
Imports Aldenor.Xml
Imports Aldenor.Types

Public Class DsUcTabPageControlList
	Inherits List(Of DsUcTabPageControl)

	Public Sub New()
	End Sub

	''' <summary>
	''' Group-wide enabler applied to every control in the list, in addition to each control's own
	''' enablers.
	''' </summary>
	Public Property EnablerID As String = String.Empty
	Public Property EnablerCombo As String = String.Empty

	Public Property EnablerComboValues As String = String.Empty

	''' <summary>
	''' Merges rather than replaces: an element whose ID matches an existing control reloads that
	''' control, so a second XML source can override attributes of controls already loaded.
	''' </summary>
	Public Sub LoadFromXml(xmlControls As System.Xml.XmlElement, controller As DsUcController, strNameSuffix As String,
						   Optional strChildElementTag As String = "Control")

		EnablerID = SwXml.GetAttributeString(xmlControls, "EnablerID", "")
		EnablerCombo = SwXml.GetAttributeString(xmlControls, "EnablerComboID", "")
		EnablerComboValues = SwXml.GetAttributeString(xmlControls, "EnablerComboValues", "")

		For Each _
			xmlControl As System.Xml.XmlElement In SwXml.FindChildElementsByName(xmlControls, strChildElementTag)
			Dim strControlID As String = SwXml.GetAttributeString(xmlControl, "ID", "")
			Dim c As DsUcTabPageControl = FindControlByID(strControlID)
			Dim nc As DsUcTabPageControl
			If c Is Nothing Then
				nc = DsUcTabPageControl.CreateFromXml(xmlControl, controller)
				Add(nc)
			Else
				nc = c
				nc.LoadFromXml(xmlControl)
			End If
			nc.ParentList = Me
		Next

	End Sub

	''' <summary>
	''' Case-insensitive match on ID; returns the first match or Nothing.
	''' </summary>
	Public Function FindControlByID(strID As String) As DsUcTabPageControl
		For Each c As DsUcTabPageControl In Me
			If c.ID.ToLower = strID.ToLower Then
				Return c
			End If
		Next
		Return Nothing
	End Function


	Public Function FindWinFormControlByTabPageControlID(strID As String) As Control
		For Each c As DsUcTabPageControl In Me
			If c.ID.ToLower = strID.ToLower Then
				Return c.Control
			End If
		Next
		Return Nothing
	End Function

	''' <summary>
	''' For each control, gathers its own, overriding and group enabler IDs, splits entries joined
	''' by ";" and removes self-references. It then registers each found checkbox on the control's
	''' Tag info and hooks CheckedChanged to its OnEnableDisable.
	''' </summary>
	Public Sub CreateCheckboxEnablerEvents(listOverridingEnablerIDs As List(Of String), intRow As Integer)

		Dim setControlChecked As New List(Of System.Windows.Forms.CheckBox)
		For Each destControl As DsUcTabPageControl In Me
			' Multi-row controls without OrRowSpan are wired only on rows that are multiples of
			' RowSpan, e.g. RowSpan 2 wires rows 0, 2 and 4 and skips rows 1 and 3.
			If destControl.RowSpan > 1 AndAlso destControl.EnablerFunction <> DsUcTabPageControlEnablerFunction.OrRowSpan AndAlso intRow Mod destControl.RowSpan <> 0 Then Continue For
			Dim ci As New List(Of String)
			ci.AddRange(destControl.EnablerIds)
			If listOverridingEnablerIDs IsNot Nothing Then
				ci.AddRange(listOverridingEnablerIDs)
			End If
			If EnablerID <> String.Empty Then ci.Add(EnablerID)
			Dim l As List(Of String) = ci
			ci = New List(Of String)
			' Splits combined entries, e.g. "a;!b" becomes "a" and "!b".
			For Each strID As String In l
				If strID.Trim = String.Empty Then Continue For
				If strID.Contains(";") Then
					Dim k As String() = strID.Split(";"c)
					For Each kk As String In strID.Split(";"c)
						ci.Add(kk)
					Next
				Else
					ci.Add(strID)
				End If
			Next
			ci = UniqueValues(ci)
			' A control never acts as its own enabler.
			If ci.Contains(destControl.ID) Then ci.Remove(destControl.ID)
			For Each s As String In ci
				Dim inverseLogic As Boolean = False
				' A leading "!" marks a disabler: "!b" looks up control "b" and adds it to
				' DisablerCheckboxes instead of EnablerCheckboxes.
				If s.StartsWith("!") Then
					inverseLogic = True
					s = Mid(s, 2)
				End If
				Dim enablerCheckbox As System.Windows.Forms.CheckBox = Me.FindWinFormControlByTabPageControlID(s)
				' IDs with no matching WinForms control in this list are ignored.
				If enablerCheckbox Is Nothing Then Continue For
				setControlChecked.Add(enablerCheckbox)
				With CType(destControl.Control.Tag, DsUcTabPageControlTagInfo)
					If inverseLogic Then
						.DisablerCheckboxes.Add(enablerCheckbox)
					Else
						.EnablerCheckboxes.Add(enablerCheckbox)
					End If
					.EnablerFunction = destControl.EnablerFunction
					AddHandler enablerCheckbox.CheckedChanged, AddressOf .OnEnableDisable
				End With
			Next

		Next
		setControlChecked = UniqueValues(setControlChecked)
		' Toggling raises CheckedChanged on each distinct enabler, so every hooked dependent
		' recomputes its state; each checkbox ends up unchecked.
		For Each c As System.Windows.Forms.CheckBox In setControlChecked
			c.Checked = True
			c.Checked = False
		Next

	End Sub


	''' <summary>
	''' Works like CreateCheckboxEnablerEvents but for comboboxes, without ";" splitting or "!"
	''' inversion; each entry is parsed by DsUcTabPageEnablerComboboxInfo and hooked through
	''' SelectedIndexChanged.
	''' </summary>
	Public Sub CreateComboboxEnablerEvents(listOverridingEnablerCombos As List(Of String), intRow As Integer)

		'first create all combo boxes and set tag data; then set combo boxes checked so that all dependant controls are enabled or disabled
		Dim setControlChecked As New List(Of DsUcTabPageEnablerComboboxInfo)
		For Each destControl As DsUcTabPageControl In Me
			If destControl.RowSpan > 1 AndAlso destControl.EnablerFunction <> DsUcTabPageControlEnablerFunction.OrRowSpan AndAlso intRow Mod destControl.RowSpan <> 0 Then Continue For
			Dim cl As New List(Of String)
			cl.AddRange(destControl.EnablerCombos)
			If listOverridingEnablerCombos IsNot Nothing Then cl.AddRange(listOverridingEnablerCombos)
			If EnablerCombo <> String.Empty Then cl.Add(EnablerCombo)

			cl = UniqueValues(cl)
			If cl.Contains(destControl.ID) Then cl.Remove(destControl.ID)
			For Each s As String In cl
				Dim ei As New DsUcTabPageEnablerComboboxInfo(s)
				ei.Combobox = Me.FindWinFormControlByTabPageControlID(ei.EnablerComboID)
				If ei.Combobox Is Nothing Then Continue For
				setControlChecked.Add(ei)
				With CType(destControl.Control.Tag, DsUcTabPageControlTagInfo)
					.EnablerComboboxes.Add(ei)
					.EnablerFunction = destControl.EnablerFunction
					AddHandler ei.Combobox.SelectedIndexChanged, AddressOf .OnEnableDisable
				End With
			Next

		Next
		setControlChecked = UniqueValues(setControlChecked)
		For Each ei As DsUcTabPageEnablerComboboxInfo In setControlChecked
			' Switches to a different index and back so SelectedIndexChanged fires while the
			' original selection is kept: a selected item goes to -1 and back, and no selection
			' (-1) goes to 0 and back, except that an empty list is skipped because index 0 does
			' not exist.
			Dim index As Integer = ei.Combobox.SelectedIndex
			Dim tempIndex As Integer = SwInteger.IIf(index >= 0, -1, 0)
			If tempIndex >= ei.Combobox.Items.Count Then Continue For
			ei.Combobox.SelectedIndex = tempIndex
			ei.Combobox.SelectedIndex = index
		Next

	End Sub

End Class
