' Wraps its child controls in a left-aligned, borderless single-cell HTML table, with the children
' between the opening and closing tags.
Imports System.Web.UI


Namespace Aldenor.Web.Controls

Public Class LeftAlignedBlock
    Inherits System.Web.UI.Control

    Protected Overrides Sub Render(writer As System.Web.UI.HtmlTextWriter)
        writer.WriteLine("<table align=""left"" cellpadding=""2"" cellspacing=""0""><tr><td>")

        RenderChildren(writer)

        writer.WriteLine("</td></tr></table>")

    End Sub

End Class


End Namespace
