' Provides shared helpers for ComboBox controls. They add items with optional filtering, select
' items by text or by SwListBoxItem value, read typed values from the selected SwListBoxItem, and
' fill the list from a DataTable. Several fill methods put an empty choice at index 0, and the Get
' methods return an empty or default result when nothing is selected. The sizing methods measure
' item text with a Graphics object from the combo box. From that width they set either the
' dropdown width or the control width.
Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports Aldenor.Data

Namespace Aldenor.Windows.Forms
Public Class SwComboBox
    Public Shared Sub AddRange(cbx As ComboBox, listStrings As List(Of String))
        For Each strValue As String In listStrings
            cbx.Items.Add(strValue)
        Next
    End Sub

	''' <summary>
	''' The checks run in order: empty string, then uniqueness, and the first one that applies exits
	''' without adding. With boolIgnoreCase, each item's ToString is lowered and compared. For
	''' example, "abc" is skipped when "Abc" exists. Otherwise Items.Contains uses Equals on the
	''' stored objects.
	''' </summary>
	Public Shared Sub AddConditionally(cbx As ComboBox, strValue As String, boolIgnoreEmptyString As Boolean, boolAddOnlyIfUnique As Boolean, boolIgnoreCase As Boolean)
		If boolIgnoreEmptyString Then
			If strValue = String.Empty Then
				Exit Sub
			End If
		End If
		If boolAddOnlyIfUnique Then
			If boolIgnoreCase = False Then
				If cbx.Items.Contains(strValue) Then
					Exit Sub
				End If
			Else
				For Each objItem As Object In cbx.Items
					If objItem.ToString.ToLower = strValue.ToLower Then
						Exit Sub
					End If
				Next
			End If
		End If
		cbx.Items.Add(strValue)
	End Sub
    Public Shared Function SetText(cbx As ComboBox, strText As String) As Boolean
        ' ' Seems to not be able to set just for Dropdown Style?!?!?
        Dim blnReturn As Boolean

        ' A DropDownList can only show existing items, so an exact ToString match is selected
        ' directly. With no match, the selection is cleared before Text is still assigned below.
        If cbx.DropDownStyle = ComboBoxStyle.DropDownList Then
            For i As Integer = 0 To cbx.Items.Count - 1
                If cbx.Items(i).ToString = strText Then
                    cbx.SelectedIndex = i
                    Return True
                End If
            Next

            cbx.SelectedIndex = -1
        End If

        Try
            cbx.Text = strText
            ' The result is True whenever the Text assignment does not throw, even if no item
            ' matched.
            blnReturn = True
        Catch ex As Exception
            blnReturn = False
        End Try

        Return blnReturn
    End Function
    Public Shared Function SetValueText(cbx As ComboBox, strValueText As String, Optional boolAddIfNotFound As Boolean = False, Optional strDisplayText As String = "") As Boolean
        ' Each item is cast to SwListBoxItem by the loop, so the list must hold only SwListBoxItem
        ' objects. The same holds for the other loops typed this way below.
        For Each lbi As SwListBoxItem In cbx.Items
            If lbi.ValueText = strValueText Then
                cbx.SelectedItem = lbi
                ' Text is set only for editable styles, because a DropDownList already shows the
                ' selected item.
                If cbx.DropDownStyle <> ComboBoxStyle.DropDownList Then
                    cbx.Text = lbi.DisplayText
                End If
                Return True
            End If
        Next

        If boolAddIfNotFound Then
            If strDisplayText = "" Then
                strDisplayText = strValueText
            End If
            Dim lbi As New SwListBoxItem(strDisplayText, strValueText)
            cbx.Items.Add(lbi)
            cbx.SelectedItem = lbi
        End If

        ' Returns False even when a new item was added and selected; True means only that an
        ' existing item was found.
        Return False
    End Function
    Public Shared Function SetValueInteger(cbx As ComboBox, intValueInteger As Integer) As Boolean
        For Each lbi As SwListBoxItem In cbx.Items
            If lbi.ValueInteger = intValueInteger Then
                cbx.SelectedItem = lbi
                Return True
            End If
        Next

        Return False
    End Function
	Public Shared Function SetSelectedStringValue(cbx As ComboBox, strValue As String, Optional boolAddIfNotFound As Boolean = False) As Boolean
		' Every item must be a String for this loop. Unlike SetValueText, it returns True after
		' adding.
		For Each strItemValue As String In cbx.Items
			If strItemValue = strValue Then
				cbx.SelectedItem = strValue
				Return True
			End If
		Next
		If boolAddIfNotFound Then
			cbx.Items.Add(strValue)
			cbx.SelectedItem = strValue
			Return True
		Else
			Return False
		End If
	End Function
    Public Shared Function GetSelectedItemAsString(cbx As ComboBox, Optional strDefault As String = "") As String
        If cbx.SelectedIndex = -1 Then
            Return strDefault
        Else
            ' The selected item must be a String, or the cast fails.
            Return CType(cbx.SelectedItem, String)
        End If
    End Function
    Public Shared Function GetSelectedSwListBoxItemValue(cbx As ComboBox) As String
        If cbx Is Nothing Then
            Return String.Empty
        End If
        If cbx.SelectedIndex = -1 Then
            Return String.Empty
        End If

        Dim strReturn As String
        Try
            ' A selected item that is not an SwListBoxItem makes the cast throw, which is caught
            ' and returned as an empty string.
            strReturn = CType(cbx.SelectedItem, SwListBoxItem).ValueText
        Catch ex As Exception
            strReturn = String.Empty
        End Try
        Return strReturn
    End Function
    Public Shared Function GetSelectedSwListBoxItemDisplayText(cbx As ComboBox) As String
        If cbx.SelectedIndex = -1 Then
            Return String.Empty
        End If

        Dim strReturn As String
        Try
            strReturn = CType(cbx.SelectedItem, SwListBoxItem).DisplayText
        Catch ex As Exception
            strReturn = String.Empty
        End Try
        Return strReturn
    End Function
	Public Shared Function GetSelectedSwListBoxItemDataRow(cbx As ComboBox) As System.Data.DataRow
		If cbx.SelectedIndex = -1 Then
			Return Nothing
		End If

		Dim drReturn As System.Data.DataRow
		Try
			' The empty first item made by PopulateFromDataTableDataRowValues holds no row, so
			' selecting it also gives Nothing.
			drReturn = CType(cbx.SelectedItem, SwListBoxItem).DataRow
		Catch ex As Exception
			drReturn = Nothing
		End Try

		Return drReturn
	End Function
	Public Shared Function GetSelectedSwListBoxItemIntegerValue(cbx As ComboBox) As Integer
        If cbx.SelectedIndex = -1 Then
            Return 0
        End If

        Dim intReturn As Integer
        Dim lbi As SwListBoxItem = CType(cbx.SelectedItem, SwListBoxItem)
        ' Integer items return ValueInteger. Text items are parsed with 0 passed as the default,
        ' so "42" gives 42. Any other value type leaves intReturn at 0.
        Select Case lbi.ValueType
            Case SwListBoxItemValueType.Integer
                intReturn = lbi.ValueInteger
            Case SwListBoxItemValueType.Text
                intReturn = Types.SwInteger.Parse(lbi.ValueText, 0, "")
        End Select

        Return intReturn
    End Function
    Public Shared Function GetSelectedSwListBoxItemDateValue(cbx As ComboBox) As DateTime
        If cbx.SelectedIndex = -1 Then
            Return Types.SwDate.EmptyDate()
        End If

        Dim timeReturn As DateTime
        Dim lbi As SwListBoxItem = CType(cbx.SelectedItem, SwListBoxItem)
        ' Integer-typed items are not converted and fall to the empty date, like nothing selected.
        ' Object values that cannot be cast fall back to Date.MinValue.
        Select Case lbi.ValueType
            Case SwListBoxItemValueType.Text
                timeReturn = Types.SwDate.Parse(lbi.ValueText, False)
            Case SwListBoxItemValueType.Object
                timeReturn = Types.SwDate.SafeCast(lbi.ValueObject, Date.MinValue)
            Case Else
                timeReturn = Types.SwDate.EmptyDate()
        End Select

        Return timeReturn
    End Function
    Public Shared Function GetSelectedSwListBoxItemEnumValue(Of T)(cbx As ComboBox) As T
        Dim intSelectedValue As Integer = GetSelectedSwListBoxItemIntegerValue(cbx)

        ' A missing selection becomes 0 first, which is then parsed into T with T's default value
        ' as the fallback.
        Return SwEnum.ParseInt(Of T)(intSelectedValue, CType(Nothing, T))
    End Function
    Public Shared Function SelectSwListBoxItemIntegerValue(cbx As ComboBox, intValueInteger As Integer) As Boolean
        For Each lbi As SwListBoxItem In cbx.Items
            If lbi.ValueInteger = intValueInteger Then
                cbx.SelectedItem = lbi
                Return True
            End If
        Next

        Return False
    End Function
    Public Shared Function SelectSwListBoxItemString(cbx As ComboBox, strValueText As String) As Boolean
        ' This matches on ToString, so it works for any item type. An item whose ToString fails is
        ' skipped, because the exception is swallowed.
        For Each value As Object In cbx.Items
            Try
                If value.ToString.Equals(strValueText) Then
                    cbx.SelectedItem = value
                    Return True
                End If
            Catch ex As Exception

            End Try
        Next

        Return False
    End Function
    Public Shared Function SelectSwListBoxItemTextValue(cbx As ComboBox, strValueText As String) As Boolean
        For Each lbi As SwListBoxItem In cbx.Items
            If lbi.ValueText = strValueText Then
                cbx.SelectedItem = lbi
                Return True
            End If
        Next

        Return False
    End Function
    Public Shared Function SelectSwListBoxItemDisplayText(cbx As ComboBox, strDisplayText As String) As Boolean
        For Each lbi As SwListBoxItem In cbx.Items
            If lbi.DisplayText = strDisplayText Then
                cbx.SelectedItem = lbi
                Return True
            End If
        Next

        Return False
    End Function
    Public Shared Function SelectSwListBoxItemObjectValue(cbx As ComboBox, objValue As Object) As Boolean
        For Each lbi As SwListBoxItem In cbx.Items
            ' This compares by reference identity. An equal value in a different object, such as a
            ' separately boxed Integer, does not match.
            If lbi.ValueObject Is objValue Then
                cbx.SelectedItem = lbi
                Return True
            End If
        Next

        Return False
    End Function
    Public Shared Function GetSelectedSwListBoxItemObjectValue(Of T)(cbx As ComboBox) As T
        If cbx.SelectedIndex = -1 Then
            ' With no selection, this returns Nothing, which becomes T's default value. Otherwise
            ' ValueObject must convert to T.
            Return Nothing
        End If

        Dim lbi As SwListBoxItem = CType(cbx.SelectedItem, SwListBoxItem)
        Return CType(lbi.ValueObject, T)
    End Function
    Public Shared Sub PopulateFromDataTable(cbx As ComboBox, dtData As DataTable, strDisplayField As String, strValueField As String, strEmptyDisplayText As String, strEmptyValueText As String)
        ' Existing items are cleared, and the empty choice always sits at index 0, ahead of the
        ' rows in table order.
        cbx.Items.Clear()
        cbx.Items.Add(New SwListBoxItem(strEmptyDisplayText, strEmptyValueText))

        For Each dr As DataRow In dtData.Rows
            cbx.Items.Add(New SwListBoxItem(SwDataRow.GetStringValue(dr, strDisplayField, "", ""), SwDataRow.GetStringValue(dr, strValueField, "", "")))
        Next
    End Sub
	Public Shared Sub PopulateFromDataTableIntegerValues(cbx As ComboBox, dtData As DataTable, strDisplayField As String, strValueField As String, strEmptyDisplayText As String, strEmptyValueText As String)
		cbx.Items.Clear()
		cbx.Items.Add(New SwListBoxItem(strEmptyDisplayText, strEmptyValueText))

		For Each dr As DataRow In dtData.Rows
			' The value field is read as an Integer, defaulting to 0, so the item can be used with
			' GetSelectedSwListBoxItemIntegerValue.
			cbx.Items.Add(New SwListBoxItem(SwDataRow.GetStringValue(dr, strDisplayField, "", ""), SwDataRow.GetIntegerValue(dr, strValueField, 0, 0)))
		Next
	End Sub
	Public Shared Sub PopulateFromDataTableDataRowValues(cbx As ComboBox, dtData As DataTable, strDisplayField As String, strEmptyDisplayText As String)
		cbx.Items.Clear()
		' The empty choice carries a Nothing DataRow, and every other item carries its source row
		' itself.
		cbx.Items.Add(New SwListBoxItem(strEmptyDisplayText, CType(Nothing, DataRow)))

		For Each dr As DataRow In dtData.Rows
			cbx.Items.Add(New SwListBoxItem(SwDataRow.GetStringValue(dr, strDisplayField, "", ""), dr))
		Next
	End Sub
    Public Shared Sub SetAutocompleteMode(cbx As ComboBox)
        cbx.AutoCompleteSource = AutoCompleteSource.ListItems
        cbx.AutoCompleteMode = AutoCompleteMode.SuggestAppend
    End Sub
    Public Shared Sub AutosizeDropDownWidth(cbx As ComboBox)
        ' The width starts at the control's own width, so the dropdown is never made narrower than
        ' the box. Every item must be a String.
        Dim intWidth As Integer = cbx.Width

        Dim imgGraphics As System.Drawing.Graphics
        imgGraphics = cbx.CreateGraphics()
        Dim objFont As System.Drawing.Font = cbx.Font
        Dim intScrollBarWidth As Integer

        ' A vertical scrollbar appears only when there are more items than MaxDropDownItems, so
        ' only then is its width added to each measured item. For example, width 120, longest text
        ' 150 and a 17-pixel scrollbar give 167.
        If cbx.Items.Count > cbx.MaxDropDownItems Then
            intScrollBarWidth = SystemInformation.VerticalScrollBarWidth
        Else
            intScrollBarWidth = 0
        End If

        Dim intNewWidth As Integer
        For Each strItem As String In cbx.Items
            intNewWidth = CInt(imgGraphics.MeasureString(strItem, objFont).Width) + intScrollBarWidth
            If intNewWidth > intWidth Then
                intWidth = intNewWidth
            End If
        Next

        cbx.DropDownWidth = intWidth

        imgGraphics.Dispose()
    End Sub
    Public Shared Sub AutosizeDropDownWidthForListBoxItems(cbx As ComboBox)
        Dim intWidth As Integer = GetMaxWidthForListBoxItems(cbx)
        cbx.DropDownWidth = intWidth
    End Sub
    Public Shared Sub AutosizeDropDownWidthForListBoxItemsText(cbx As ComboBox, listItems As List(Of String))
        Dim intWidth As Integer = GetMaxWidthForListBoxItemsText(cbx, listItems)

        cbx.DropDownWidth = intWidth
    End Sub
    Public Shared Sub AutosizeWidthForListBoxItems(cbx As ComboBox, Optional intMaxWidth As Integer = 0)
        Dim intWidth As Integer = GetMaxWidthForListBoxItems(cbx)

        If intMaxWidth > 0 Then
            ' When intMaxWidth is given and the measured width is more than intMaxWidth - 3, the
            ' width is capped at intMaxWidth - 3 plus the scrollbar width. For example, a maximum
            ' of 200 with a measured 250 gives 197 plus the scrollbar.
            If (intMaxWidth - 3) < intWidth Then
                cbx.Width = intMaxWidth - 3 + SystemInformation.VerticalScrollBarWidth
                Exit Sub
            End If
        End If
        cbx.Width = intWidth + SystemInformation.VerticalScrollBarWidth
    End Sub
    Public Shared Sub AutosizeWidthForListBoxItemsText(cbx As ComboBox, listItems As List(Of String), Optional intMaxWidth As Integer = 0)
        Dim intWidth As Integer = GetMaxWidthForListBoxItemsText(cbx, listItems)
        Dim intAllowedWidth As Integer = 0

        If intMaxWidth > 0 Then
            ' Here intMaxWidth is treated as a right-hand limit in the parent's coordinates, so
            ' the control's Left is subtracted. For example, 400 with Left 100 allows 297.
            intAllowedWidth = intMaxWidth - cbx.Left - 3
        End If

        If intMaxWidth > 0 Then
            If intAllowedWidth < intWidth Then
                cbx.Width = intAllowedWidth
                Exit Sub
            End If
        End If
        ' This width starts from 0 rather than the current width, so the control can shrink to fit
        ' the given texts.
        cbx.Width = intWidth
    End Sub
    ''' <summary>
    ''' Getting the string values. To change what is sent to be measured, override ToString.
    ''' </summary>
    Public Shared Function GetMaxWidthForListBoxItemsText(cbx As ComboBox, listItems As List(Of String)) As Integer
        ' Starting at 0 means an empty list returns 0. The fixed base width is added to every
        ' measured text, so the result is the widest text plus that amount.
        Dim intWidth As Integer = 0

        Dim imgGraphics As System.Drawing.Graphics
        imgGraphics = cbx.CreateGraphics()
        Dim objFont As System.Drawing.Font = cbx.Font

        Dim intBaseWidth As Integer = 22
        Dim intNewWidth As Integer = 0
        For Each strText As String In listItems
            intNewWidth = CInt(imgGraphics.MeasureString(strText, objFont).Width) + intBaseWidth
            If intNewWidth > intWidth Then
                intWidth = intNewWidth
            End If
        Next
        imgGraphics.Dispose()

        Return intWidth
    End Function
    Public Shared Function GetMaxWidthForListBoxItems(cbx As ComboBox) As Integer
        ' Starting from the current width means the result is never below it. Only DisplayText is
        ' measured, and every item must be an SwListBoxItem.
        Dim intWidth As Integer = cbx.Width

        Dim imgGraphics As System.Drawing.Graphics
        imgGraphics = cbx.CreateGraphics()
        Dim objFont As System.Drawing.Font = cbx.Font
        Dim intScrollBarWidth As Integer

        If cbx.Items.Count > cbx.MaxDropDownItems Then
            intScrollBarWidth = SystemInformation.VerticalScrollBarWidth
        Else
            intScrollBarWidth = 0
        End If

        Dim intNewWidth As Integer
        For Each lbi As SwListBoxItem In cbx.Items
            intNewWidth = CInt(imgGraphics.MeasureString(lbi.DisplayText, objFont).Width) + intScrollBarWidth
            If intNewWidth > intWidth Then
                intWidth = intNewWidth
            End If
        Next

        imgGraphics.Dispose()
        Return intWidth
    End Function
End Class
End Namespace
