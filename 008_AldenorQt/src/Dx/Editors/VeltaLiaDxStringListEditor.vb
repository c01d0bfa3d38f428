' Edits a string-list value with a combo box that lists the value's items. When AllowFreeForm is
' set the user may type text; otherwise only listed items can be picked. The combo is as wide as
' its widest item, with a floor. ValidateProperty assigns the chosen or typed value, reads
' ErrorMessage and puts the previous value back when there is no error. SaveProperty assigns the
' value for good. Dirty tracking comes from selection changes and, in free-form mode only, from
' text changes.
Imports System.Drawing
Imports System.Windows.Forms
Imports Aldenor.Qt.Dx.Editors
Imports Aldenor.Qt.Dx

Namespace Dx.Editors

Public Class VeltaLiaDxStringListEditor
	Inherits VeltaLiaDxEditor

	Private mvarDxList as VeltaLiaDxStringList
	Private WithEvents cbxItems As System.Windows.Forms.ComboBox
	Private mvarReadOnly As Boolean

	Public Sub New(ByVal dxList as VeltaLiaDxStringList, ByVal boolReadOnly as Boolean)
		mvarDxList  = dxList
		mvarReadOnly = boolReadOnly
	End Sub

	Public Overrides ReadOnly Property PropertyName() As String
		Get
			Return mvarDxList.OwnerNodeProperty.PropertyDefintion.PropertyLabel
		End Get
	End Property

	Public Overrides Function RenderProperty() As Control
		cbxItems = New System.Windows.Forms.ComboBox
		If mvarDxList.AllowFreeForm then
			cbxItems.DropDownStyle = ComboBoxStyle.DropDown
		Else
			cbxItems.DropDownStyle = ComboBoxStyle.DropDownList
		End If
		If mvarDxList.OwnerNodeProperty.PropertyDefintion.DontAllowUserEdit OrElse mvarReadOnly then
			cbxItems.Enabled = false
		End If

		'Figure the maximum width of the combo
		Dim iWidth as Single = 0
		' A graphics object from the combo itself measures items in the combo's own font; it is
		' disposed after the loop.
		Dim oGraphics as Graphics = cbxItems.CreateGraphics()
		For Each Item as String in mvarDxList.Items
			Dim oSize as SizeF = oGraphics.MeasureString(Item.ToString, cbxItems.Font)
			If oSize.Width > iWidth Then iWidth = oSize.Width
			cbxItems.Items.Add(Item)
		Next
		oGraphics.Dispose()
		' Widths under 100 are raised to 100, and 25 is added for the drop-down button. For
		' example, a widest item of 142.6 gives CInt(142.6) = 143, so the width is 168; a widest
		' item of 60 gives 125.
		cbxItems.Width = CInt(Math.Max(iWidth, 100)) + 25

		If mvarDxList.Value IsNot Nothing Then
			cbxItems.SelectedItem = mvarDxList.Value.ToString
		End If

		InitializeLabel()
		IsDirty = false
		' The star sits just right of the combo, matching the textbox editor's layout.
		lblStar.Location = new Point(cbxItems.Width + 2, 2)
		lblStar.Height = cbxItems.Height

		pnlContainer.Controls.Add(cbxItems)
		pnlContainer.Controls.Add(lblStar)

		pnlContainer.Width = cbxItems.Width + 10
		pnlContainer.Height = cbxItems.Height
		Return pnlContainer
	End Function

	Public Overrides Function ValidateProperty() As String
		Dim strErrorMessage as String = string.Empty
		Dim strValue as String = mvarDxList.Value
		' When ParseObject gives Nothing for the selected item, the combo's typed text is assigned
		' instead.
		Dim strResult as String = mvarDxList.ParseObject( CbxItems.SelectedItem)
		If strResult IsNot Nothing Then
			' Any failure of the assignment is read from ErrorMessage right after it.
			mvarDxList.Value = mvarDxList.ParseObject( CbxItems.SelectedItem)
			If mvarDxList.ErrorMessage <> String.Empty Then
				strErrorMessage = mvarDxList.ErrorMessage
			Else
				' The value was accepted, so restore the stored value; validation never commits.
				mvarDxList.Value = strValue
			End If
		Else
			mvarDxList.Value = cbxItems.Text
			If mvarDxList.ErrorMessage <> String.Empty Then
				strErrorMessage = mvarDxList.ErrorMessage
			Else
				mvarDxList.Value = strValue
			End If
		End If
		Return strErrorMessage
	End Function
	Public Overrides Function SaveProperty() As String
		Dim strErrorMessage As String = String.Empty

		' Same choice as in ValidateProperty: use the parsed selection when there is one,
		' otherwise the typed text.
		Dim strValue as String = mvarDxList.ParseObject(cbxItems.SelectedItem)
		If strValue IsNot Nothing Then
			mvarDxList.Value = mvarDxList.ParseObject(cbxItems.SelectedItem)
			IsDirty = False
			Return strErrorMessage
		Else
			mvarDxList.Value = cbxItems.Text
			IsDirty = False
			Return strErrorMessage
		End If
	End Function

	Private Sub cbxItems_KeyPress(ByVal sender As Object, _
		ByVal e As System.Windows.Forms.KeyPressEventArgs) _
	Handles cbxItems.KeyPress
		'Pressed enter
		If e.KeyChar = ControlChars.Cr Then
			RaiseSuggestApplyChanges()
			e.Handled = True
		End If
	End Sub

	Public Sub cbx_SelectedItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
		Handles cbxItems.SelectedIndexChanged
		' Items were added as strings, so a selection equal to the current value's text is not a
		' change.
		If mvarDxList.Value IsNot Nothing AndAlso cbxItems.SelectedItem IsNot Nothing AndAlso _
		cbxItems.SelectedItem.Equals(mvarDxList.Value.ToString)  Then Exit Sub
		IsDirty = True
	End Sub

	Private Sub cbxItems_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
		Handles cbxItems.TextChanged
		' In list-only mode the text only follows the selection, which the selection handler
		' already covers.
		If mvarDxList.AllowFreeForm then
			IsDirty = True
		End If
	End Sub
End Class
End Namespace
