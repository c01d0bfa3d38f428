' Wraps its child controls in a centred, bordered single-cell HTML table: opening tags, then the
' children, then the closing tags.
Imports System.Web.UI

Namespace Aldenor.Web.Controls

Public Class CenteredBox
    Inherits System.Web.UI.Control

    Protected Overrides Sub Render(writer As System.Web.UI.HtmlTextWriter)
        writer.WriteLine("<table align=""center"" border=""1"" cellpadding=""2"" cellspacing=""0"" bordercolor=""black""><tr><td>")

        RenderChildren(writer)

        writer.WriteLine("</td></tr></table>")

    End Sub

End Class


End Namespace
