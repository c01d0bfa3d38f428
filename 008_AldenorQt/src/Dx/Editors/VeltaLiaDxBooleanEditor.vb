' Edits a Boolean value in a two-item True/False combo box, next to a dirty marker inside the
' panel the base editor supplies. RenderProperty builds the panel from the current value, and
' selection changes mark the editor dirty. ValidateProperty tries the selection on the value
' object and reads its ErrorMessage, while SaveProperty commits it. Value changes made elsewhere
' flow back into the combo unless a validation is in progress.
Namespace Dx.Editors
Public Class VeltaLiaDxBooleanEditor
  Inherits VeltaLiaDxEditor
  Private WithEvents cmbOptions As System.Windows.Forms.ComboBox
  Private WithEvents mvarDxBoolean As VeltaLiaDxBoolean
  Private mvarReadOnly As Boolean
  ''' <summary>
  ''' Set only during ValidateProperty, so Property_Changed does not push the temporary assignments
  ''' made there back into the combo.
  ''' </summary>
  Private mvarIsValidating As Boolean = False

  Public Overrides ReadOnly Property PropertyName() As String
    Get
      Return mvarDxBoolean.OwnerNodeProperty.PropertyDefintion.PropertyLabel
    End Get
  End Property

  Sub New(ByVal dxBoolean As VeltaLiaDxBoolean, ByVal boolReadOnly As Boolean)
    mvarDxBoolean = dxBoolean
    cmbOptions = New ComboBox
    mvarReadOnly = boolReadOnly
  End Sub

  Public Overrides Function RenderProperty() As System.Windows.Forms.Control
    If mvarDxBoolean.OwnerNodeProperty.PropertyDefintion.DontAllowUserEdit OrElse mvarReadOnly Then
      cmbOptions.Enabled = False
    End If

    cmbOptions.Items.Add(True)
    cmbOptions.Items.Add(False)
    ' Setting the selection here fires SelectedIndexChanged, but the selection matches the stored
    ' value, so the editor is not marked dirty.
    cmbOptions.SelectedItem = mvarDxBoolean.Value


    cmbOptions.Width = 60

    InitializeLabel()
    lblStar.Location = New Point(cmbOptions.Width + 2, 2)

    Me.IsDirty = False
    pnlContainer.Controls.Add(cmbOptions)
    pnlContainer.Controls.Add(lblStar)

    pnlContainer.Height = cmbOptions.Height
    Return pnlContainer

  End Function

  Public Overrides Function ValidateProperty() As String
    Dim boolOldValue As Boolean
    Dim strError As String = String.Empty
    mvarIsValidating = True
    boolOldValue = mvarDxBoolean.Value
    ' The selection is assigned to the value object only to learn whether the value object reports
    ' an error.
    mvarDxBoolean.Value = CBool(cmbOptions.SelectedItem)
    If mvarDxBoolean.ErrorMessage <> String.Empty Then
      strError = mvarDxBoolean.ErrorMessage
      lblStar.ForeColor = Color.Red
    Else
      ' With no error the previous value is put back, so validating never commits anything;
      ' SaveProperty does that.
      mvarDxBoolean.Value = boolOldValue
    End If
    mvarIsValidating = False
    Return strError

  End Function

  Public Overrides Function SaveProperty() As String
    Dim strError As String = String.Empty
    mvarDxBoolean.Value = CBool(cmbOptions.SelectedItem)
    Me.IsDirty = False
    Return strError
  End Function

  Private Sub cmbOptions_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbOptions.KeyPress
    ' Enter asks the host to apply changes, and marking the key handled stops the combo's default
    ' handling of it.
    If e.KeyChar = ChrW(13) Then
      RaiseSuggestApplyChanges()
      e.Handled = True
    End If
  End Sub

  Private Sub cmbOptions_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbOptions.MouseClick
    cmbOptions.DroppedDown = True
  End Sub

  Public Sub cmb_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbOptions.SelectedIndexChanged
    ' This only ever marks the editor dirty; choosing the original value again does not clear the
    ' flag.
    If mvarDxBoolean.Value <> CBool(Me.cmbOptions.SelectedItem) Then
      Me.IsDirty = True
    End If
  End Sub

  Public Sub Property_Changed(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs) Handles mvarDxBoolean.ValueChanged
    If Not mvarIsValidating Then
      cmbOptions.SelectedItem = mvarDxBoolean.Value
    End If
  End Sub
End Class
End Namespace
