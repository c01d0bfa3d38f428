' Represents one point drawn on a Visio controller shape: it reads its settings from an XML
' element, turns attribute text into ShapeSheet formulas, and picks terminals and flip directions
' from terminal positions. CreateFromXml chooses a subclass by reflection from the PointClass
' attribute, gives it the controller, then runs LoadFromXml, so Controller and xml are set before
' any lookup or drawing. Formulas pass through GetFormula when loaded, which may prefix
' "{C}!User.", and through ResolveFormula when drawn, which swaps "{C}" for the parent shape's
' NameID. The add-on routines drop stencil masters onto the parent and write their cells from
' "AddOn<Letter>…" attributes of the same element.
Imports Microsoft.Office.Interop.Visio
Imports Aldenor.Xml
Imports Aldenor.Types
Imports System.Math
Imports System.Xml
Imports Aldenor.Office

Public Class DsUcPoint
	Public Sub New()

	End Sub
#Region "Base"
#Region "Controller"
	''' <summary>
	''' Must be set before Side, TerminalA, TerminalB, EdgeX or EdgeY are used, since each reads it;
	''' CreatePoint assigns it.
	''' </summary>
	Public Property Controller As DsUcController
	''' <summary>
	''' Set by LoadFromXml; the add-on draw routines read their attributes from it, so they rely on
	''' loading having run first.
	''' </summary>
	Public Property xml As XmlElement
#End Region
	'Common Constants
	'================

	' The line parallel to the bent front in front of the bent thickness
	' currently 0.2 inch

	Friend Const BENT_WIRE_OFFSET_FROM_EDGE As Double = 0.2
	Friend Const STRAIGHT_WIRE_OFFSET_FROM_EDGE As Double = 0.5

	Friend Const PNEUMATIC_OFFSET_FROM_EDGE As Double = 0.025
	Friend Const PNEUMATIC_LINE_THICKNESS As Double = 0.04
	Friend Const PNEUMATIC_CAP_THICKNESS As Double = 0.05
#Region "Point Properties"
	Public Property PointID As String = String.Empty
	Public Property PointText As String = String.Empty
	Public Property PointTextPosition As DsUcPointTextPosition = DsUcPointTextPosition.Center
	Public Property PointType As String = String.Empty
	Public Property PointClass As DsUcPointClass = DsUcPointClass.Unknown
	Public Property TerminalAID As String = String.Empty
	Public Property TerminalBID As String = String.Empty
	Public Property ShowFormula As String = String.Empty
	Public Property TextFormula As String = String.Empty
	''' <summary>
	''' Backing value for Side, used only while TerminalAID does not name a terminal.
	''' </summary>
	Public Property mvarSide As DsUcTerminalSide = DsUcTerminalSide.Unknown
#End Region
#Region "Offset"
	''' <summary>
	''' Measures outward from the controller's left or right edge: with Width 2 and offset 0.2, the
	''' right edge gives 2.2 and the left edge gives -0.2.
	''' </summary>
	Public Function EdgeX(dblOffsetX As Double, boolIsRight As Boolean) As Double
		If boolIsRight Then
			Return Controller.Width + dblOffsetX
		Else
			Return -dblOffsetX
		End If

	End Function
	''' <summary>
	''' Same scheme vertically: a top point lands above Height, a bottom point lands below zero.
	''' </summary>
	Public Function EdgeY(dblOffsetY As Double, boolIsTop As Boolean) As Double
		If boolIsTop Then
			Return Controller.Height + dblOffsetY
		Else
			Return -dblOffsetY
		End If

	End Function

	''' <summary>
	''' True only for Left; the value follows Side, so it comes from TerminalA when that terminal
	''' exists.
	''' </summary>
	Public Overridable Function FlipX() As Boolean
		Return Side = DsUcTerminalSide.Left
	End Function
	Public Overridable Function FlipY() As Boolean
		Return Side = DsUcTerminalSide.Bottom
	End Function
#End Region
#Region "Terminal"
	Public Property Side As DsUcTerminalSide
	Get
		' A resolved TerminalA wins over anything assigned through the setter.
		If TerminalA IsNot Nothing Then
			Return TerminalA.TerminalSide

		Else
			Return mvarSide
		End If
	End Get
		Set(value As DsUcTerminalSide)

		mvarSide = value
		End Set
	End Property
	Public ReadOnly Property TerminalA() As DsUcTerminalBase
	Get
		' An empty ID returns Nothing without a lookup, which lets Side fall back to mvarSide.
		If TerminalAID = String.Empty Then
			Return Nothing
		Else
			Return Controller.Terminals.FindTerminalByID(TerminalAID)
		End If

	End Get
	End Property
	Public ReadOnly Property TerminalB As DsUcTerminalBase
	Get
		' Unlike TerminalA, this always calls FindTerminalByID, even when TerminalBID is empty.
		Return Controller.Terminals.FindTerminalByID(TerminalBID)
	End Get
	End Property
	Public Function CastToPointTwoTerminalUpDown() As DsUcPointTwoTerminalUpDown
		' The direct cast throws InvalidCastException when the instance is not that subclass.
		Return CType(Me, DsUcPointTwoTerminalUpDown)

	End Function
#End Region
#Region "Generic Add Ons"

#Region "Point UnMesh Blnk Card"
	Public Property PointUnMeshCommon As Boolean = False
	Public Property PointAltermateTerminalPattern As String = String.Empty
	Public Property PointAlternateSelectType As DsUcPointAltSelectType
	Public Property PointAlternateControlID As String
	Public Property PointAlternateValues As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))

#End Region
#End Region
#End Region
#Region "Load"
	Public Property PointDisplay As Boolean = True
	Public Property PointSupressColumns As List(Of String) = New List(Of String)
	Public Property PointReverseClosestSide As Boolean

	Public Property PointWireType As DsUcPointWireType
	Public Overridable Sub LoadFromXml(xmlPoint As XmlElement, ptPrevious As DsUcPoint)
		xml = xmlPoint
		' A missing ID yields the marker "Stop", which runs the Stop statement below.
		PointID = SwXml.GetAttributeString(xmlPoint, "ID", "Stop")
		If PointID = "Stop" Then
			Stop

		End If
		' Current values serve as defaults, so absent attributes leave earlier settings untouched.
		PointText = SwXml.GetAttributeString(xmlPoint, "Text", PointText)
		PointType = SwXml.GetAttributeString(xmlPoint, "Type", PointType)
		TerminalAID = SwXml.GetAttributeString(xmlPoint, "TerminalA", TerminalAID)
		ShowFormula = GetAttributeFormula(xmlPoint, "ShowFormula", ShowFormula)
		TextFormula = GetAttributeFormula(xmlPoint, "TextFormula", TextFormula)

	End Sub
	Function GetAttributeFormula(xmlPoint As XmlElement, strTag As String, Optional strDefaultValue As String = "") As String
		' The trimmed text is rewritten in place by the ByRef call; GetFormula's return value is
		' not needed here.
		Dim strFormula As String = SwXml.GetAttributeString(xmlPoint, strTag, strDefaultValue).Trim
		Call GetFormula(strFormula)
		Return strFormula
	End Function
	Function GetFormula(ByRef strFormula As String) As String
		strFormula = strFormula.Trim
		' Boolean literals and numeric text are returned as they are and never get the User
		' prefix.
		If SwString.StrStringInSet(strFormula, New String() {"True", "False"}, True) Then Return strFormula
		If SwDouble.Parse(strFormula, Double.MinValue) <> Double.MinValue Then Return strFormula
		' Placeholders become Visio string concatenation: "A{CatLf}B" becomes "A & CHAR(10) & B",
		' and its spaces then keep it from being prefixed.
		strFormula = strFormula.Replace("{CatLf}", " & CHAR(10) & ")
		strFormula = strFormula.Replace("{CatTab}", " & CHAR(9) & ")
		If strFormula.Contains(".") OrElse strFormula.Contains(" ") OrElse strFormula.Contains("!") OrElse strFormula.Contains("""") OrElse
			strFormula = String.Empty Then
			' Do Not Add User
		Else
            ' Only a bare name is treated as a User cell of the parent: "Active_3" becomes
            ' "{C}!User.Active_3". An empty string stays empty.
            strFormula = "{C}!User." & strFormula
		End If
		Return strFormula
	End Function
	Function ResolveFormula(ByRef strFormula As String, shpParent As Shape) As String
        ' Because the argument is ByRef, a property passed here, such as ShowFormula, is written
        ' back with the NameID already substituted.
        strFormula = strFormula.Replace("{C}", shpParent.NameID)
		Return strFormula
	End Function
    Function LeftTerminal(TerminalX As DsUcTerminalBase, TerminalY As DsUcTerminalBase,
                      Optional LineBend As DsUcPointLineBend = DsUcPointLineBend.Unknown) As DsUcTerminalBase
        ' Return left most point of the two
        If TerminalX Is Nothing Then Return TerminalY
        If TerminalY Is Nothing Then Return TerminalX
        ' Xor with a Left bend reverses the choice: with X at 1 and Y at 3, X is returned normally
        ' and Y with a Left bend. A tie returns Y unless the bend is Left.
        If TerminalX.TerminalLeft < TerminalY.TerminalLeft Xor LineBend = DsUcPointLineBend.Left Then
            Return TerminalX
        Else
            Return TerminalY
        End If

    End Function
	Function RightTerminal(TerminalX As DsUcTerminalBase, TerminalY As DsUcTerminalBase,
                      Optional LineBend As DsUcPointLineBend = DsUcPointLineBend.Unknown) As DsUcTerminalBase
		' Return right most point of the two
		If TerminalX Is Nothing Then Return TerminalY
		If TerminalY Is Nothing Then Return TerminalX
		' Mirror of LeftTerminal; a Left bend likewise turns the answer into the leftmost
		' terminal.
		If TerminalX.TerminalLeft > TerminalY.TerminalLeft Xor LineBend = DsUcPointLineBend.Left Then
			Return TerminalX
		Else
			Return TerminalY
		End If

	End Function
	Function TopTerminal(TerminalX As DsUcTerminalBase, TerminalY As DsUcTerminalBase, Optional linebend As DsUcPointLineBend = DsUcPointLineBend.Unknown) As DsUcTerminalBase

		' Both terminals must be non-null. For terminals on the top or bottom side, horizontal
		' order decides, and FlipY reverses it. Otherwise the larger TerminalTop wins.
		If TerminalX.TerminalSide = DsUcTerminalSide.Top OrElse TerminalX.TerminalSide = DsUcTerminalSide.Bottom Then
            If LeftTerminal(TerminalX, TerminalY, linebend) Is TerminalX Xor FlipY() Then
                Return TerminalX
            Else
                Return TerminalY
            End If
		Else
            If TerminalX.TerminalTop > TerminalY.TerminalTop Then
                Return TerminalX
            Else
                Return TerminalY
            End If
		End If
	End Function

	''' <summary>
	''' The smaller TerminalTop counts as the bottom; a tie returns TerminalY.
	''' </summary>
	Function BottomTerminal(TerminalX As DsUcTerminalBase, TerminalY As DsUcTerminalBase) As DsUcTerminalBase
		' Return bottom most point of the two
        If TerminalX.TerminalTop < TerminalY.TerminalTop Then Return TerminalX Else Return TerminalY
    End Function

    ''' <summary>
    ''' Draws nothing here; subclasses override it to draw their lines.
    ''' </summary>
    Public Overridable Sub DrawLines(shpParent As Microsoft.Office.Interop.Visio.Shape, visStencil As Microsoft.Office.Interop.Visio.Document)

    End Sub

    Sub ShowShape(shpSubShape As Shape, shpParent As Shape)
        ' With no formula, visibility follows the parent's "User.Active_<PointID>" cell.
        If ShowFormula = String.Empty Then
            SwVisioShape.SetCellFormula(shpSubShape, "User.Show", shpParent.NameID & "!User.Active_" & PointID)
        Else
            SwVisioShape.SetCellFormula(shpSubShape, "User.Show", ResolveFormula(ShowFormula, shpParent))
        End If
    End Sub

    Sub AddTwoTagIoPointTextFormulaToShape(shpParent As Shape, shpSubShape As Shape)
        Dim strFormula As String = String.Empty
        ' Text starts with a reference to the TagID cell when that cell exists.
        If SwVisioShape.CellExists(shpParent, "User.TagID_" & PointID, True) Then strFormula = shpParent.NameID & "!User.TagID_" & PointID
        If SwVisioShape.CellExists(shpParent, "User.SoftwareTag_" & PointID, True) Then
            ' The ":" separator is added only when both the TagID and SoftwareTag values are
            ' non-empty: "T1" and "S1" show "T1:S1", while "T1" with "" shows "T1". With no TagID
            ' cell, only the SoftwareTag reference is used. With neither cell, the formula is
            ' empty.
            If Not String.IsNullOrEmpty(strFormula) Then strFormula &= " & IF(OR(STRSAME(" & shpParent.NameID & "!User.TagID_" & PointID & ",""""),STRSAME(" & shpParent.NameID & "!User.SoftwareTag_" & PointID & ",""""))," & """""" & ",""" & ":" & """) & "
            strFormula &= shpParent.NameID & "!User.SoftwareTag_" & PointID

        End If
        SwVisioShape.SetCellFormula(shpSubShape, "User.Text", strFormula)
    End Sub

    Shared Function CreatePoint(intPointClass As DsUcPointClass, cont As DsUcController) As DsUcPoint
        Dim ptrPoint As DsUcPoint = Nothing
        Dim strNameSpace As String = SwString.StrLeftBeforeLastString(GetType(DsUcPoint).FullName, ".", String.Empty)
        ' The type name is the namespace plus "DsUcPoint" plus the enum name, matched without
        ' regard to case; TwoTerminalUpDown gives "<namespace>.DsUcPointTwoTerminalUpDown".
        ' CreateInstance returns Nothing when no such type exists in the calling assembly.
        ptrPoint = CType(System.Reflection.Assembly.GetCallingAssembly.
                CreateInstance(strNameSpace & ".DsUcPoint" & intPointClass.ToString, True), DsUcPoint)
        ' When no class matches, a plain DsUcPoint with the same Controller is returned.
        If ptrPoint Is Nothing Then
            Stop
            Return New DsUcPoint() With {.Controller = cont}
        Else
            ptrPoint.Controller = cont
            Return ptrPoint
        End If
    End Function
    Shared Function CreateFromXml(xmlPoint As XmlElement, intDefaultPointClass As DsUcPointClass,
                                  intDefaultTextPosition As DsUcPointTextPosition,
                              controller As DsUcController, ptPrevious As DsUcPoint) As DsUcPoint
        ' The attribute overrides the caller's default class.
        Dim intPointClass As DsUcPointClass = SwXml.GetAttributeEnum(Of DsUcPointClass)(xmlPoint, "PointClass", intDefaultPointClass)
        Dim ptrPoint As DsUcPoint = CreatePoint(intPointClass, controller)
        ' Loading runs after creation so that Controller is already set on the subclass instance.
        Call ptrPoint.LoadFromXml(xmlPoint, ptPrevious)
        ' Set after LoadFromXml, so the attribute or caller default wins over whatever loading
        ' set.
        ptrPoint.PointTextPosition = SwXml.GetAttributeEnum(Of DsUcPointTextPosition)(xmlPoint, "TextPosition", intDefaultTextPosition)
        Return ptrPoint
    End Function

#End Region

#Region "Draw"
    Overridable Function DrawAddOn(shpParent As Shape, visStencil As Document, dblPinX As Double, dblPinY As Double,
                                   Letter As String) As Shape
        ' A missing "AddOn<Letter>" attribute means Text. None and Text drop nothing and return
        ' Nothing; the other kinds drop the stencil master named after the enum value.
        Dim eAddOnType As DsUcPointTerminalAddOn = SwXml.GetAttributeEnum(Of DsUcPointTerminalAddOn)(xml, "AddOn" & Letter, DsUcPointTerminalAddOn.Text)
        Dim shpAddOn As Shape = Nothing
        ' Propper Use Subs Return shpAddOn on completion
        ' Pass shpParent, shpAddOn, and letter
        ' No need to return wire ends
        ' Verision 1 Procedures
        Select Case eAddOnType
            Case DsUcPointTerminalAddOn.None
            Case DsUcPointTerminalAddOn.Text
            Case DsUcPointTerminalAddOn.GroundInCircle
                shpAddOn = shpParent.Drop(visStencil.Masters(eAddOnType.ToString), dblPinX, dblPinY)
                Call DrawAddOnGroundInCircle(shpParent, shpAddOn, Letter)
            Case DsUcPointTerminalAddOn.DoublePowerBlock
                shpAddOn = shpParent.Drop(visStencil.Masters(eAddOnType.ToString), dblPinX, dblPinY)
                Call DrawAddOnDoublePowerBlock(shpParent, shpAddOn, Letter)
            Case DsUcPointTerminalAddOn.GroundWithShield
                shpAddOn = shpParent.Drop(visStencil.Masters(eAddOnType.ToString), dblPinX, dblPinY)
                Call DrawAddOnGroundWithShield(shpParent, shpAddOn, Letter)
        End Select

        Return shpAddOn
    End Function
    Overridable Sub DrawAddOnDoublePowerBlock(shpParent As Shape, shpAddOn As Shape, Letter As String)
        SwVisioShape.SetCellBooleanValue(shpAddOn, "FlipX", FlipX)
        ' The B text is shown only when the raw attribute is non-empty.
        SwVisioShape.SetCellBooleanValue(shpAddOn, "User.ShowB",
                                         SwXml.GetAttributeString(xml, "AddOn" & Letter & "TextFormulaB", "") <> String.Empty)
        SwVisioShape.SetCellFormula(shpAddOn, "User.TextA", ResolveFormula(
                GetAttributeFormula(xml, "AddOn" & Letter & "TextFormulaA"), shpParent))
        ' Letter B not applicable on some classes
        SwVisioShape.SetCellFormula(shpAddOn, "User.TextB", ResolveFormula(
                GetAttributeFormula(xml, "AddOn" & Letter & "TextFormulaB"), shpParent))
        ' Font sizes default to 5 and are written with a "pt" suffix, e.g. "5pt".
        SwVisioShape.SetCellStringValue(shpAddOn, "User.TextFontA", SwXml.GetAttributeInteger(xml, "AddOn" & Letter & "TextFontA", 5) & "pt")
        SwVisioShape.SetCellStringValue(shpAddOn, "User.TextFontB", SwXml.GetAttributeInteger(xml, "AddOn" & Letter & "TextFontB", 5) & "pt")
        ' The add-on's own show formula wins; without one it inherits the point's ShowFormula.
        SwVisioShape.SetCellFormula(shpAddOn, "User.Show", ResolveFormula(
                                    SwString.IIf(GetAttributeFormula(xml, "AddOn" & Letter & "ShowFormula") = String.Empty,
                                                 ShowFormula, GetAttributeFormula(xml, "AddOn" & Letter & "ShowFormula")), shpParent))
    End Sub
    Overridable Sub DrawAddOnGroundInCircle(shpParent As Shape, shpAddOn As Shape, Letter As String)
        SwVisioShape.SetCellBooleanValue(shpAddOn, "FlipX", FlipX)
        Dim strFormula As String = GetAttributeFormula(xml, "AddOn" & Letter & "TextFormulaA")
        SwVisioShape.SetCellBooleanValue(shpAddOn, "User.ShowText", strFormula <> String.Empty)
        SwVisioShape.SetCellFormula(shpAddOn, "User.Text", ResolveFormula(strFormula, shpParent))
        ' Fixed line sizes for this master, not read from XML.
        SwVisioShape.SetCellDoubleValue(shpAddOn, "User.LineWidth", 0.075)
        SwVisioShape.SetCellDoubleValue(shpAddOn, "User.LineHeight", 0)
        SwVisioShape.SetCellFormula(shpAddOn, "User.Show", ResolveFormula(
                                    SwString.IIf(SwXml.GetAttributeString(xml, "AddOn" & Letter & "ShowFormula", "") = String.Empty,
                                                 ShowFormula, GetAttributeFormula(xml, "AddOn" & Letter & "ShowFormula")), shpParent))
    End Sub
    Overridable Sub DrawAddOnGroundWithShield(shpParent As Shape, shpAddOn As Shape, Letter As String)
        SwVisioShape.SetCellBooleanValue(shpAddOn, "FlipX", FlipX)
        SwVisioShape.SetCellBooleanValue(shpAddOn, "FlipY", SwXml.GetAttributeBoolean(xml, "AddOn" & Letter & "FlipY", False))
        Dim strFormula As String = GetAttributeFormula(xml, "AddOn" & Letter & "TextFormulaA")
        SwVisioShape.SetCellFormula(shpAddOn, "User.Text", ResolveFormula(strFormula, shpParent))
        ' With no TextFormulaA, the empty User.Text just written is replaced by the tag-based
        ' text.
        If strFormula = String.Empty Then
            Call AddTwoTagIoPointTextFormulaToShape(shpParent, shpAddOn)
        End If
        SwVisioShape.SetCellFormula(shpAddOn, "User.ShowShield", shpParent.NameID & "!User.ShowShield_" & PointID)
        ' Fills the point's own ShowFormula with the same default that ShowShape uses, so it stays
        ' set for later calls.
        If ShowFormula = String.Empty Then ShowFormula = shpParent.NameID & "!User.Active_" & PointID
        SwVisioShape.SetCellFormula(shpAddOn, "User.Show", ResolveFormula(SwString.IIf(
                GetAttributeFormula(xml, "AddOn" & Letter & "ShowFormula") = String.Empty,
                ShowFormula, GetAttributeFormula(xml, "AddOn" & Letter & "ShowFormula")), shpParent))
    End Sub
#End Region

End Class
