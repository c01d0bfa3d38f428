' Static helpers for a WinForms ListBox whose entries are SwListBoxItem objects. They read the
' selected or indexed item's value as text, number, DataRow or typed object, falling back to an
' empty or zero result, and they find an item by its text. The move-up/down part wires two buttons
' to a list: setup stores the buttons and an optional swap callback in an SwListBoxTagInfo kept in
' the list's Tag, and points each button's Tag back at the list. Selection changes then recompute
' which buttons are enabled, and clicks call MoveItemUp or MoveItemDown, which reorder the item
' and report the swap to the callback.
Imports Aldenor.Types

Namespace Aldenor.Windows.Forms
	Public Class SwListBox

#Region "Get Selected Values"

		Public Shared Function GetSelectedSwListBoxItemValue(ByVal lbx As ListBox) As String
			If lbx.SelectedIndex = -1 Then
				Return String.Empty
			Else
				Try
					' If the selected entry is not an SwListBoxItem, the cast throws and the Catch
					' turns that into an empty string.
					Return CType(lbx.SelectedItem, SwListBoxItem).ValueText
				Catch ex As Exception
					Return String.Empty
				End Try
			End If
		End Function

		Public Shared Function GetSelectedSwListBoxItemDataRow(ByVal lbx As ListBox) As DataRow
			If lbx.SelectedIndex = -1 Then
				Return Nothing
			Else
				Try
					Return CType(lbx.SelectedItem, SwListBoxItem).DataRow
				Catch ex As Exception
					Return Nothing
				End Try
			End If
		End Function

		Public Shared Function GetSelectedSwListBoxItemIntegerValue(ByVal lbx As ListBox) As Integer
			If lbx.SelectedIndex = -1 Then
				Return 0
			Else
				Try
					With CType(lbx.SelectedItem, SwListBoxItem)
						' An item of Object type matches no Case, so the function reaches its end
						' and returns the Integer default, 0. Text that CInt cannot convert throws
						' and is caught as 0.
						Select Case .ValueType
							Case SwListBoxItemValueType.Integer
								Return .ValueInteger
							Case SwListBoxItemValueType.Text
								Return CInt(.ValueText)
						End Select
					End With
				Catch ex As Exception
					Return 0
				End Try
			End If
		End Function

		Public Shared Function GetSelectedSwListBoxItemDoubleValue(ByVal lbx As ListBox) As Double
			If lbx.SelectedIndex = -1 Then
				Return 0
			Else
				Try
					With CType(lbx.SelectedItem, SwListBoxItem)
						Select Case .ValueType
							Case SwListBoxItemValueType.Integer
								Return .ValueInteger
							Case SwListBoxItemValueType.Text
								Dim dbl = 0.0
								' TryParse leaves dbl at 0 when the text is not a number, so "abc"
								' yields 0 rather than an exception.
								Double.TryParse(.ValueText, dbl)
								Return dbl
							Case SwListBoxItemValueType.Object
								Return CType(.ValueObject, Double)
						End Select
					End With
				Catch ex As Exception
					Return 0
				End Try
			End If
		End Function

		Public Shared Function GetSelectedSwListBoxItemObjectValue(Of T As Class)(ByVal lbx As ListBox) As T
			If lbx.SelectedIndex = -1 Then
				Return Nothing
			Else
				Try
					Dim sndi = CType(lbx.SelectedItem, SwListBoxItem)
					If sndi Is Nothing Then Return Nothing
					' TryCast gives Nothing when ValueObject is not a T, so a wrong type argument
					' yields Nothing instead of throwing.
					Return TryCast(sndi.ValueObject, T)
				Catch ex As Exception
					Return Nothing
				End Try
			End If
		End Function

#End Region

#Region "Get Specific Values"

		Public Shared Function GetSwListBoxItemIntegerValue(ByVal lbx As ListBox, ByVal intIndex As Integer) As Integer
			' -1 follows the ListBox convention for "no selection" and maps to 0. There is no Try
			' here, so any other out-of-range index or a non-SwListBoxItem entry raises to the
			' caller.
			If intIndex = -1 Then
				Return 0
			Else
				With CType(lbx.Items(intIndex), SwListBoxItem)
					Select Case .ValueType
						Case SwListBoxItemValueType.Integer
							Return .ValueInteger
						Case SwListBoxItemValueType.Text
							Return SwInteger.Parse(.ValueText, 0, "")
					End Select
				End With
			End If
		End Function

		Public Shared Function GetSwListBoxItemDoubleValue(ByVal lbx As ListBox, ByVal intIndex As Integer) As Double
			If intIndex = -1 Then
				Return 0
			Else
				With CType(lbx.Items(intIndex), SwListBoxItem)
					Select Case .ValueType
						Case SwListBoxItemValueType.Integer
							Return .ValueInteger
						Case SwListBoxItemValueType.Text
							Dim dbl = 0.0
							Double.TryParse(.ValueText, dbl)
							Return dbl
						Case SwListBoxItemValueType.Object
							' An Object value that cannot be converted to Double throws to the
							' caller, unlike the selected-item variant, which returns 0.
							Return CType(.ValueObject, Double)
					End Select
				End With
			End If
		End Function

#End Region

		Public Shared Function FindSwListBoxItemStringValue(ByVal lbx As ListBox, ByVal strValue As String) As SwListBoxItem
			' The typed loop variable casts every entry, so a list holding any other kind of
			' object throws. When several items share the text, the first one in list order is
			' returned.
			For Each sndi As SwListBoxItem In lbx.Items
				If sndi.ValueText = strValue Then
					Return sndi
				End If
			Next sndi
			Return Nothing
		End Function

#Region "Move Item Up/Down"

		Public Shared Sub MoveItemUpDownSetup(ByVal lbx As ListBox, _
				ByVal btnMoveUp As Button, ByVal btnMoveDown As Button, _
				Optional ByVal boolFormatButtons As Boolean = False, _
				Optional ByVal callbackItemSwap As SwListBoxItemSwapCallback = Nothing)

			Dim info As SwListBoxTagInfo
			' The Tag must be Nothing or an existing SwListBoxTagInfo. Reusing an existing one
			' keeps its Disabled flag while its buttons and callback are replaced.
			If lbx.Tag Is Nothing Then
				info = New SwListBoxTagInfo
				lbx.Tag = info
			Else
				info = CType(lbx.Tag, SwListBoxTagInfo)
			End If

			info.MoveUpButton = btnMoveUp
			info.MoveDownButton = btnMoveDown
			info.ItemSwapCallback = callbackItemSwap

			AddHandler lbx.SelectedIndexChanged, AddressOf MoveItemUpDown_SelectedIndexChanged

			' The click handlers find their list only through this Tag. Both buttons start
			' disabled until a selection change or MoveItemUpDownRefresh recomputes them.
			btnMoveUp.Tag = lbx
			btnMoveUp.Enabled = False
			AddHandler btnMoveUp.Click, AddressOf MoveItemUpDown_MoveUpClick

			btnMoveDown.Tag = lbx
			btnMoveDown.Enabled = False
			AddHandler btnMoveDown.Click, AddressOf MoveItemUpDown_MoveDownClick

			If boolFormatButtons Then
				btnMoveUp.Text = Chr(233)
				btnMoveDown.Text = Chr(234)
			End If
		End Sub

		Public Shared Sub MoveItemUpDownRefresh(ByVal lbx As ListBox)
			' Calls the selection handler directly, so code that fills or reorders the list itself
			' can bring the button states up to date without a selection event.
			MoveItemUpDown_SelectedIndexChanged(lbx, Nothing)
		End Sub

		Private Shared Sub MoveItemUpDown_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
			Dim lbx As ListBox = CType(sender, ListBox)
			' Assumes setup has already stored an SwListBoxTagInfo in Tag. Otherwise info is
			' Nothing and setting the buttons fails.
			Dim info As SwListBoxTagInfo = CType(lbx.Tag, SwListBoxTagInfo)
			info.MoveUpButton.Enabled = MoveItemUpEnabled(lbx)
			info.MoveDownButton.Enabled = MoveItemDownEnabled(lbx)
		End Sub

		Private Shared Sub MoveItemUpDown_MoveUpClick(ByVal sender As Object, ByVal e As EventArgs)
			Dim btn As Button = CType(sender, Button)
			Dim lbx As ListBox = CType(btn.Tag, ListBox)
			MoveItemUp(lbx)
		End Sub

		Private Shared Sub MoveItemUpDown_MoveDownClick(ByVal sender As Object, ByVal e As EventArgs)
			Dim btn As Button = CType(sender, Button)
			Dim lbx As ListBox = CType(btn.Tag, ListBox)
			MoveItemDown(lbx)
		End Sub

		Public Delegate Function SwListBoxEnableMoveCallback(ByVal lbx As ListBox) As Boolean
		Public Delegate Sub SwListBoxItemSwapCallback(ByVal lbx As ListBox, ByVal objItemWasAbove As Object, ByVal objItemWasBelow As Object)

		Public Class SwListBoxTagInfo
			Public MoveUpButton As Button
			Public MoveDownButton As Button
			Public ItemSwapCallback As SwListBoxItemSwapCallback
			''' <summary>
			''' When True, both Enabled checks return False, so moving is blocked whatever is
			''' selected.
			''' </summary>
			Public Disabled As Boolean = False

			Public Sub EnableDisableButtons(ByVal lbx As ListBox)
				MoveUpButton.Enabled = MoveItemUpEnabled(lbx)
				MoveDownButton.Enabled = MoveItemDownEnabled(lbx)
			End Sub
		End Class

		Public Shared Function MoveItemUpEnabled(ByVal lbx As ListBox) As Boolean
			Try
				Dim info As SwListBoxTagInfo = CType(lbx.Tag, SwListBoxTagInfo)
				' Only the first selected index counts. For example, with a selection at index 0
				' the Up button stays off. A missing Tag with a selection throws inside the Try
				' and yields False.
				Return (lbx.SelectedIndices.Count > 0 AndAlso lbx.SelectedIndices(0) > 0 AndAlso Not info.Disabled)
			Catch ex As Exception
				Return False
			End Try
		End Function

		Public Shared Function MoveItemDownEnabled(ByVal lbx As ListBox) As Boolean
			Try
				Dim info As SwListBoxTagInfo = CType(lbx.Tag, SwListBoxTagInfo)
				Return (lbx.SelectedIndices.Count > 0 AndAlso lbx.SelectedIndices(0) < lbx.Items.Count - 1 AndAlso Not info.Disabled)
			Catch ex As Exception
				Return False
			End Try
		End Function

		Public Shared Function MoveItemUp(ByVal lbx As ListBox) As Boolean
			If lbx.SelectedItems.Count = 0 Then
				' With nothing selected, the button states are refreshed so stale enabled buttons
				' turn off, and no move happens.
				MoveItemUpDown_SelectedIndexChanged(lbx, Nothing)
				Return False
			End If
			Return MoveItemUp(lbx, lbx.SelectedItems(0), True)
		End Function

		Public Shared Function MoveItemUp(ByVal lbx As ListBox, ByVal item As Object, ByVal boolReselectItem As Boolean) As Boolean
			Try
				lbx.BeginUpdate()
				' Moving the first item gives Insert(-1), and an item not in the list gives
				' RemoveAt(-1). Both throw and return False, while Finally still ends the update.
				Dim i As Integer = lbx.Items.IndexOf(item)
				lbx.Items.RemoveAt(i)
				lbx.Items.Insert(i - 1, item)
				If boolReselectItem Then
					' Reselecting keeps the selection on the moved item. Through the
					' SelectedIndexChanged handler added in setup, this also updates the button
					' states.
					lbx.SelectedItem = item
				End If
				Dim info As SwListBoxTagInfo = CType(lbx.Tag, SwListBoxTagInfo)
				If info IsNot Nothing AndAlso info.ItemSwapCallback IsNot Nothing Then
					' After the move, index i holds the item that used to sit just above, and i-1
					' holds the moved item. For example, moving index 3 up passes (old index 2
					' item, moved item), matching the callback's was-above/was-below order.
					info.ItemSwapCallback(lbx, lbx.Items(i), lbx.Items(i - 1))
				End If
				Return True
			Catch ex As Exception
				Return False
			Finally
				If lbx IsNot Nothing Then lbx.EndUpdate()
			End Try
		End Function

		Public Shared Function MoveItemDown(ByVal lbx As ListBox) As Boolean
			If lbx.SelectedItems.Count = 0 Then
				MoveItemUpDown_SelectedIndexChanged(lbx, Nothing)
				Return False
			End If
			Return MoveItemDown(lbx, lbx.SelectedItems(0), True)
		End Function

		Public Shared Function MoveItemDown(ByVal lbx As ListBox, ByVal item As Object, ByVal boolReselectItem As Boolean) As Boolean
			Try
				lbx.BeginUpdate()
				Dim i As Integer = lbx.Items.IndexOf(item)
				lbx.Items.RemoveAt(i)
				lbx.Items.Insert(i + 1, item)
				If boolReselectItem Then
					lbx.SelectedItem = item
				End If
				Dim info As SwListBoxTagInfo = CType(lbx.Tag, SwListBoxTagInfo)
				If info IsNot Nothing AndAlso info.ItemSwapCallback IsNot Nothing Then
					' Here the moved item now sits at i+1 and was above, while the item now at i
					' was below it.
					info.ItemSwapCallback(lbx, lbx.Items(i + 1), lbx.Items(i))
				End If
				Return True
			Catch ex As Exception
				Return False
			Finally
				If lbx IsNot Nothing Then lbx.EndUpdate()
			End Try
		End Function

#End Region

	End Class
End Namespace
