' Reads a DIP switch's position, rotation, label and on-state formula from XML, then drops the
' DipSwitch master inside the parent shape and ties its on-state to the parent through a formula.
Imports Microsoft.Office.Interop
Imports Aldenor.Office

Public Class DecorationDipSwitch
    Inherits Decoration

    Public Property X As Double

    Public Property Y As Double

    Public Property Text As String

    Public Property OnFormula As String

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        X = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X", 0)
        Y = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y", 0)
        ' Rotate90 is not declared in this class; an absent attribute loads as False.
        Rotate90 = Xml.SwXml.GetAttributeBoolean(xmlDecoration, "Rotate90", False)
        Text = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "")
        OnFormula = Xml.SwXml.GetAttributeString(xmlDecoration, "OnFormula", "")
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Visio.Shape, ByVal CTLR As DsUcController)
        Dim mstDipSwitch As Visio.Master = GetStencil(shpParent).Masters("DipSwitch")
        Dim shpDecoration As New SwVisioShape(shpParent.Drop(mstDipSwitch, X, Y))
        If Rotate90 Then
            shpDecoration.SetCellDoubleValue("Angle", Types.SwMath.DegreesToRadians(90))
        End If
        shpDecoration.SetCellStringValue("User.Text", Text)
        ' Each {C} placeholder becomes the parent's NameID, so OnFormula {C}!User.Mode=1 on
        ' Sheet.7 yields Sheet.7!User.Mode=1.
        shpDecoration.SetCellFormula("User.OnFormula", OnFormula.Replace("{C}", shpParent.NameID))
    End Sub

End Class
