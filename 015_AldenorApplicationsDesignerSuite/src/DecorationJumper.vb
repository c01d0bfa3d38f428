' Reads a jumper's position, rotation, label, on-state formula and pair flag from XML, then drops
' one or two Jumper masters inside the parent shape. Both jumpers get the same X, Y and the same
' parent-bound formula, so a pair differs only in User.PinCenter and label.
Imports Microsoft.Office.Interop
Imports Aldenor.Office

Public Class DecorationJumper
    Inherits Decoration

    Public Property X As Double

    Public Property Y As Double

    Public Property Text As String

    Public Property OnFormula As String

    Public Property TwoJumpers As Boolean ' Create a pair of side-by-side jumpers

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        X = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X", 0)
        Y = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y", 0)
        Rotate90 = Xml.SwXml.GetAttributeBoolean(xmlDecoration, "Rotate90", False)
        Text = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "")
        OnFormula = Xml.SwXml.GetAttributeString(xmlDecoration, "OnFormula", "")
        TwoJumpers = Xml.SwXml.GetAttributeBoolean(xmlDecoration, "TwoJumpers", False)
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Visio.Shape, ByVal CTLR As DsUcController)
        Dim mstJumper As Visio.Master = GetStencil(shpParent).Masters("Jumper")

        Dim shpDecoration As New SwVisioShape(shpParent.Drop(mstJumper, X, Y))
        If Rotate90 Then
            shpDecoration.SetCellDoubleValue("Angle", Types.SwMath.DegreesToRadians(90))
        End If
        shpDecoration.SetCellStringValue("User.Text", Text)
        ' Every {C} is replaced by the parent's NameID, so the formula refers to cells of the
        ' shape this jumper sits on.
        shpDecoration.SetCellFormula("User.OnFormula", OnFormula.Replace("{C}", shpParent.NameID))
        If TwoJumpers Then
            ' The second jumper is dropped at the same point as the first; any offset between them
            ' has to come from the master acting on User.PinCenter.
            Dim shpDecoration2 As New SwVisioShape(shpParent.Drop(mstJumper, X, Y))
            If Rotate90 Then
                ' Rotation is per shape, so the second drop needs its own Angle write to match the
                ' first.
                shpDecoration2.SetCellDoubleValue("Angle", Types.SwMath.DegreesToRadians(90))
            End If
            ' PinCenter 1 on the first and 0 on the second is what sets the two shapes apart
            ' besides the label.
            shpDecoration.SetCellDoubleValue("User.PinCenter", 1)
            shpDecoration2.SetCellDoubleValue("User.PinCenter", 0)
            ' Only the first jumper shows Text; the second is blanked so the label is not drawn
            ' twice.
            shpDecoration2.SetCellStringValue("User.Text", "")
            shpDecoration2.SetCellFormula("User.OnFormula", OnFormula.Replace("{C}", shpParent.NameID))
        End If
    End Sub

End Class
