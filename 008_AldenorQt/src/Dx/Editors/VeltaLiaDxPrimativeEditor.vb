' Edits one typed primitive value in a single-line textbox. RenderProperty fills the box from the
' value, sizes it and places it with the star label in the inherited panel. Typing marks the
' editor dirty and raises a property change, and Enter suggests applying changes. ValidateProperty
' trial-loads the text and puts the previous value back when the text is accepted. SaveProperty
' loads the text for good. While validating, mvarIsValidating blocks the ValueChanged handler so
' the trial load cannot rewrite the box.
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports Aldenor
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Dx
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Xml


Namespace Dx.Editors

Public Class VeltaLiaDxPrimativeEditor(Of T As IComparable)
	Inherits VeltaLiaDxEditor

	Private WithEvents txtValue As System.Windows.Forms.TextBox
	Private WithEvents mvarDxPrimative As VeltaLiaDxPrimative(Of T)
	Private intDefaultWidth As Integer = 100
	Private intMaxWidth As Integer = 270
	Private mvarReadOnly As Boolean
	Private mvarIsValidating As Boolean = False

	Public Sub New(ByVal dxPrimative As VeltaLiaDxPrimative (Of T), ByVal boolReadOnly as Boolean)
		mvarDxPrimative = dxPrimative
		txtValue = New System.Windows.Forms.TextBox
		mvarReadOnly = boolReadOnly
	End Sub

	Public Overrides ReadOnly Property PropertyName() As String
		Get
			Return mvarDxPrimative.OwnerNodeProperty.PropertyDefintion.PropertyLabel
		End Get
	End Property

	Public Overrides Function RenderProperty as Control
		If mvarDxPrimative.OwnerNodeProperty.PropertyDefintion.DontAllowUserEdit OrElse mvarReadOnly then
			txtValue.ReadOnly = true
		End If

		txtValue.Text = mvarDxPrimative.Value.ToString()
		ResizeTextbox()

		InitializeLabel()
		lblStar.Height = txtValue.Height
		IsDirty = false

		pnlContainer.Controls.Add(txtValue)
		pnlContainer.Controls.Add(lblStar)
		pnlContainer.Height = txtValue.Height
		Return pnlContainer
	End Function

	Private Sub ResizeTextbox()
		' The width is estimated at 7 pixels per character plus 10 and kept between 100 and 270.
		' For example, 20 characters give 150; 50 characters give 360, which is capped to 270; 5
		' characters give 45, which is raised to 100.
		Dim intSize as Integer = txtValue.Text.Length * 7 + 10
		If intDefaultWidth < intSize then
			txtValue.Width = Math.Min( intSize, intMaxWidth )
		ElseIf intSize < intDefaultWidth Then
			txtValue.Width = intDefaultWidth
		End If
		pnlContainer.Width = txtValue.Width + 10
		lblStar.Location = new Point(txtValue.Width + 2, 2)
	End Sub

	Public Overrides Function ValidateProperty as String
		Dim strErrorMessage as String = string.Empty
		mvarIsValidating = True

		' Keep the current value so the trial load below can be undone.
		Dim Value as T = mvarDxPrimative.value

		' Loading the text is how the value type checks it; the outcome is read from ErrorMessage,
		' not from the return value.
		mvarDxPrimative.LoadFromObject(txtValue.Text.Trim())
		If mvarDxPrimative.ErrorMessage <> String.Empty Then
			strErrorMessage = mvarDxPrimative.ErrorMessage
			lblStar.ForeColor = Color.Red
		Else
			' The text was accepted, so restore the previous value; only SaveProperty commits the
			' text.
			mvarDxPrimative.Value = Value
		End If
		mvarIsValidating = False
		Return strErrorMessage
	End Function

	Public Overrides Function SaveProperty() as string
		IsDirty = False
		lblStar.Visible = False
		Return mvarDxPrimative.LoadFromObject(txtValue.Text.Trim())
	End Function

	Private Sub txtValue_KeyPress(ByVal sender As Object, _
		ByVal e As System.Windows.Forms.KeyPressEventArgs) _
	Handles txtValue.KeyPress
		'Pressed enter
		If e.KeyChar = ControlChars.Cr Then
			RaiseSuggestApplyChanges()
			e.Handled = True
		End If
	End Sub

	Public Overridable Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
		' Text that matches the value's string form, ignoring surrounding spaces, leaves the
		' editor clean.
		If mvarDxPrimative.ToString.Equals(txtValue.Text.Trim) Then Exit Sub
		IsDirty = True
		RaisePropertyChanged()
	End Sub

	Public Overridable Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.LostFocus
		' Moving the caret back to the start and resizing shows the beginning of long text once
		' the user leaves the box.
		txtValue.SelectionStart = 0
		ResizeTextbox()
	End Sub

	Public Overridable Sub Property_ValueChanged(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs) Handles mvarDxPrimative.ValueChanged
		' A change raised by the trial load in ValidateProperty must not overwrite what the user
		' typed.
		If mvarIsValidating = True Then
			Exit Sub
		End If
		txtValue.Text = mvarDxPrimative.Value.ToString()
		ResizeTextbox()
	End Sub
End Class
End Namespace
