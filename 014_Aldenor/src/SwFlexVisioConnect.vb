' Gives read-only access to a Visio connect element, exposing its From and To sheet, cell and part
' attributes. Numeric attributes are parsed with SwInteger.Parse, and a missing attribute passes
' Nothing to the parser. Two instances are equal when all six values match.
Imports Aldenor.Types

Public Class SwFlexVisioConnect
   Private XmlView As XElement

   Public Sub New(ByRef xView As XElement)
      XmlView = xView
   End Sub

   Public ReadOnly Property FromSheet As Integer
      Get
         Return SwInteger.Parse(XmlView.Attribute("FromSheet")?.Value, 0, "")
      End Get
   End Property

   Public ReadOnly Property FromCell As String
      Get
         Return XmlView.Attribute("FromCell")?.Value
      End Get
   End Property

   Public ReadOnly Property FromPart As Integer
      Get
         Return SwInteger.Parse(XmlView.Attribute("FromPart")?.Value, 0, "")
      End Get
   End Property

   Public ReadOnly Property ToSheet As Integer
      Get
         Return SwInteger.Parse(XmlView.Attribute("ToSheet")?.Value, 0, "")
      End Get
   End Property

   Public ReadOnly Property ToCell As String
      Get
         Return XmlView.Attribute("ToCell")?.Value
      End Get
   End Property

   Public ReadOnly Property ToPart As Integer
      Get
         Return SwInteger.Parse(XmlView.Attribute("ToPart")?.Value, 0, "")
      End Get
   End Property

   Public Overrides Function Equals(ByVal obj As Object) As Boolean
      ' The exact runtime type is required, so subclasses never compare equal; a Nothing argument
      ' also gives False.
      If obj?.GetType IsNot GetType(SwFlexVisioConnect) Then Return False
      Dim objComp As SwFlexVisioConnect = DirectCast(obj, SwFlexVisioConnect)
      Return (objComp.FromSheet = FromSheet AndAlso objComp.FromCell = FromCell AndAlso
              objComp.FromPart = FromPart AndAlso objComp.ToSheet = ToSheet AndAlso
              objComp.ToCell = ToCell AndAlso objComp.ToPart = ToPart)
   End Function
End Class
