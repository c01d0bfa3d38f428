' Maps between a DateTimePicker and a date that may be the library's empty date, using the
' picker's check box as the empty flag, and switches pickers to the current culture's patterns.
Imports Aldenor.Types
Imports Aldenor.Data
Namespace Aldenor.Windows.Forms
Public Class SwDateTimePicker

  Public Shared Sub SetValue(dtp As DateTimePicker, dt As Date)
    ' An empty date only unchecks the picker; its Value keeps the previous date.
    If SwDate.IsEmptyDate(dt) Then
      dtp.Checked = False
    Else
      dtp.Checked = True
      dtp.Value = dt
    End If
  End Sub

  Public Shared Function GetValue(dtp As DateTimePicker) As Date
    ' The empty date comes back only when a check box is shown and left unchecked.
    If dtp.ShowCheckBox AndAlso Not dtp.Checked Then
      Return SwDate.EmptyDate
    End If
    Return dtp.Value
  End Function

  Public Shared Sub FormatForGlobalization(dtp As DateTimePicker)
    ' US culture keeps the built-in formats. Otherwise Short, Long or Time becomes Custom with the
    ' matching culture pattern, and a picker already set to Custom is left alone.
    If SwGlobalization.IsCurrentCultureUS Then Return
    If dtp.Format = DateTimePickerFormat.Short Then
      dtp.Format = DateTimePickerFormat.Custom
      dtp.CustomFormat = SwGlobalization.CurrentCulture.DateTimeFormat.ShortDatePattern
    ElseIf dtp.Format = DateTimePickerFormat.Long Then
      dtp.Format = DateTimePickerFormat.Custom
      dtp.CustomFormat = SwGlobalization.CurrentCulture.DateTimeFormat.LongDatePattern
    ElseIf dtp.Format = DateTimePickerFormat.Time Then
      dtp.Format = DateTimePickerFormat.Custom
      dtp.CustomFormat = SwGlobalization.CurrentCulture.DateTimeFormat.ShortTimePattern
    Else
    End If
  End Sub
  ''' <summary>
  ''' Return the string representation of the date as it is displayed in the Control
  ''' </summary>
  Public Shared Function FormatDate(dtp As DateTimePicker, Optional strFormat As String = "MM/dd/yyyy") As String
    If Not dtp.Checked Then Return String.Empty
    Return dtp.Value.ToString(strFormat)
  End Function

  Public Shared Sub AutoSize(dtp As DateTimePicker)
    dtp.DoAutosize()
  End Sub
End Class
End Namespace
