Namespace Aldenor.Windows.Forms
Public Class SwLabel

	Public Shared Sub ResizeToText(lbl As Label, frm As Form)
    ' Without a form nothing changes.
    If frm Is Nothing Then Exit Sub
    ' Auto-resize the label
    Dim g = frm.CreateGraphics
    ' Only the width changes, measured with the form's Graphics plus 10 pixels padding.
    lbl.Width = CInt(g.MeasureString(lbl.Text, lbl.Font).Width) + 10
    g.Dispose()
	End Sub

  ' For a label not yet on a form: measured without a form's Graphics.
  Public Shared Sub ResizeToText(lbl As Label)
    lbl.Width = TextRenderer.MeasureText(lbl.Text, lbl.Font).Width + 10
  End Sub

  Public Shared Sub MakeLinkedLabel(lbl As Label)
    Drawing.SwFont.AddFontStyle(lbl.Font, FontStyle.Underline)
    lbl.ForeColor = Color.Blue
    lbl.Cursor = Cursors.Hand
  End Sub
End Class
End Namespace
