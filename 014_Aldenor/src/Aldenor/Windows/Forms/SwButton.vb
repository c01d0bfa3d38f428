' Widens a button to fit the given text: the measured text width plus 6 pixels, plus twice the
' system vertical scroll bar width.
Namespace Aldenor.Windows.Forms
Public Class SwButton

  Public Shared Sub AutoSizeButtonToText(btn As Button, strText As String)
    Dim g = btn.CreateGraphics
    Dim fnt = btn.Font
    Dim intScrollBarWidth = SystemInformation.VerticalScrollBarWidth
    Dim intButtonWidth = CInt(g.MeasureString(strText, fnt).Width) + 6
    If intButtonWidth > 0 Then
      btn.Width = intButtonWidth + 2 * intScrollBarWidth
    End If
    g.Dispose()
  End Sub

End Class
End Namespace
