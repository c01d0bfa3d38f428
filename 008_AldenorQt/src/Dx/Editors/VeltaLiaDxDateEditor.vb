' Edits a date and time with a DateTimePicker shown as month/day/year with a 12-hour clock, next
' to the dirty marker. RenderProperty loads the current value, picker changes mark the editor
' dirty, and SaveProperty writes the picker value back. Validation always passes.
Namespace Dx.Editors
Public Class VeltaLiaDxDateEditor
  Inherits VeltaLiaDxEditor

  Private WithEvents dtPicker As DateTimePicker

  Private WithEvents mvarDxDate As VeltaLiaDxDate
  Private mvarReadOnly As Boolean

#Region "Properties"
  Public Overrides ReadOnly Property PropertyName() As String
    Get
      Return mvarDxDate.OwnerNodeProperty.PropertyDefintion.PropertyLabel
    End Get
  End Property

#End Region

  Sub New(ByVal dxDate As VeltaLiaDxDate, boolReadOnly As Boolean)
    Me.mvarDxDate = dxDate
    dtPicker = New DateTimePicker
    dtPicker.Format = DateTimePickerFormat.Custom
    dtPicker.CustomFormat = "MM/dd/yyyy   hh:mm:ss tt"
    ' Narrows the picker's default width; the panel and the marker are placed from this width.
    dtPicker.Width -= 30
    mvarReadOnly = boolReadOnly
  End Sub

  Public Overrides Function RenderProperty() As System.Windows.Forms.Control
    If mvarDxDate.OwnerNodeProperty.PropertyDefintion.DontAllowUserEdit OrElse mvarReadOnly Then
      dtPicker.Enabled = False
    End If

    Dim testDate As Date = mvarDxDate.Value
    ' Date.MinValue is treated as no value. It lies below the picker's MinDate, so assigning it
    ' would throw; the picker keeps its own initial value instead, and a later SaveProperty writes
    ' that value back.
    If Not testDate.Equals(Date.MinValue) Then
      dtPicker.Value = mvarDxDate.Value
    End If

    InitializeLabel()

    Me.IsDirty = False

    lblStar.Location = New Point(dtPicker.Width + 2, 2)

    pnlContainer.Controls.Add(dtPicker)
    pnlContainer.Controls.Add(lblStar)
    pnlContainer.Width = dtPicker.Width + 10
    pnlContainer.Height = dtPicker.Height
    Return pnlContainer

  End Function

  Public Overrides Function ValidateProperty() As String
    Return String.Empty
  End Function

  Public Overrides Function SaveProperty() As String
    IsDirty = False
    mvarDxDate.Value = dtPicker.Value
    Return String.Empty
  End Function

  Private Sub dtPicker_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dtPicker.KeyPress
    If e.KeyChar = ChrW(13) Then
      RaiseSuggestApplyChanges()
      e.Handled = True
    End If
  End Sub

#Region "Events"
  Protected Sub Picker_DateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtPicker.ValueChanged
    ' Assigning the picker from the value object, as RenderProperty and Property_ValueChanged do,
    ' fires this handler with equal dates, so only user edits mark the editor dirty.
    If mvarDxDate.Value <> dtPicker.Value Then
      Me.IsDirty = True
    End If
  End Sub

  Protected Sub Property_ValueChanged(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs) Handles mvarDxDate.ValueChanged
    If Not mvarDxDate.Value.Equals(Date.MinValue) Then
      dtPicker.Value = mvarDxDate.Value
    End If
  End Sub
#End Region

End Class
End Namespace
