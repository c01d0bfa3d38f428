' Holds a polyline decoration's raw Points string and rounding flag read from XML; this class only
' loads, overrides no drawing, and keeps the points unparsed.
Imports Microsoft.Office.Interop
Imports Aldenor.Office

Public Class DecorationPolyLine
    Inherits Decoration

    Public Property strPoints As String

    Public Property isRounded As Boolean

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        strPoints = Xml.SwXml.GetAttributeString(xmlDecoration, "Points", "")
        If strPoints = String.Empty Then
            ' An absent or empty Points attribute breaks into an attached
            ' debugger.
            If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
        End If
        ' isRounded loads as False when the attribute is absent.
        isRounded = Xml.SwXml.GetAttributeBoolean(xmlDecoration, "isRounded", False)
    End Sub

End Class
