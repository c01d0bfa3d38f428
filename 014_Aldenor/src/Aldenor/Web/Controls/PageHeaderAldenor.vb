' Replaces the inherited header rendering with a full-width table followed by a horizontal rule.
' When ShowMainMenu is set there are three cells of 33%: title, Main Menu link and logo image.
' Otherwise the link cell is left out and the title and logo cells take 50% each. ShowMainMenu and
' mstrTitle come from the base class.
Namespace Aldenor.Web.Controls

Public Class PageHeaderAldenor
    Inherits PageHeaderSmartEdge


    Protected Overrides Sub Render(writer As System.Web.UI.HtmlTextWriter)

        writer.Write("<table width=""100%"">")

        writer.Write("  <tr>")

        writer.Write("    <td class=""a24b"" vAlign=""bottom"" align=""left"" width=""" & Aldenor.Types.SwString.IIf(ShowMainMenu, "33%", "50%") & """>")
        writer.Write(mstrTitle)
        writer.Write("    </td>")

        If ShowMainMenu Then
            ' Inside this branch ShowMainMenu is True, so the IIf always yields 33%.
            writer.Write("    <td class=""dpPageHead4"" vAlign=""bottom"" align=""center"" width=""" & Aldenor.Types.SwString.IIf(ShowMainMenu, "33%", "50%") & """>")
            writer.Write("      <a class=""dpPageHead4"" href=""default.aspx"">Main Menu</a>")
            writer.Write("    </td>")
        End If

        writer.Write("    <td class=""a24b"" vAlign=""bottom"" align=""right"" width=""" & Aldenor.Types.SwString.IIf(ShowMainMenu, "33%", "50%") & """>")

        writer.Write("        <img src=""graphics/Aldenor.png"" style=""height:65px"" align=""right"" border=""1"" onclick=""window.location='http://start.example';"">")

        writer.Write("    </td>")

        writer.Write("</table>")

        writer.Write("<hr width=""100%"" size=""4"">")

    End Sub

End Class


End Namespace
