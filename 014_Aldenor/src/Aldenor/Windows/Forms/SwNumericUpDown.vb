' Clamps a double into a NumericUpDown's range, selects all text on focus, and measures the width
' needed to show the range limits.
Imports System.Windows.Forms
Namespace Aldenor.Windows.Forms
Public Class SwNumericUpDown

  Public Shared Sub SetValue(nud As NumericUpDown, dblValue As Double)
    ' Out-of-range values are clamped: 150 with a range of 0 to 100 sets 100. In-range values are
    ' parsed from text into Value using the current culture.
    If dblValue < Convert.ToDouble(nud.Minimum) Then
      nud.Value = nud.Minimum
    ElseIf dblValue > Convert.ToDouble(nud.Maximum) Then
      nud.Value = nud.Maximum
    Else
      Decimal.TryParse(dblValue.ToString, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.CurrentCulture, nud.Value)
    End If
  End Sub

  Public Shared Sub SetSelectAllTextOnGotFocus(nud As NumericUpDown)
    ' Each call adds another handler, so call this once per control.
    AddHandler nud.GotFocus, AddressOf nud_GotFocus_SelectAllText
  End Sub

  Private Shared Sub nud_GotFocus_SelectAllText(sender As Object, e As EventArgs)
    Dim nud = DirectCast(sender, NumericUpDown)
    nud.Select(0, nud.Text.Length)
  End Sub

  Public Shared Function GetMaximumTextWidth(nud As NumericUpDown, intDefault As Integer) As Integer
    Dim g = nud.CreateGraphics
    ' The width is the measured text of Maximum plus 20 pixels; intDefault is used when that is
    ' not positive.
    Dim intX = CInt(g.MeasureString(nud.Maximum.ToString, nud.Font).Width) + 20
    g.Dispose()
    If Not intX > 0 Then intX = intDefault
    Return intX
  End Function

  Public Shared Function GetMinimumTextWidth(nud As NumericUpDown, intDefault As Integer) As Integer
    Dim g = nud.CreateGraphics
    Dim intX = CInt(g.MeasureString(nud.Minimum.ToString, nud.Font).Width) + 20
    g.Dispose()
    If Not intX > 0 Then intX = intDefault
    Return intX
  End Function

End Class
End Namespace
