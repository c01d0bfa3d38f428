' Wraps one Visio cell element and maps its N, V, F and U attributes to properties, so every edit
' goes straight into the live XML tree. The typed setters store a value, clear any formula and set
' the matching unit, while the formula setters do the reverse. The cell is marked for
' recalculation by appending processing instructions to the element.
Imports Aldenor.Types
Imports Aldenor.Office

Public Class SwFlexVisioCell
   Implements ISwFlexVisioRecalculate

#Region "Cell Unit Types"
   Public Shared ReadOnly Property UnitPt As String = "PT"
   Public Shared ReadOnly Property UnitColor As String = "COLOR"
   Public Shared ReadOnly Property UnitBool As String = "BOOL"
   Public Shared ReadOnly Property UnitStr As String = "STR"
#End Region

#Region "Constructors and Properties"
   Public Sub New(ByRef xView As XElement)
      XmlView = xView
   End Sub

   Public Property XmlView As XElement
#End Region

#Region "General Interface"
   Public Property Name As String
      Get
         Return XmlView.Attribute("N")?.Value
      End Get
      Set(ByVal value As String)
         ' Passing Nothing to SetAttributeValue removes the attribute, so each setter here can
         ' also clear its attribute.
         XmlView.SetAttributeValue("N", value)
      End Set
   End Property

   Public Property Value As String
      Get
         Return XmlView.Attribute("V")?.Value
      End Get
      Set(ByVal value As String)
         XmlView.SetAttributeValue("V", value)
      End Set
   End Property

   Public Property Formula As String
      Get
         Return XmlView.Attribute("F")?.Value
      End Get
      Set(ByVal value As String)
         XmlView.SetAttributeValue("F", value)
      End Set
   End Property

   Public Property Unit As String
      Get
         Return XmlView.Attribute("U")?.Value
      End Get
      Set(ByVal value As String)
         XmlView.SetAttributeValue("U", value)
      End Set
   End Property

   ''' <summary>
   ''' Prefers the formula; otherwise it wraps the value in parentheses, so V="5" gives "(5)". With
   ''' neither attribute present the result is "()".
   ''' </summary>
   Public Function GetAsFormula() As String
      If Formula IsNot Nothing Then Return Formula
      Return String.Format("({0})", Value)
   End Function

   Public Sub SetFormula(ByVal strFormula As String,
                         Optional ByVal strUnit As String = Nothing,
                         Optional ByVal boolMarkForRecalculation As Boolean = False)
      ' The stored value is removed so it cannot contradict the new formula; a Nothing unit also
      ' removes U.
      Value = Nothing
      Formula = strFormula
      Unit = strUnit
      If boolMarkForRecalculation Then MarkForRecalculation()
   End Sub

   Public Sub SetFormulaGuarded(ByVal strFormula As String,
                                Optional ByVal strUnit As String = Nothing,
                                Optional ByVal boolMarkForRecalculation As Boolean = False)
      ' The formula is wrapped before storing, so "Width*0.5" is stored as "GUARD(Width*0.5)".
      SetFormula(String.Format("GUARD({0})", strFormula), strUnit, boolMarkForRecalculation)
   End Sub

   Public Function GetFormula() As String
      Return Formula
   End Function

   Public Sub SetString(ByVal strValue As String)
      ' Text containing a line break is stored as the element's content instead of the V
      ' attribute. SetValue replaces all child nodes, including any recalculation marks already
      ' added.
      If strValue.Contains(vbCr) OrElse strValue.Contains(vbLf) Then
         Value = Nothing
         XmlView.SetValue(strValue)
      Else
         Value = strValue
      End If
      Formula = Nothing
      Unit = UnitStr
   End Sub

   ''' <summary>
   ''' Reads the V attribute first and falls back to the element text, so both storage forms used by
   ''' SetString can be read back. Empty element text gives strDefault.
   ''' </summary>
   Public Function GetString(Optional strDefault As String = Nothing) As String
      If Value Is Nothing Then
         If String.IsNullOrEmpty(XmlView.Value) Then Return strDefault
         Return XmlView.Value
      End If

      Return If(Value, strDefault)
   End Function

   Public Overloads Sub SetBoolean(ByVal boolValue As Boolean)
      Value = SwBoolean.ToInteger(boolValue).ToString
      Formula = Nothing
      Unit = UnitBool
   End Sub

   Public Overloads Function GetBoolean() As Boolean
      Return SwBoolean.Parse(Value)
   End Function

   Public Overloads Sub SetInteger(ByVal intValue As Integer)
      Value = intValue.ToString
      Formula = Nothing
      Unit = Nothing
   End Sub

   Public Overloads Function GetInteger() As Integer
      Return SwInteger.Parse(Value, 0, "")
   End Function

   Public Overloads Sub SetDouble(ByVal dblValue As Double)
      ' InvariantCulture always writes a period as the decimal separator, so 1.5 is stored as
      ' "1.5" whatever the current culture.
      Value = dblValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
      Formula = Nothing
      Unit = Nothing
   End Sub

   Public Overloads Function GetDouble() As Double
      Return SwDouble.Parse(Value, 0D, True)
   End Function

   Public Sub SetPt(ByVal dblPt As Double)
      Value = dblPt.ToString(System.Globalization.CultureInfo.InvariantCulture)
      Formula = Nothing
      Unit = UnitPt
   End Sub

   Public Function GetPt() As Double
      Return SwDouble.Parse(Value, 0D, True)
   End Function
#End Region

   Public Sub MarkForRecalculation() _
       Implements ISwFlexVisioRecalculate.MarkForRecalculation
      ' The check stops a second call from appending a duplicate pair of NewValue instructions.
      If Not IsMarkedForRecalculation() Then
         XmlView.Add(New XProcessingInstruction("NewValue", "F"))
         XmlView.Add(New XProcessingInstruction("NewValue", "V"))
      End If
   End Sub

   Public Function IsMarkedForRecalculation() As Boolean Implements ISwFlexVisioRecalculate.IsMarkedForRecalculation
      ' Counts processing instructions of any name and at any depth, so an unrelated instruction
      ' also makes the cell report as marked.
      Return ((From x As XNode In XmlView.DescendantNodes Where x.GetType.Equals(GetType(XProcessingInstruction))).Count <> 0)
   End Function
End Class
