' Draws the decorative parts of a controller's Visio shape, such as switches, jumpers, connectors,
' tables, labels and a control panel, from settings that each decoration reads out of an XML
' element. The outer class is built with the parent shape and stores it in a Shared field,
' together with a stencil document found by name among the application's open documents. CTLR must
' then be set before DrawDecorations runs. DrawDecorations walks the controller's decoration list
' and hands each item to the draw method of the nested class that matches its DecorationType. Each
' nested class derives from DecorationBase and fills its own fields in LoadFromXml, which reads
' through xmlDecoration, so that element must be assigned first; several classes use the Shared
' stencil, parent shape and controller directly, and most draw their text through a reused
' DecorationLabel.
Imports Aldenor.Types
Imports Aldenor.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Visio


''' <summary>
''' Holds the shared drawing context for all decorations. The nested classes read the Shared fields
''' Stencil, mvarParentShape and mvarCTLR directly, so creating a second DsUcDrawDecorations
''' replaces them for every decoration drawn afterwards, whichever instance draws.
''' </summary>
Public Class DsUcDrawDecorations
  ''' <summary>
  ''' Stencil document that the jumper, control panel light and three-position switch decorations
  ''' take their masters from; it is Shared, so each constructor call replaces it for every
  ''' instance.
  ''' </summary>
  Private Shared Stencil As Microsoft.Office.Interop.Visio.Document
  ''' <summary>
  ''' Shared backing for CTLR; DecorationControlPanel also reads it directly to size the bottom
  ''' strip of the panel.
  ''' </summary>
  Private Shared mvarCTLR As DsUcController
  ''' <summary>
  ''' Shape that every decoration is drawn into; DrawVerticalDipSwitch, DrawControlPanelVar1 and
  ''' DrawPos3Switch drop their masters onto it directly.
  ''' </summary>
  Private Shared mvarParentShape As Microsoft.Office.Interop.Visio.Shape

  ''' <summary>
  ''' Getter and setter go to a Shared field, so setting CTLR on one instance changes it for every
  ''' instance and for the nested classes that read mvarCTLR.
  ''' </summary>
  Public Property CTLR() As DsUcController
    Get
      CTLR = mvarCTLR
    End Get
    Set(ByVal value As DsUcController)
      mvarCTLR = value
    End Set
  End Property

  ''' <summary>
  ''' The stencil is looked up among the documents already open in the parent shape's application
  ''' rather than opened from disk, so it has to be open before construction. Both values go into
  ''' Shared fields.
  ''' </summary>
  Public Sub New(ByVal ParentShape As Microsoft.Office.Interop.Visio.Shape)
    mvarParentShape = ParentShape
    Stencil = mvarParentShape.ContainingPage.Application.Documents("UCStencil.vss")
  End Sub

  ''' <summary>
  ''' CTLR must be set before the call, because the loop starts from CTLR.Decorations. Each
  ''' decoration is assigned to a variable of the class that matches its DecorationType and drawn
  ''' into the parent shape in list order. These are implicit narrowing conversions, so an object
  ''' whose class does not match its declared type fails at run time with a cast error.
  ''' </summary>
  Public Sub DrawDecorations()
    For Each Dec As IDsUcDecoration In CTLR.Decorations
      ' A DecorationType with no matching Case here falls through and draws nothing.
      Select Case Dec.DecorationType
        Case DsUcDecorationType.AddressDipSwitch
          Dim ADS As DecorationAddressDipSwitch = Dec
          ' Both the receiver and the second argument are the same object; DrawDipSwitch reads its
          ' settings from the argument.
          ADS.DrawDipSwitch(mvarParentShape, Dec)
        Case DsUcDecorationType.ByPointDipSwitch
          Dim BPS As DecorationByPointDipSwitch = Dec
          ' Unlike the other cases, this one passes the controller, because the switch list is
          ' built from its tab pages and terminals.
          BPS.DrawDipSwitch(mvarParentShape, CTLR)
        Case DsUcDecorationType.Jumper
          Dim JMP As DecorationJumper = Dec
          JMP.DrawJumper(mvarParentShape, Dec)
        Case DsUcDecorationType.ControlPanel
          Dim CP As DecorationControlPanel = Dec
          CP.DrawControlPanel(mvarParentShape)
        Case DsUcDecorationType.CornerCrosshairCircles
          Dim CCC As DecorationCornerCrosshairCircles = Dec
          ' Corner marks are placed from the controller's Height and Width rather than from
          ' coordinates read out of the XML.
          CCC.DrawDecorationCornerCrosshairCircles(CTLR.Height, CTLR.Width, mvarParentShape)
        Case DsUcDecorationType.Graphic
          Dim DecGraphic As DecorationGraphic = Dec
          DecGraphic.DrawDecorationGraphic(Dec, mvarParentShape)
        Case DsUcDecorationType.Screws
          Dim DRS485S As DecorationRS485Screws = Dec
          DRS485S.DrawRS485Screws(mvarParentShape)
        Case DsUcDecorationType.InfoTable
          Dim DIT As DecorationInfoTable = Dec
          DIT.DrawInfoTable(mvarParentShape)
        Case DsUcDecorationType.Label
          Dim DecLabel As DecorationLabel = Dec
          DecLabel.DrawLabel(mvarParentShape)
        Case DsUcDecorationType.Line
          Dim DecLine As DecorationLine = Dec
          ' Lines have no draw method of their own; the endpoints read by LoadFromXml go straight
          ' to the parent shape.
          mvarParentShape.DrawLine(DecLine.X1, DecLine.Y1, DecLine.X2, DecLine.Y2)
        Case DsUcDecorationType.ManualVariable
          Dim DMV As DecorationManualVariable = Dec
          DMV.DrawManualVariable(mvarParentShape)
        Case DsUcDecorationType.Pos3Switch
          Dim DP3S As DecorationPos3Switch = Dec
          DP3S.DrawPos3Switch(mvarParentShape)
        Case DsUcDecorationType.RJ11
          Dim DecRJ11 As DecorationRJ11 = Dec
          DecRJ11.DrawRJ11(mvarParentShape)
        Case DsUcDecorationType.RS485Pins
          Dim DecRJ485 As DecorationRS485Pins = Dec
          DecRJ485.DrawRS485Pins(mvarParentShape)
        Case DsUcDecorationType.RS232_9Pins
          Dim DecRS232 As DecorationRS232_9Pins = Dec
          DecRS232.DrawRS232_9Pins(mvarParentShape)
        Case DsUcDecorationType.Unknown
          ' Exit Sub leaves the whole loop, so an Unknown decoration stops drawing for every
          ' decoration after it in the list, not only for itself.
          Exit Sub
      End Select
    Next
  End Sub

  ''' <summary>
  ''' Common state for every decoration: its type, an identifier, the XML element it is loaded from
  ''' and the Rotate90 flag. Subclasses fill their own fields in LoadFromXml, which reads every
  ''' attribute through xmlDecoration, so that element must be assigned before LoadFromXml is
  ''' called.
  ''' </summary>
  Public MustInherit Class DecorationBase
    Implements IDsUcDecoration

    ''' <summary>
    ''' Friend so that subclasses can set it in LoadFromXml; the DecorationType property exposes it
    ''' read-only.
    ''' </summary>
    Friend mvarDecorationType As DsUcDecorationType
    Private mvarDecorationID As String = String.Empty
    Private mvarXmlDecoration As System.Xml.XmlElement
    Private mvarRotate90 As Boolean

    Friend ReadOnly Property DecorationType() As DsUcDecorationType Implements IDsUcDecoration.DecorationType
      Get
        Return mvarDecorationType
      End Get
    End Property

    ''' <summary>
    ''' DrawRS485Screws uses this value as the name of the shape it draws.
    ''' </summary>
    Friend Property DecorationID() As String Implements IDsUcDecoration.DecorationID
      Get
        Return mvarDecorationID
      End Get
      Set(ByVal value As String)
        mvarDecorationID = value
      End Set
    End Property

    Friend Property xmlDecoration() As System.Xml.XmlElement Implements IDsUcDecoration.xmlDecoration
      Get
        Return mvarXmlDecoration
      End Get
      Set(ByVal value As System.Xml.XmlElement)
        mvarXmlDecoration = value
      End Set
    End Property

    ''' <summary>
    ''' Only the graphic, RS-232, RS-485 pin and RS-485 screw decorations load this from a Rotate90
    ''' attribute; the other subclasses leave it False.
    ''' </summary>
    Public Property Rotate90() As Boolean Implements IDsUcDecoration.Rotate90
      Get
        Return mvarRotate90
      End Get
      Set(ByVal value As Boolean)
        mvarRotate90 = value
      End Set
    End Property

    ''' <summary>
    ''' Every override stores the passed type into mvarDecorationType first; each missing attribute
    ''' falls back to the default given in its read call.
    ''' </summary>
    Friend MustOverride Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
  End Class

  ''' <summary>
  ''' An image file imported from the application's resources folder, optionally scaled and rotated,
  ''' then placed at a pin position inside the parent shape.
  ''' </summary>
  Public Class DecorationGraphic
    Inherits DecorationBase

    Private mvarDecorationFile As String = String.Empty
    Private mvarDecorationPinX As Double
    Private mvarDecorationPinY As Double
    Private mvarDecorationZIndex As Int32
    ''' <summary>
    ''' Zero means no scaling; any other value multiplies the number after the '*' in the imported
    ''' shape's Width and Height formulas.
    ''' </summary>
    Private mvarDecorationReduction As Double

    Public Property DecorationFile() As String
      Get
        Return mvarDecorationFile
      End Get
      Set(ByVal value As String)
        mvarDecorationFile = value
      End Set
    End Property

    Public Property DecorationPinX() As Double
      Get
        Return mvarDecorationPinX
      End Get
      Set(ByVal value As Double)
        mvarDecorationPinX = value
      End Set
    End Property

    Public Property DecorationPinY() As Double
      Get
        Return mvarDecorationPinY
      End Get
      Set(ByVal value As Double)
        mvarDecorationPinY = value
      End Set
    End Property

    Public Property DecorationZIndex() As Int32
      Get
        Return mvarDecorationZIndex
      End Get
      Set(ByVal value As Int32)
        mvarDecorationZIndex = value
      End Set
    End Property

    Public Property DecorationReduction() As Double
      Get
        Return mvarDecorationReduction
      End Get
      Set(ByVal value As Double)
        mvarDecorationReduction = value
      End Set
    End Property

    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarDecorationFile = Xml.SwXml.GetAttributeString(xmlDecoration, "File", "")
      mvarDecorationPinX = Xml.SwXml.GetAttributeDouble(xmlDecoration, "PinX", 0)
      mvarDecorationPinY = Xml.SwXml.GetAttributeDouble(xmlDecoration, "PinY", 0)
      mvarDecorationZIndex = Xml.SwXml.GetAttributeInteger(xmlDecoration, "Z-Index", 0)
      mvarDecorationReduction = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Reduction", 0)
      ' Rotate90 goes through the base property, and DrawDecorationGraphic reads it from this
      ' instance rather than from its dg argument.
      Rotate90 = Xml.SwXml.GetAttributeBoolean(xmlDecoration, "Rotate90", False)
    End Sub

    ''' <summary>
    ''' Imports the file into the parent as a temporary shape, adjusts it, drops a copy at (PinX,
    ''' PinY) and deletes the imported shape, so only the dropped copy remains. Size, file and pin
    ''' come from dg and rotation from this instance; DrawDecorations passes the same object as
    ''' both.
    ''' </summary>
    Public Sub DrawDecorationGraphic(ByVal dg As DecorationGraphic, ByVal ParentShape As Microsoft.Office.Interop.Visio.Shape)
      ' DecorationFile is appended to a fixed subfolder under the application path, so it may name
      ' a file or a relative path inside that folder.
      Dim ImportFile As String = String.Format(IO.SwFile.ApplicationPathWithTrailingSlash &
        "Resources\Universal Controller\{0}", dg.DecorationFile)
      Dim newItem As Microsoft.Office.Interop.Visio.Shape = ParentShape.Import(ImportFile)
      If dg.DecorationReduction <> 0 Then
        Dim newWidth As String = Aldenor.Office.SwVisioShape.GetCellFormula(newItem, "Width")
        Dim newHeight As String = Aldenor.Office.SwVisioShape.GetCellFormula(newItem, "Height")
        ' Each formula is split at '*': the part before it is kept and the part after is parsed as
        ' a number and multiplied by the reduction. With 'A*2' and a reduction of 0.5 the result
        ' is 'A*1'. A formula without '*' makes the index 1 lookup throw, and with more than one
        ' '*' only the first two parts are kept.
        newWidth = String.Format("{0}*{1}", newWidth.Split("*")(0), (CType(newWidth.Split("*")(1), Double) * dg.DecorationReduction).ToString)
        newHeight = String.Format("{0}*{1}", newHeight.Split("*")(0), (CType(newHeight.Split("*")(1), Double) * dg.DecorationReduction).ToString)
        Aldenor.Office.SwVisioShape.SetCellStringValue(newItem, "Width", newWidth)
        Aldenor.Office.SwVisioShape.SetCellStringValue(newItem, "Height", newHeight)
      End If
      If Rotate90 Then
        newItem.Rotate90()
      End If
      ' The copy is dropped into ParentShape at the pin coordinates; the Delete that follows
      ' removes the imported shape, not the copy.
      ParentShape.Drop(newItem, dg.DecorationPinX, dg.DecorationPinY)
      newItem.Delete()
    End Sub
  End Class

  ''' <summary>
  ''' Has no settings of its own; LoadFromXml only records the type, and the size comes from the
  ''' controller at draw time.
  ''' </summary>
  Public Class DecorationCornerCrosshairCircles
    Inherits DecorationBase

    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
    End Sub

    ''' <summary>
    ''' Draws a circle in each corner with a cross of patterned lines through it. Each circle spans
    ''' 0.065 to 0.1625 (0.065 * 2.5) from the two corner edges, so its center sits at 0.11375,
    ''' which is 1.75 * 0.065, the same offset the cross lines use.
    ''' </summary>
    Public Sub DrawDecorationCornerCrosshairCircles(ByVal Height As Double, ByVal Width As Double, ByVal ContainingShape As Microsoft.Office.Interop.Visio.Shape)
      ' Every coordinate below is a multiple of this value, so changing it moves and resizes all
      ' four circles and eight lines together.
      Dim BorderDistance As Double = 0.065
      Dim Circle As Microsoft.Office.Interop.Visio.Shape = ContainingShape.DrawOval(BorderDistance, BorderDistance, BorderDistance * 2.5, BorderDistance * 2.5)
      SwVisioShape.SetCellFormula(Circle, "LineWeight", "0.24 pt")
      ' Corners go bottom-left, top-left, top-right and bottom-right, measured from the shape's
      ' lower-left origin; the top corners subtract from Height and the right ones from Width.
      Circle = ContainingShape.DrawOval(BorderDistance, Height - (BorderDistance * 2.5), BorderDistance * 2.5, Height - BorderDistance)
      SwVisioShape.SetCellFormula(Circle, "LineWeight", "0.24 pt")
      Circle = ContainingShape.DrawOval(Width - (BorderDistance * 2.5), Height - (BorderDistance * 2.5), Width - BorderDistance, Height - BorderDistance)
      SwVisioShape.SetCellFormula(Circle, "LineWeight", "0.24 pt")
      Circle = ContainingShape.DrawOval(Width - (BorderDistance * 2.5), BorderDistance, Width - BorderDistance, BorderDistance * 2.5)
      SwVisioShape.SetCellFormula(Circle, "LineWeight", "0.24 pt")

      Dim Line As Microsoft.Office.Interop.Visio.Shape
      ' Each cross arm runs from 0.0325 (half the distance) to 0.195 (three times it), so it
      ' reaches past the circle on both sides. The horizontal and vertical arms get patterns 6 and
      ' 7, swapped between neighbouring corners, so diagonally opposite corners match.
      Line = ContainingShape.DrawLine((BorderDistance / 2), BorderDistance * 1.75, BorderDistance * 3, BorderDistance * 1.75)
      SwVisioShape.SetCellFormula(Line, "LineWeight", "0.24 pt")
      SwVisioShape.SetCellFormula(Line, "LinePattern", "6")
      Line = ContainingShape.DrawLine(BorderDistance * 1.75, (BorderDistance / 2), BorderDistance * 1.75, BorderDistance * 3)
      SwVisioShape.SetCellFormula(Line, "LineWeight", "0.24 pt")
      SwVisioShape.SetCellFormula(Line, "LinePattern", "7")
      Line = ContainingShape.DrawLine((BorderDistance / 2), Height - (BorderDistance * 1.75), BorderDistance * 3, Height - (BorderDistance * 1.75))
      SwVisioShape.SetCellFormula(Line, "LineWeight", "0.24 pt")
      SwVisioShape.SetCellFormula(Line, "LinePattern", "7")
      Line = ContainingShape.DrawLine(BorderDistance * 1.75, Height - (BorderDistance * 3), BorderDistance * 1.75, Height - (BorderDistance / 2))
      SwVisioShape.SetCellFormula(Line, "LineWeight", "0.24 pt")
      SwVisioShape.SetCellFormula(Line, "LinePattern", "6")
      Line = ContainingShape.DrawLine(Width - (BorderDistance * 3), Height - (BorderDistance * 1.75), Width - (BorderDistance / 2), Height - (BorderDistance * 1.75))
      SwVisioShape.SetCellFormula(Line, "LineWeight", "0.24 pt")
      SwVisioShape.SetCellFormula(Line, "LinePattern", "6")
      Line = ContainingShape.DrawLine(Width - (BorderDistance * 1.75), Height - (BorderDistance * 3), Width - (BorderDistance * 1.75), Height - (BorderDistance / 2))
      SwVisioShape.SetCellFormula(Line, "LineWeight", "0.24 pt")
      SwVisioShape.SetCellFormula(Line, "LinePattern", "7")
      Line = ContainingShape.DrawLine(Width - (BorderDistance * 3), BorderDistance * 1.75, Width - (BorderDistance / 2), BorderDistance * 1.75)
      SwVisioShape.SetCellFormula(Line, "LineWeight", "0.24 pt")
      SwVisioShape.SetCellFormula(Line, "LinePattern", "7")
      Line = ContainingShape.DrawLine(Width - (BorderDistance * 1.75), (BorderDistance / 2), Width - (BorderDistance * 1.75), BorderDistance * 3)
      SwVisioShape.SetCellFormula(Line, "LineWeight", "0.24 pt")
      SwVisioShape.SetCellFormula(Line, "LinePattern", "6")
    End Sub
  End Class

  ''' <summary>
  ''' Three square cells in a row or column, a shaded band behind two of them that follows a user
  ''' cell of the parent, and three text labels.
  ''' </summary>
  Public Class DecorationJumper
    Inherits DecorationBase

    Private mvarValueID As String
    Private mvarText As String
    Private mvarTextB As String
    Private mvarTextA As String
    Private mvarOrientation As DsUcDecorationOrientation
    Private mvarStyle As String
    Private mvarLeft As Double
    Private mvarTop As Double

    Public ReadOnly Property ValueID() As String
      Get
        Return mvarValueID
      End Get
    End Property

    Public ReadOnly Property Text() As String
      Get
        Return mvarText
      End Get
    End Property

    Public ReadOnly Property TextB() As String
      Get
        Return mvarTextB
      End Get
    End Property

    Public ReadOnly Property TextA() As String
      Get
        Return mvarTextA
      End Get
    End Property

    Public ReadOnly Property Orientation() As DsUcDecorationOrientation
      Get
        Return mvarOrientation
      End Get
    End Property

    Public ReadOnly Property Style() As String
      Get
        Return mvarStyle
      End Get
    End Property

    Public ReadOnly Property Left() As Double
      Get
        Return mvarLeft
      End Get
    End Property

    Public ReadOnly Property Top() As Double
      Get
        Return mvarTop
      End Get
    End Property

    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarValueID = Xml.SwXml.GetAttributeString(xmlDecoration, "ValueID", "")
      mvarText = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "")
      mvarTextA = Xml.SwXml.GetAttributeString(xmlDecoration, "TextA", "")
      mvarTextB = Xml.SwXml.GetAttributeString(xmlDecoration, "TextB", "")
      ' Orientation falls back to UnKnown when the attribute is missing, which leaves all three
      ' cells of DrawJumper on one spot.
      mvarOrientation = Xml.SwXml.GetAttributeEnum(Of DsUcDecorationOrientation)(xmlDecoration, "Orientation", DsUcDecorationOrientation.UnKnown)
      mvarStyle = Xml.SwXml.GetAttributeString(xmlDecoration, "Style", "")
      mvarTop = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Top", 0)
      mvarLeft = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Left", 0)
    End Sub

    ''' <summary>
    ''' Top and Left here are local copies that step to the next cell; the labels at the end use
    ''' dec.Top and dec.Left, the position of the first cell. The band position comes from a user
    ''' cell of the parent shape named after ValueID.
    ''' </summary>
    Public Sub DrawJumper(ByVal shpParent As Visio.Shape, ByVal dec As DsUcDrawDecorations.DecorationJumper)
      Dim Top As Double = dec.Top
      Dim Left As Double = dec.Left
      Dim JumperAreaHeight As Double = 3
      Dim JumperUnuseHeight As Double = 1

      Dim shp As Visio.Shape
      Dim UserJumpers As String = SwVisioShape.GetCellStringValue(shpParent, String.Format("User.RadioButtonGroup_{0}_Jumpers", dec.ValueID))
      ' The comparison ignores case: when the cell names radio button 0 of this ValueID, the band
      ' covers cells 1 and 2, otherwise cells 2 and 3. With Top = 1 the default band runs from y
      ' 0.72 to 0.88 and the radio button 0 band from 0.82 to 0.98, each 0.06 wide, 0.02 inside
      ' the cell sides.
      If UserJumpers.ToLower = String.Format("RadioButton_{0}_0", dec.ValueID).ToLower Then
        JumperAreaHeight = 2
        JumperUnuseHeight = 0
      End If
      ' The band is always laid out downward from Top, whatever the Orientation, and sent to the
      ' back so it sits behind the cell outlines drawn next.
      shp = shpParent.DrawRectangle(Left + 0.02, Top - (0.1 * JumperAreaHeight - 0.02), Left + 0.1 - 0.02, Top - 0.1 * JumperUnuseHeight - 0.02)
      shp.Cells("FillForegnd").Formula = "19"
      shp.SendToBack()
      ' Each pass draws a 0.1 cell and a 0.02 square at its center, then steps right for Landscape
      ' or down for Portrait; any other orientation leaves all three cells on the same spot.
      For i As Int32 = 1 To 3
        shpParent.DrawRectangle(Left, Top - 0.1, Left + 0.1, Top)
        shpParent.DrawRectangle(Left + 0.04, Top - 0.1 + 0.04, Left + 0.1 - 0.04, Top - 0.04)
        Select Case dec.Orientation
          Case DsUcDecorationOrientation.Landscape
            Left = Left + 0.1
          Case DsUcDecorationOrientation.Portrait
            Top = Top - 0.1
        End Select
      Next

      ' TextA is centered on the first cell's middle (Top - 0.05), TextB on the third cell's
      ' middle (Top - 0.25), and Text sits at the middle cell's height starting 0.1 to the right,
      ' which matches the Portrait layout.
      Dim dl As New DecorationLabel
      dl.DrawLabel(shpParent, dec.TextA, 4, dec.Left, dec.Top - 0.05, DecorationLabel.LabelHorizontalAlignment.Center)
      dl.DrawLabel(shpParent, dec.TextB, 4, dec.Left, dec.Top - 0.25, DecorationLabel.LabelHorizontalAlignment.Center)
      dl.DrawLabel(shpParent, dec.Text, 6, dec.Left + 0.1, dec.Top - 0.15, DecorationLabel.LabelHorizontalAlignment.Left)
    End Sub
  End Class

  ''' <summary>
  ''' A row or column of two-cell switches, each with one cell filled according to one bit of an
  ''' integer read from a user cell of the parent shape.
  ''' </summary>
  Public Class DecorationAddressDipSwitch
    Inherits DecorationBase

    Private mvarValueID As String
    Private mvarValueSection As String
    Private mvarOrientation As DsUcDecorationOrientation
    Private mvarTop As Double
    Private mvarLeft As Double
    Private mvarNumberOfSwitches As Int32
    Private mvarTopLefSwitchNumber As Int32
    ''' <summary>
    ''' Chooses which character of the binary string fills the left cell: B makes '1' do so, any
    ''' other side makes '0' do so.
    ''' </summary>
    Private mvarDipSwitchOnSide As DsUcDecorationAB

    Public ReadOnly Property ValueID() As String
      Get
        Return mvarValueID
      End Get
    End Property

    Public ReadOnly Property Orientation() As DsUcDecorationOrientation
      Get
        Return mvarOrientation
      End Get
    End Property

    Public ReadOnly Property Top() As Double
      Get
        Return mvarTop
      End Get
    End Property

    Public ReadOnly Property Left() As Double
      Get
        Return mvarLeft
      End Get
    End Property

    Public ReadOnly Property NumberOfSwitches() As Int32
      Get
        Return mvarNumberOfSwitches
      End Get
    End Property

    Public ReadOnly Property TopLefSwitchNumber() As Int32
      Get
        Return mvarTopLefSwitchNumber
      End Get
    End Property

    Public ReadOnly Property ValueSection() As String
      Get
        Return mvarValueSection
      End Get
    End Property

    Public ReadOnly Property DipSwitchOnSide() As DsUcDecorationAB
      Get
        Return mvarDipSwitchOnSide
      End Get
    End Property

    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarValueID = Xml.SwXml.GetAttributeString(xmlDecoration, "ValueID", "")
      mvarValueSection = Xml.SwXml.GetAttributeString(xmlDecoration, "ValueSection", "")
      mvarOrientation = Xml.SwXml.GetAttributeEnum(Of DsUcDecorationOrientation)(xmlDecoration, "Orientation", DsUcDecorationOrientation.UnKnown)
      mvarTop = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Top", 0)
      mvarLeft = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Left", 0)
      mvarNumberOfSwitches = Xml.SwXml.GetAttributeInteger(xmlDecoration, "NumberOfSwitches", 0)
      mvarTopLefSwitchNumber = Xml.SwXml.GetAttributeInteger(xmlDecoration, "TopLeftSwitchNumber", 0)
      mvarDipSwitchOnSide = Xml.SwXml.GetAttributeEnum(Of DsUcDecorationAB)(xmlDecoration, "DipSwitchOnSide", DsUcDecorationAB.Unknown)
    End Sub

    ''' <summary>
    ''' Reads User.{ValueID}_{ValueSection} from the parent as an integer, turns it into 8 binary
    ''' digits and draws one switch per position. Both cells of a switch are outlined first, then
    ''' the cell chosen by the bit is drawn again and filled so it lies over the outline.
    ''' </summary>
    Public Sub DrawDipSwitch(shpParent As Visio.Shape, dec As DsUcDrawDecorations.DecorationAddressDipSwitch)
      Dim dl As New DecorationLabel
      Dim DipSwitchON As Int32
      Dim DipSwitchOnChar As String

      Dim Top As Double = dec.Top
      Dim Left As Double = dec.Left

      DipSwitchON = SwVisioShape.GetCellIntegerValue(shpParent, String.Format("User.{0}_{1}", dec.ValueID, dec.ValueSection))
      ' The width is fixed at 8, so only the low 8 bits are shown: a value of 300 becomes
      ' '00101100'.
      DipSwitchOnChar = ConvertToBinary(DipSwitchON, 8)
      Dim shpON As Visio.Shape = Nothing
      Dim ONchar As String = "0"
      ' A value of 5 with side B fills the left cell for switches 1 and 3 and the right cell for
      ' all others; with side A the same value fills the left cell for every switch except 1 and
      ' 3.
      If (dec.DipSwitchOnSide = DsUcDecorationAB.B) Then ONchar = "1"


      For pos As Integer = 1 To dec.NumberOfSwitches
        shpParent.DrawRectangle(Left, Top - 0.1, Left + 0.1, Top)
        shpParent.DrawRectangle(Left + 0.1, Top - 0.1, Left + 0.2, Top)
        ' The string is read from its right end: switch pos takes the character at
        ' 8 - pos. With a value of 5 ("00000101"), switch 1 reads index 7, which is '1'.
        ' NumberOfSwitches must stay between 0 and 8, because the string always has 8
        ' characters and a larger count gives a negative index.
        If DipSwitchOnChar.Substring(DipSwitchOnChar.Length - pos, 1) = ONchar Then
          shpON = shpParent.DrawRectangle(Left, Top - 0.1, Left + 0.1, Top)
        Else
          shpON = shpParent.DrawRectangle(Left + 0.1, Top - 0.1, Left + 0.2, Top)
        End If
        shpON.Cells("FillForegnd").Formula = "2"
        ' Landscape steps 0.2 to the right with no numbering; Portrait numbers each switch, marks
        ' the first as LSB and the last as MSB to the right of the pair, and steps 0.1 down.
        Select Case dec.Orientation
          Case DsUcDecorationOrientation.Landscape
            Left = Left + 0.2
          Case DsUcDecorationOrientation.Portrait

            dl.DrawLabel(shpParent, pos.ToString, 6, Left, Top - 0.05, DecorationLabel.LabelHorizontalAlignment.Center)
            ' Case order matters: with a single switch, pos 1 matches the first case, so it gets
            ' LSB and no MSB label.
            Select Case pos
              Case Is = 1
                dl.DrawLabel(shpParent, "LSB", 4, Left + 0.1 + 0.1, Top - 0.1 + 0.05, DecorationLabel.LabelHorizontalAlignment.Center)
              Case Is = dec.NumberOfSwitches
                dl.DrawLabel(shpParent, "MSB", 4, Left + 0.1 + 0.1, Top - 0.1 + 0.05, DecorationLabel.LabelHorizontalAlignment.Center)
            End Select
            Top = Top - 0.1
        End Select
      Next
      ' The Off and On headings are drawn only for Portrait, at the starting Top above the left
      ' and right columns.
      Select Case dec.Orientation
        Case DsUcDecorationOrientation.Landscape
        Case DsUcDecorationOrientation.Portrait
          dl.DrawLabel(shpParent, "Off", 6, dec.Left, dec.Top, DecorationLabel.LabelHorizontalAlignment.Center)
          dl.DrawLabel(shpParent, "On", 6, dec.Left + 0.1, dec.Top, DecorationLabel.LabelHorizontalAlignment.Center)
      End Select
    End Sub

    ''' <summary>
    ''' Convert.ToString with base 2 gives the shortest binary form for non-negative values and 32
    ''' two's-complement digits for negative ones. A positive digits count trims from the left or
    ''' pads to that length; zero or the default -1 returns the string unchanged. 5 with 8 digits
    ''' gives '00000101'.
    ''' </summary>
    Private Shared Function ConvertToBinary(value As Int32, Optional digits As Short = -1) As String
      Dim result As String = System.Convert.ToString(value, 2)
      If digits > 0 Then
        'If the result exceeds the number of digits specified prune off
        'from the left hand most digits
        If digits < result.Length Then
          result = result.Substring(result.Length - digits)
          'If the result is less than the number of digits specified
          'add zeros the the left.
        ElseIf digits > result.Length Then
          ' A negative value already has 32 digits, so the '1' padding is reached only when digits
          ' is above 32.
          If value >= 0 Then
            result = result.PadLeft(digits, "0"c)
          Else
            result = result.PadLeft(digits, "1"c)
          End If
        End If
      End If
      Return result
    End Function
  End Class

  ''' <summary>
  ''' One switch per point of a named input tab page, each a dropped Jumper master whose shown side
  ''' follows a formula tied to a user cell of the parent shape.
  ''' </summary>
  Public Class DecorationByPointDipSwitch
    Inherits DecorationBase

    Private mvarValueID As String
    Private mvarTop As Double
    Private mvarLeft As Double
    Private mvarOrientation As DsUcDecorationOrientation
    Private mvarTabPageName As String
    Private mvarText As String
    Private mvarTextSwitchA As String
    Private mvarTextSwitchB As String
    ''' <summary>
    ''' The Points attribute split at ';'. A missing attribute gives a one-element array holding an
    ''' empty string, which DrawDipSwitch treats as no filter.
    ''' </summary>
    Private mvarPoints As String() = Nothing
    Private mvarOnSide As DsUcDecorationAB

    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarValueID = Xml.SwXml.GetAttributeString(xmlDecoration, "ValueID", "")
      mvarTop = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Top", 0)
      mvarLeft = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Left", 0)
      mvarOrientation = Xml.SwXml.GetAttributeEnum(Of DsUcDecorationOrientation)(xmlDecoration, "Orientation", DsUcDecorationOrientation.UnKnown)
      mvarTabPageName = Xml.SwXml.GetAttributeString(xmlDecoration, "TabPageName", "")
      mvarText = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "")
      mvarTextSwitchA = Xml.SwXml.GetAttributeString(xmlDecoration, "TextSwitchA", "")
      mvarTextSwitchB = Xml.SwXml.GetAttributeString(xmlDecoration, "TextSwitchB", "")
      mvarPoints = Xml.SwXml.GetAttributeString(xmlDecoration, "Points", "").Split(";")
      mvarOnSide = Xml.SwXml.GetAttributeEnum(Of DsUcDecorationAB)(xmlDecoration, "OnSide", DsUcDecorationAB.Unknown)
    End Sub

    ''' <summary>
    ''' Finds the tab page named by TabPageName and, in its columns, the column named by ValueID to
    ''' learn whether it is a dip switch or a jumper column. DirectCast throws if the tab page found
    ''' is not an input tab page.
    ''' </summary>
    Public Sub DrawDipSwitch(ByVal shpParent As Visio.Shape, CTLR As DsUcController)
      ' Y1 holds the left edge and is passed in the X1 position of DrawVerticalDipSwitch; Y11
      ' starts 0.07 below Top and is the y of the first switch. The y values are passed ByRef and
      ' come back 0.1 lower after each drawn point, so switches stack downward in tab page order.
      Dim Y1 As Double = mvarLeft
      Dim Y11 As Double = mvarTop - 0.07
      Dim X11 As Double = mvarLeft + 0.1
      Dim Y2 As Double = mvarTop

      Dim IOIPTP As DsUcIOInputTabPage = DirectCast(CTLR.TabPages.Item(mvarTabPageName, CTLR.TabPages), DsUcIOInputTabPage)
      Dim CTCs As DsUcTabPageColumnList = IOIPTP.ControllerTabPageColumns
      Dim controlType As DsUcColumnControlTypes = CTCs.Item(mvarValueID, CTCs).ControlType
      Dim Terms As DsUcTerminalList = CTLR.Terminals

      Dim dl As New DecorationLabel
      ' The title is shifted left by half of 0.027674 per character, so a 10-character text starts
      ' 0.138 left of Left, and sits 0.1 above Top. TextSwitchA fills the 0.2 just left of Left
      ' and TextSwitchB starts at Left + 0.1.
      dl.DrawLabel(shpParent, mvarText, 4, mvarLeft - ((0.027674 * mvarText.Length) / 2), mvarTop + 0.1, DecorationLabel.LabelHorizontalAlignment.Center)
      dl.DrawLabel(shpParent, mvarTextSwitchA, 4, Y1 - 0.2, mvarTop + 0.02, Y1, mvarTop + 0.02, DecorationLabel.LabelHorizontalAlignment.Left)
      dl.DrawLabel(shpParent, mvarTextSwitchB, 4, X11, mvarTop + 0.02, DecorationLabel.LabelHorizontalAlignment.Left)

      Dim strs As New List(Of String)(mvarPoints)
      For Each pnt As DsUcPoint In IOIPTP.ControllerTabPagePoints
        ' The filter applies whenever Points names at least one entry. An empty attribute
        ' splits into one empty string, and then every point on the tab page is drawn.
        If (strs.Count > 1 OrElse strs(0) <> String.Empty) AndAlso Not strs.Contains(pnt.PointID) Then Continue For
        ' The point's terminal ID selects the terminal whose TerminalText becomes the switch
        ' label.
        Dim term As DsUcTerminal = DirectCast(Terms.Item(pnt.PointTerminalID, CTLR.Terminals), DsUcTerminal)
        ' Only Portrait draws. Landscape skips every point, and UnKnown leaves the method at the
        ' first point that passes the filter.
        Select Case mvarOrientation
          Case DsUcDecorationOrientation.Landscape
            'do nothing
          Case DsUcDecorationOrientation.Portrait
            DrawVerticalDipSwitch(mvarOnSide, shpParent, pnt.PointID, controlType, term.TerminalText, Y1, Y11, X11, Y2)
          Case DsUcDecorationOrientation.UnKnown
            Exit Sub
        End Select
      Next

    End Sub

    ''' <summary>
    ''' Drops the stencil's Jumper master onto the shared parent shape at (X1, Y1), names it after
    ''' the point and shows the terminal label. Its User.ASideShow cell gets a formula that refers
    ''' to the parent's User.{ValueID}_{PointID} cell through the parent's NameID, so the shown side
    ''' follows that cell. Y1 and Y2 come back 0.1 lower; X1 and X2 are unchanged.
    ''' </summary>
    Private Sub DrawVerticalDipSwitch(ByVal OnSide As DsUcDecorationAB, ByVal ContainingShape As Microsoft.Office.Interop.Visio.Shape,
                                      ByVal PointID As String, controlType As DsUcColumnControlTypes, ByVal Label As String,
                                      ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double)
      Dim M As Microsoft.Office.Interop.Visio.Master = Stencil.Masters.Item("Jumper")
      Dim shp As Microsoft.Office.Interop.Visio.Shape = mvarParentShape.Drop(M, X1, Y1)
      shp.Name = String.Format("Dyn_Jump_{0}", PointID)
      shp.Text = Label

      'Set color rules
      Dim tmpFormula As String = Nothing
      Select Case controlType
        Case DsUcColumnControlTypes.ByPointDipSwitch
          ' For a dip switch column, side A uses the cell value as the result and side B inverts
          ' it, so any value above 0 gives FALSE.
          Select Case OnSide
            Case DsUcDecorationAB.A
              tmpFormula = String.Format("{0}!User.{1}_{2}", mvarParentShape.NameID, mvarValueID, PointID)
            Case DsUcDecorationAB.B
              tmpFormula = String.Format("IF({0}!User.{1}_{2}>0,FALSE,TRUE)", mvarParentShape.NameID, mvarValueID, PointID)
          End Select
        Case DsUcColumnControlTypes.Jumper
          ' For a jumper column the cell text is compared with TextSwitchA, stored on the dropped
          ' shape as User.CompareText, in both branches: side A gives FALSE on a match and side B
          ' gives TRUE. Any other control type or side leaves tmpFormula as Nothing.
          Select Case OnSide
            Case DsUcDecorationAB.A
              SwVisioShape.SetCellStringValue(shp, "User.CompareText", mvarTextSwitchA)
              tmpFormula = String.Format("IF(STRSAME({0}!User.{1}_{2},User.CompareText),FALSE,TRUE)", mvarParentShape.NameID, mvarValueID, PointID)
            Case DsUcDecorationAB.B
              SwVisioShape.SetCellStringValue(shp, "User.CompareText", mvarTextSwitchA)
              tmpFormula = String.Format("IF(STRSAME({0}!User.{1}_{2},User.CompareText),TRUE,FALSE)", mvarParentShape.NameID, mvarValueID, PointID)
          End Select
      End Select
      SwVisioShape.SetCellFormula(shp, "User.ASideShow", tmpFormula)
      Y1 = Y1 - 0.1
      Y2 = Y2 - 0.1
    End Sub
  End Class

  ''' <summary>
  ''' Text box helper used by most decorations. Each DrawLabel overload overwrites every field
  ''' CreateLabel reads, so one instance can draw many labels in turn, as callers do with their
  ''' single dl.
  ''' </summary>
  Public Class DecorationLabel
    Inherits DecorationBase

    Private mvarText As String
    Private mvarFontSize As Int32
    Private mvarX1 As Double
    Private mvarY1 As Double
    Private mvarX2 As Double
    Private mvarY2 As Double
    Private mvarContainingShape As Microsoft.Office.Interop.Visio.Shape
    Private mvarHorizontalAlignment As LabelHorizontalAlignment
    Private mvarBorderOn As Boolean
    Private mvarRotateText90 As Boolean

    ''' <summary>
    ''' Text starts empty so that the first DrawLabel overload can take its length even before
    ''' LoadFromXml has run.
    ''' </summary>
    Sub New()
      MyBase.New()
      mvarText = String.Empty
      mvarBorderOn = False
      mvarRotateText90 = False
    End Sub

    Public Property Text() As String
      Get
        Return mvarText
      End Get
      Set(ByVal value As String)
        mvarText = value
      End Set
    End Property

    Public Property FontSize() As Int32
      Get
        Return mvarFontSize
      End Get
      Set(ByVal value As Int32)
        mvarFontSize = value
      End Set
    End Property

    Public Property X1() As Double
      Get
        Return mvarX1
      End Get
      Set(ByVal value As Double)
        mvarX1 = value
      End Set
    End Property

    Public Property Y1() As Double
      Get
        Return mvarY1
      End Get
      Set(ByVal value As Double)
        mvarY1 = value
      End Set
    End Property

    Public Property ContainingShape() As Microsoft.Office.Interop.Visio.Shape
      Get
        Return mvarContainingShape
      End Get
      Set(ByVal value As Microsoft.Office.Interop.Visio.Shape)
        mvarContainingShape = value
      End Set
    End Property

    ''' <summary>
    ''' Only the text, font size and starting point are loaded; X2 and Y2 are worked out by the
    ''' first DrawLabel overload.
    ''' </summary>
    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarText = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "")
      mvarFontSize = Xml.SwXml.GetAttributeInteger(xmlDecoration, "Font-Size", 0)
      mvarX1 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X", 0)
      mvarY1 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y", 0)
    End Sub

    ''' <summary>
    ''' Draws from the stored Text, FontSize, X1 and Y1. The box is 0.013837 wide per character for
    ''' each point of font size above 1, and Y2 is set equal to Y1.
    ''' </summary>
    Public Function DrawLabel(ByRef ContainingShape As Microsoft.Office.Interop.Visio.Shape,
       Optional ByVal HorizontalAlignment As LabelHorizontalAlignment = LabelHorizontalAlignment.Center,
       Optional ByVal BorderOn As Boolean = False,
       Optional ByVal RotateText90 As Boolean = False) As Microsoft.Office.Interop.Visio.Shape

      mvarContainingShape = ContainingShape
      mvarHorizontalAlignment = HorizontalAlignment
      mvarBorderOn = BorderOn
      mvarRotateText90 = RotateText90

      'Set X2
      mvarX2 = (0.013837 * (mvarFontSize - 1) * mvarText.Length) + X1
      'Set Y2
      mvarY2 = mvarY1
      Return CreateLabel()
    End Function

    ''' <summary>
    ''' Width is estimated as in the first overload: 'LSB' at size 4 gives 0.013837 * 3 * 3, about
    ''' 0.1245, from X1. A font size of 1 gives a zero-width box, and a size below 1 puts X2 left of
    ''' X1.
    ''' </summary>
    Public Function DrawLabel(ByRef ContainingShape As Microsoft.Office.Interop.Visio.Shape, ByVal Text As String, ByVal FontSize As Int32,
       ByVal X1 As Double, ByVal Y1 As Double,
       Optional ByVal HorizontalAlignment As LabelHorizontalAlignment = LabelHorizontalAlignment.Center,
       Optional ByVal BorderOn As Boolean = False,
       Optional ByVal RotateText90 As Boolean = False) As Microsoft.Office.Interop.Visio.Shape

      mvarContainingShape = ContainingShape
      mvarText = Text
      mvarFontSize = FontSize
      mvarHorizontalAlignment = HorizontalAlignment
      mvarBorderOn = BorderOn
      mvarRotateText90 = RotateText90

      mvarX1 = X1
      'Set X2
      mvarX2 = (0.013837 * (mvarFontSize - 1) * mvarText.Length) + X1
      'Set Y1
      mvarY1 = Y1
      'Set Y2
      mvarY2 = Y1

      Return CreateLabel()
    End Function

    ''' <summary>
    ''' Takes the box corners as given, so the caller sets the width and can center text across a
    ''' known span, as the connector labels do.
    ''' </summary>
    Public Function DrawLabel(ByRef ContainingShape As Microsoft.Office.Interop.Visio.Shape, ByVal Text As String, ByVal FontSize As Int32,
       ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double,
       Optional ByVal HorizontalAlignment As LabelHorizontalAlignment = LabelHorizontalAlignment.Center,
       Optional ByVal BorderOn As Boolean = False,
       Optional ByVal RotateText90 As Boolean = False) As Microsoft.Office.Interop.Visio.Shape

      mvarContainingShape = ContainingShape
      mvarText = Text
      mvarFontSize = FontSize
      mvarHorizontalAlignment = HorizontalAlignment
      mvarBorderOn = BorderOn
      mvarRotateText90 = RotateText90

      mvarX1 = X1
      mvarX2 = X2
      mvarY1 = Y1
      mvarY2 = Y2

      Return CreateLabel()
    End Function

    ''' <summary>
    ''' Draws the rectangle and sets its text. Unless BorderOn, two cells are written as 0; the text
    ''' margins are set to 0 pt, the text block width and pin follow the shape width, and alignment
    ''' and font size come from the fields.
    ''' </summary>
    Private Function CreateLabel() As Microsoft.Office.Interop.Visio.Shape
      Dim shp As Microsoft.Office.Interop.Visio.Shape = mvarContainingShape.DrawRectangle(mvarX1, mvarY1, mvarX2, mvarY2)
      shp.Text = mvarText
      If Not mvarBorderOn Then
        shp.CellsSRC(1, 2, 2).FormulaU = "0"
        shp.CellsSRC(1, 3, 2).FormulaU = "0"
      End If
      shp.CellsSRC(1, 11, 0).FormulaU = "0 pt"
      shp.CellsSRC(1, 11, 1).FormulaU = "0 pt"

      'Horizontal
      shp.CellsSRC(1, 12, 2).FormulaU = "Width" 'width
      shp.CellsSRC(1, 12, 0).FormulaU = "Width*0.5" 'pin

      '0 = Left, 1 = Center, 2 = Right
      shp.CellsSRC(4, 0, 6).FormulaU = CInt(mvarHorizontalAlignment).ToString
      ' The stored font size goes to the shape's characters after the text is set, so it applies
      ' to the whole text.
      shp.Characters.CharProps(7) = mvarFontSize

      'Vertical
      If mvarRotateText90 Then
        shp.CellsSRC(1, 12, 0).FormulaU = (Math.Abs(mvarX2 - mvarX1) * 0.5).ToString
        shp.CellsSRC(1, 12, 1).FormulaU = (Math.Abs(mvarX2 - mvarX1) * 0.5).ToString
        shp.CellsSRC(1, 12, 2).FormulaU = Math.Abs(mvarY2 - mvarY1).ToString
        shp.CellsSRC(1, 12, 3).FormulaU = Math.Abs(mvarX2 - mvarX1).ToString
        shp.CellsSRC(1, 12, 4).FormulaU = "TxtHeight*0.5"
        shp.CellsSRC(1, 12, 5).FormulaU = "0.05"
        shp.CellsSRC(1, 12, 6).FormulaU = "90 deg"
      End If

      Return shp
    End Function

    ''' <summary>
    ''' CreateLabel writes these integer values straight into the alignment cell, so they must stay
    ''' 0, 1 and 2 in this order.
    ''' </summary>
    Public Enum LabelHorizontalAlignment As Integer
      Left = 0
      Center = 1
      Right = 2
    End Enum
  End Class

  ''' <summary>
  ''' Straight line between two points; DrawDecorations draws it from X1, Y1, X2 and Y2 itself.
  ''' </summary>
  Public Class DecorationLine
    Inherits DecorationBase

    Private mvarX1 As Double
    Private mvarY1 As Double
    Private mvarX2 As Double
    Private mvarY2 As Double

    ''' <summary>
    ''' Each missing coordinate reads as 0, so an element with none of them gives a zero-length line
    ''' at the origin.
    ''' </summary>
    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarX1 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X1", 0)
      mvarY1 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y1", 0)
      mvarX2 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X2", 0)
      mvarY2 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y2", 0)
    End Sub

    Public Property X1() As Double
      Get
        Return mvarX1
      End Get
      Set(ByVal value As Double)
        mvarX1 = value
      End Set
    End Property

    Public Property Y1() As Double
      Get
        Return mvarY1
      End Get
      Set(ByVal value As Double)
        mvarY1 = value
      End Set
    End Property

    Public Property X2() As Double
      Get
        Return mvarX2
      End Get
      Set(ByVal value As Double)
        mvarX2 = value
      End Set
    End Property

    Public Property Y2() As Double
      Get
        Return mvarY2
      End Get
      Set(ByVal value As Double)
        mvarY2 = value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Small socket outline with a label, placed from its top-left corner.
  ''' </summary>
  Public Class DecorationRJ11
    Inherits DecorationBase

    Private mvarTop As Double
    Private mvarLeft As Double
    Private mvarText As String = String.Empty

    Public Property Text() As String
      Get
        Return mvarText
      End Get
      Set(ByVal value As String)
        mvarText = value
      End Set
    End Property

    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarTop = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Top", 0)
      mvarLeft = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Left", 0)
      mvarText = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "RS11")
    End Sub

    ''' <summary>
    ''' Outlines a socket 0.2 wide and 0.175 tall whose bottom edge steps down 0.025 between Left +
    ''' 0.065 and Left + 0.135. The label spans the same 0.2 width below it, from Top - 0.25 to Top
    ''' - 0.26, at size 3.
    ''' </summary>
    Public Sub DrawRJ11(ByVal ContainingShape As Microsoft.Office.Interop.Visio.Shape)
      ContainingShape.DrawLine(mvarLeft, mvarTop - 0.175, mvarLeft, mvarTop)
      ContainingShape.DrawLine(mvarLeft, mvarTop, mvarLeft + 0.2, mvarTop)
      ContainingShape.DrawLine(mvarLeft + 0.2, mvarTop, mvarLeft + 0.2, mvarTop - 0.175)
      ContainingShape.DrawLine(mvarLeft, mvarTop - 0.175, mvarLeft + 0.065, mvarTop - 0.175)
      ContainingShape.DrawLine(mvarLeft + 0.065, mvarTop - 0.175, mvarLeft + 0.065, mvarTop - 0.2)
      ContainingShape.DrawLine(mvarLeft + 0.065, mvarTop - 0.2, mvarLeft + 0.135, mvarTop - 0.2)
      ContainingShape.DrawLine(mvarLeft + 0.135, mvarTop - 0.175, mvarLeft + 0.135, mvarTop - 0.2)
      ContainingShape.DrawLine(mvarLeft + 0.135, mvarTop - 0.175, mvarLeft + 0.2, mvarTop - 0.175)
      Dim dl As New DecorationLabel
      dl.DrawLabel(ContainingShape, mvarText, 3, mvarLeft, mvarTop - 0.25, mvarLeft + 0.2, mvarTop - 0.26)
    End Sub
  End Class

  ''' <summary>
  ''' Serial connector drawn as a grouped shape with 9 or 25 pin marks and a label below.
  ''' </summary>
  Public Class DecorationRS232_9Pins
    Inherits DecorationBase

    Private mvarTop As Double
    Private mvarContainingShape As Microsoft.Office.Interop.Visio.Shape
    Private mvarLeft As Double
    Private mvarText As String = String.Empty

    Public ReadOnly Property Top() As Double
      Get
        Return mvarTop
      End Get
    End Property

    Public ReadOnly Property Left() As Double
      Get
        Return mvarLeft
      End Get
    End Property

    Public Property Text() As String
      Get
        Return mvarText
      End Get
      Set(ByVal value As String)
        mvarText = value
      End Set
    End Property

    ''' <summary>
    ''' Pin count from the Pins attribute, default 9; any value other than 25 draws the 9-pin form.
    ''' </summary>
    Private Property mvarPins As Int32

    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarTop = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Top", 0)
      mvarLeft = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Left", 0)
      mvarText = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "Comm Port")
      mvarPins = Xml.SwXml.GetAttributeInteger(xmlDecoration, "Pins", 9)
      Rotate90 = Xml.SwXml.GetAttributeBoolean(xmlDecoration, "Rotate90", False)
    End Sub

    ''' <summary>
    ''' Stores the container for the private draw methods, then picks the 25-pin form only for
    ''' exactly 25.
    ''' </summary>
    Public Sub DrawRS232_9Pins(ContainingShape As Visio.Shape)
      mvarContainingShape = ContainingShape
      Select Case mvarPins
        Case Is = 9
          DrawRS232_9Pins()
        Case Is = 25
          DrawRS232_25Pins()
        Case Else
          DrawRS232_9Pins()
      End Select
    End Sub

    ''' <summary>
    ''' The 0.2 by 0.4 rectangle is grouped, and the lines and circles that follow use small
    ''' coordinates relative to it, from 0.03 to 0.16 across and 0.04 to 0.36 up.
    ''' </summary>
    Private Sub DrawRS232_9Pins()
      Dim shp As Visio.Shape = mvarContainingShape.DrawRectangle(mvarLeft, mvarTop - 0.4, mvarLeft + 0.2, mvarTop)
      shp.Group()
      ' Two larger circles with radius argument 0.02 sit on the center line x 0.1, at y 0.36 (0.04
      ' * 9) and 0.04.
      SwVisioShape.CreateGeometrySectionWithCircle(shp, 0.1, 0.04 * 9, 0.02)
      SwVisioShape.CreateGeometrySectionWithCircle(shp, 0.1, 0.04, 0.02)
      ' These four lines outline the pin field: a left edge at x 0.03 from y 0.1 to 0.3 and a
      ' right edge at x 0.16 from 0.07 to 0.33.
      shp.DrawLine(0.03, 0.03 * 10, 0.03 + 0.13, 0.03 * 11)
      shp.DrawLine(0.03 + 0.13, 0.07, 0.03 + 0.13, 0.03 * 11)
      shp.DrawLine(0.03, 0.1, 0.03 + 0.13, 0.07)
      shp.DrawLine(0.03, 0.1, 0.03, 0.03 * 10)
      Dim px As Double = 0.12
      Dim py As Double = 0.1
      ' Pins step 0.025 up from y 0.1 and stop once y passes 0.3, alternating between x 0.12 and
      ' 0.07 so they form two staggered rows.
      Do
        SwVisioShape.CreateGeometrySectionWithCircle(shp, px, py, 0.005)
        If px = 0.12 Then
          px = 0.035 * 2
        Else
          px = 0.12
        End If
        py += 0.025
      Loop Until py > 0.3
      shp.BringToFront()
      Dim dlX1 As Double = mvarLeft
      Dim dlX2 As Double = dlX1 + 0.2
      Dim dlY As Double = mvarTop - 0.5
      ' Rotation turns the connector and widens the label to 1.8 centered on Left + 0.0625; with
      ' Left = 1 it runs from 0.1625 to 1.9625. The label stays 0.5 below Top either way.
      If Rotate90 Then
        shp.Rotate90()
        dlX1 = mvarLeft + 0.0625 - 0.9
        dlX2 = dlX1 + 1.8
      End If
      Dim dl As New DecorationLabel
      dl.DrawLabel(mvarContainingShape, mvarText, 3, dlX1, dlY, dlX2, dlY)
    End Sub

    ''' <summary>
    ''' Same layout stretched for 25 pins: the box is 0.82 tall, the large circles sit at 0.04 and
    ''' 0.78, and the pin field edges reach 0.72 and 0.75.
    ''' </summary>
    Private Sub DrawRS232_25Pins()
      Dim shp As Visio.Shape = mvarContainingShape.DrawRectangle(mvarLeft, mvarTop - (0.02 * 41), mvarLeft + 0.2, mvarTop)
      shp.Group()
      SwVisioShape.CreateGeometrySectionWithCircle(shp, 0.1, 0.02 * 39, 0.02)
      SwVisioShape.CreateGeometrySectionWithCircle(shp, 0.1, 0.04, 0.02)
      shp.DrawLine(0.03, 0.03 * 24, 0.03 + 0.13, 0.03 * 25)
      shp.DrawLine(0.03 + 0.13, 0.07, 0.03 + 0.13, 0.03 * 25)
      shp.DrawLine(0.03, 0.1, 0.03 + 0.13, 0.07)
      shp.DrawLine(0.03, 0.1, 0.03, 0.03 * 24)
      Dim px As Double = 0.12
      Dim py As Double = 0.1
      ' This loop counts pins instead of testing y, so with 25 pins the last one sits at y 0.1 +
      ' 24 * 0.025 = 0.7.
      For i As Integer = 1 To mvarPins
        SwVisioShape.CreateGeometrySectionWithCircle(shp, px, py, 0.005)
        If px = 0.12 Then
          px = 0.035 * 2
        Else
          px = 0.12
        End If
        py += 0.025
      Next
      shp.BringToFront()

      Dim dlX1 As Double = mvarLeft
      Dim dlX2 As Double = dlX1 + 0.2
      Dim dlY As Double = mvarTop - 0.5
      If Rotate90 Then
        shp.Rotate90()
        dlX1 = mvarLeft + 0.0625 - 0.9
        dlX2 = dlX1 + 1.8
      End If
      Dim dl As New DecorationLabel
      dl.DrawLabel(mvarContainingShape, mvarText, 3, dlX1, dlY, dlX2, dlY)
    End Sub
  End Class

  ''' <summary>
  ''' Service connector drawn as a grouped shape with a notched body, four pin marks and a label
  ''' below.
  ''' </summary>
  Public Class DecorationRS485Pins
    Inherits DecorationBase

    Private mvarTop As Double
    Private mvarLeft As Double
    Private mvarText As String = String.Empty

    Public ReadOnly Property Top() As Double
      Get
        Return mvarTop
      End Get
    End Property

    Public ReadOnly Property Left() As Double
      Get
        Return mvarLeft
      End Get
    End Property

    Public Property Text() As String
      Get
        Return mvarText
      End Get
      Set(ByVal value As String)
        mvarText = value
      End Set
    End Property

    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarTop = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Top", 0)
      mvarLeft = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Left", 0)
      mvarText = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "Service Port")
      Rotate90 = Xml.SwXml.GetAttributeBoolean(xmlDecoration, "Rotate90", False)
    End Sub

    ''' <summary>
    ''' Draws a 0.125 by 0.2 rectangle with its own outline hidden, then adds lines relative to it:
    ''' a body from x 0.025 to 0.125 with a notch out to x 0 between y 0.05 and 0.15, and an inner
    ''' rectangle from 0.038 to 0.11 across and 0.02 to 0.18 up.
    ''' </summary>
    Public Sub DrawRS485Pins(ByVal ContainingShape As Microsoft.Office.Interop.Visio.Shape)
      Dim shp As Microsoft.Office.Interop.Visio.Shape = ContainingShape.DrawRectangle(mvarLeft, mvarTop - 0.2, mvarLeft + 0.125, mvarTop)
      SwVisioShape.SetCellBooleanValue(shp, "Geometry1.NoLine", True)
      shp.Group()
      shp.DrawLine(0.125, 0, 0.125, 0.2)
      shp.DrawLine(0.025, 0.2, 0.125, 0.2)
      shp.DrawLine(0.025, 0, 0.125, 0)
      shp.DrawLine(0.025, 0, 0.025, 0.05)
      shp.DrawLine(0.025, 0.15, 0.025, 0.2)
      shp.DrawLine(0, 0.15, 0.025, 0.15)
      shp.DrawLine(0, 0.05, 0.025, 0.05)
      shp.DrawLine(0, 0.05, 0, 0.15)
      shp.DrawLine(0.038, 0.18, 0.11, 0.18)
      shp.DrawLine(0.11, 0.02, 0.11, 0.18)
      shp.DrawLine(0.038, 0.02, 0.11, 0.02)
      shp.DrawLine(0.038, 0.02, 0.038, 0.18)

      Dim py As Double = 0.038
      ' Marks start at y 0.038 and step 0.04; 0.038, 0.078, 0.118 and 0.158 are drawn, each 0.015
      ' long on x 0.075, and the loop ends when y reaches 0.198.
      Do
        shp.DrawLine(0.075, py, 0.075, py + 0.015)
        py += 0.04
      Loop Until py > 0.19
      shp.BringToFront()
      Dim dlX1 As Double = mvarLeft
      Dim dlX2 As Double = dlX1 + 0.15
      Dim dlY As Double = mvarTop - 0.26

      ' Rotation uses the same 1.8-wide label span as the serial connector; otherwise the label is
      ' 0.15 wide and 0.26 below Top.
      If Rotate90 Then
        shp.Rotate90()
        dlX1 = mvarLeft + 0.0625 - 0.9
        dlX2 = dlX1 + 1.8
      End If
      Dim dl As New DecorationLabel
      dl.DrawLabel(ContainingShape, mvarText, 3, dlX1, dlY, dlX2, dlY)
    End Sub
  End Class

  ''' <summary>
  ''' Terminal block with a given number of screws, each 0.1 tall, drawn as one shape named after
  ''' DecorationID.
  ''' </summary>
  Public Class DecorationRS485Screws
    Inherits DecorationBase

    Private mvarTop As Double
    Private mvarLeft As Double
    Private mvarText As String = String.Empty
    Private mvarScrews As Int32

    Public ReadOnly Property Top() As Double
      Get
        Return mvarTop
      End Get
    End Property

    Public ReadOnly Property Left() As Double
      Get
        Return mvarLeft
      End Get
    End Property

    Public Property Text() As String
      Get
        Return mvarText
      End Get
      Set(ByVal value As String)
        mvarText = value
      End Set
    End Property

    Public Property Screws() As Int32
      Get
        Return mvarScrews
      End Get
      Set(ByVal value As Int32)
        mvarScrews = value
      End Set
    End Property

    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      Rotate90 = Xml.SwXml.GetAttributeBoolean(xmlDecoration, "Rotate90", False)
      mvarTop = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Top", 0)
      mvarLeft = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Left", 0)
      mvarText = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "Infinet")
      mvarScrews = Xml.SwXml.GetAttributeInteger(xmlDecoration, "Screws", 3)
    End Sub

    ''' <summary>
    ''' Height is 0.1 per screw, so 3 screws give 0.3. Lines and circles are then added to shp in
    ''' coordinates relative to its lower-left corner, with the two short caps 0.01 beyond the top
    ''' and bottom.
    ''' </summary>
    Public Sub DrawRS485Screws(ByVal ContainingShape As Microsoft.Office.Interop.Visio.Shape)
      Dim Height As Double = (mvarScrews * 0.1)
      Dim shp As Microsoft.Office.Interop.Visio.Shape = ContainingShape.DrawRectangle(mvarLeft, mvarTop - Height, mvarLeft + 0.2, mvarTop)
      shp.Name = DecorationID
      Dim CrnX As Double = mvarLeft
      Dim CrnY As Double = mvarTop - Height
      shp.DrawLine(0.015, 0, 0.015, Height)
      shp.DrawLine(0.03, 0, 0.03, Height)
      shp.DrawLine(0.13, 0, 0.13, Height)
      shp.DrawLine(0.05, Height + 0.01, 0.05 + 0.1, Height + 0.01)
      shp.DrawLine(0.05, -0.01, 0.05 + 0.1, -0.01)
      ' Each screw i gets a slash from Height - 0.1i + 0.09 down to Height - 0.1i + 0.01 and a
      ' circle of radius 0.035 at x 0.085, which spans 0.05 to 0.12 around the slash's 0.07 to
      ' 0.1.
      For i As Integer = 1 To mvarScrews
        shp.DrawLine(0.07, Height - (0.1 * i) + 0.09, 0.1, Height - (0.1 * i) + 0.01)
        Dim PX As Double = 0.05 + 0.035
        ' CrnY equals Top - Height, so PY reduces to 0.1i - 0.05. With 3 screws the circles sit at
        ' 0.05, 0.15 and 0.25, the same bands as the slashes but counted from the other end: i = 1
        ' puts the slash in the top band and the circle in the bottom one.
        Dim PY As Double = ((mvarTop - (Height - (0.1 * i) + 0.09) - CrnY) + (mvarTop - (Height - (0.1 * i) + 0.01) - CrnY)) / 2
        Dim PR As Double = 0.035
        SwVisioShape.CreateGeometrySectionWithCircle(shp, PX, PY, PR)
      Next

      Dim dlY As Double = Height
      Dim dlX2 As Double = 0.2
      ' When rotated, TransformXYTo writes into dlX2 and dlY the container point (Left, Top)
      ' expressed in shp's coordinates, so the label is placed from that result rather than from
      ' the 0.2 and Height set just before.
      If Rotate90 Then
        shp.Rotate90()
        dlY = 0.2
        dlX2 = Height
        ContainingShape.TransformXYTo(shp, mvarLeft, mvarTop, dlX2, dlY)
      End If
      Dim dl As New DecorationLabel
      ' The label starts 0.05 further left for each screw beyond 2 (Left - 0.05 with 3 screws)
      ' and, when not rotated, sits 0.07 below the block and ends at Left + 0.2.
      dl.DrawLabel(ContainingShape, mvarText, 3, mvarLeft - (0.05 * (Screws - 2)), mvarTop - (dlY + 0.07), mvarLeft + dlX2, mvarTop - (dlY + 0.07))
      shp.BringToFront()
    End Sub

    ''' <summary>
    ''' Draws the same kind of block straight into the container without a group: outlines, one oval
    ''' and one slash per screw in the same bands, and a label 0.05 to 0.07 below the block. It
    ''' brings the container to the front, not the block.
    ''' </summary>
    Public Sub DrawRS485Screws_Original(ByVal ContainingShape As Microsoft.Office.Interop.Visio.Shape)
      Dim Height As Double = (mvarScrews * 0.1)
      ContainingShape.DrawRectangle(mvarLeft, mvarTop - Height, mvarLeft + 0.2, mvarTop)
      ContainingShape.DrawLine(mvarLeft + 0.03, mvarTop - Height, mvarLeft + 0.03, mvarTop)
      ContainingShape.DrawLine(mvarLeft + 0.13, mvarTop - Height, mvarLeft + 0.13, mvarTop)
      ContainingShape.DrawLine(mvarLeft + 0.05, mvarTop + 0.01, mvarLeft + 0.15, mvarTop + 0.01)
      ContainingShape.DrawLine(mvarLeft + 0.05, mvarTop - (Height + 0.01), mvarLeft + 0.15, mvarTop - (Height + 0.01))
      For i As Integer = 1 To mvarScrews
        ContainingShape.DrawOval(mvarLeft + 0.05, mvarTop - (Height - (0.1 * i) + 0.09), mvarLeft + 0.12, mvarTop - (Height - (0.1 * i) + 0.01))
        ContainingShape.DrawLine(mvarLeft + 0.07, mvarTop - (Height - (0.1 * i) + 0.09), mvarLeft + 0.1, mvarTop - (Height - (0.1 * i) + 0.01))
      Next
      Dim dl As New DecorationLabel
      dl.DrawLabel(ContainingShape, mvarText, 3, mvarLeft, mvarTop - (Height + 0.07), mvarLeft + 0.2, mvarTop - (Height + 0.05))
      ContainingShape.BringToFront()
    End Sub
  End Class

  ''' <summary>
  ''' Grid of text cells laid out from a compact Data string inside the box X1, Y1 to X2, Y2.
  ''' </summary>
  Public Class DecorationInfoTable
    Inherits DecorationBase

    Private mvarX1 As Double
    Private mvarY1 As Double
    Private mvarX2 As Double
    Private mvarY2 As Double
    Private mvarData As String

    Public Property X1() As Double
      Get
        Return mvarX1
      End Get
      Set(ByVal value As Double)
        mvarX1 = value
      End Set
    End Property

    Public Property Y1() As Double
      Get
        Return mvarY1
      End Get
      Set(ByVal value As Double)
        mvarY1 = value
      End Set
    End Property

    Public Property X2() As Double
      Get
        Return mvarX2
      End Get
      Set(ByVal value As Double)
        mvarX2 = value
      End Set
    End Property

    Public Property Y2() As Double
      Get
        Return mvarY2
      End Get
      Set(ByVal value As Double)
        mvarY2 = value
      End Set
    End Property

    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarX1 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X1", 0)
      mvarY1 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y1", 0)
      mvarX2 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X2", 0)
      mvarY2 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y2", 0)
      mvarData = Xml.SwXml.GetAttributeString(xmlDecoration, "Data", "")
    End Sub

    ''' <summary>
    ''' Data holds rows of the form '{style}columns', with columns separated by ';' and the style a
    ''' font size followed by optional 'bold' and 'italic'. Rows go top-down from Y2, each spanning
    ''' X1 to X2 and divided evenly among its own columns, so rows may have different column counts.
    ''' </summary>
    Public Sub DrawInfoTable(ByVal ContainingShape As Microsoft.Office.Interop.Visio.Shape)
      With mvarData
        ' Splitting at '{' leaves an empty first part when Data starts with '{'; empty parts are
        ' skipped in the loop below.
        Dim rows() As String = .Split("{")
        ' With empty Data no part is non-empty, so the row height is divided by zero, which for
        ' Double gives infinity rather than an error, and no row is drawn.
        Dim RowWidth As Double = mvarX2 - mvarX1
        Dim RowHeight As Double = mvarY2 - mvarY1
        ' Row height is divided by the number of non-empty parts, the rows drawn.
        ' "{8,bold}A;B{6}C" has two rows, so each is half of the box height.
        Dim RowWidthHeight As Double = RowHeight / .Split(New Char() {"{"c}, StringSplitOptions.RemoveEmptyEntries).GetLength(0)
        ' Drawing starts at mvarY2 and moves down, so Y2 must be above Y1 for the rows to fill the
        ' box.
        Dim Y As Double = mvarY2
        Dim Y2 As Double = Y - RowWidthHeight
        For i As Int32 = 0 To rows.GetUpperBound(0)
          Dim GroupSections() As String
          Dim ColumnStyles() As String
          Dim Columns() As String
          Dim columnWidth As Double
          ' Skipped parts do not move Y.
          If String.IsNullOrEmpty(rows(i)) Then Continue For
          ' Each row needs a '}' after its style; without one GroupSections has no second element
          ' and the lookup throws.
          GroupSections = rows(i).Split("}")
          ColumnStyles = GroupSections(0).Split(",")
          Columns = GroupSections(1).Split(";")
          ' 'A;B;C' across a width of 3 gives columns 1 wide, each placed right after the previous
          ' one.
          columnWidth = RowWidth / Columns.GetLength(0)
          Dim X As Double = mvarX1
          Dim X2 As Double = mvarX1 + columnWidth
          Dim newFontSize As Int32 = 0
          Dim newFontStyle As Int32 = 0
          ' SIZE..BOLD..ITALIC
          For j As Int32 = 0 To ColumnStyles.GetUpperBound(0)
            ' The first entry is the font size; later ones set style 1 for bold, 2 for italic and
            ' 3 when both appear in either order, so '{8,italic,bold}' gives size 8, style 3.
            ' Other words are ignored.
            Select Case j
              Case Is = 0
                newFontSize = SwInteger.Parse(ColumnStyles(j), 0, "")
              Case Else
                Select Case ColumnStyles(j).ToLower
                  Case Is = "italic"
                    If newFontStyle = 1 Then
                      newFontStyle = 3
                    Else
                      newFontStyle = 2
                    End If
                  Case Is = "bold"
                    If newFontStyle = 2 Then
                      newFontStyle = 3
                    Else
                      newFontStyle = 1
                    End If
                End Select
            End Select
          Next
          For k As Int32 = 0 To Columns.GetUpperBound(0)
            Dim column As String = Columns(k)
            ' Each cell is its own rectangle, with the row's font size and style written into its
            ' first character row and a 0.20 pt line.
            Dim s As Visio.Shape = ContainingShape.DrawRectangle(X, Y2, X2, Y)
            s.Characters.Text = column
            s.CellsSRC(VisSectionIndices.visSectionCharacter, 0, VisCellIndices.visCharacterSize).FormulaU = String.Format("{0} pt", newFontSize.ToString)
            s.CellsSRC(VisSectionIndices.visSectionCharacter, 0, VisCellIndices.visCharacterStyle).FormulaU = String.Format(newFontStyle.ToString)
            SwVisioShape.SetCellFormula(s, "LineWeight", "0.20 pt")
            X = X + columnWidth
            X2 = X2 + columnWidth
          Next
          Y = Y - RowWidthHeight
          Y2 = Y2 - RowWidthHeight
        Next
      End With
    End Sub
  End Class

  ''' <summary>
  ''' Rounded panel frame with, for variation 1, lights, buttons, labels and a bottom strip with
  ''' fixed and custom text.
  ''' </summary>
  Public Class DecorationControlPanel
    Inherits DecorationBase

    Private mvarVariation As Int32
    Private mvarX1 As Double
    Private mvarY1 As Double
    Private mvarX2 As Double
    Private mvarY2 As Double
    Private mvarText As String = String.Empty
    Private mvarButtons As String = String.Empty
    Private mvarLights As String = String.Empty
    Private mvarLabels As String = String.Empty


    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarVariation = Xml.SwXml.GetAttributeInteger(xmlDecoration, "Variation", 0)
      mvarX1 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X1", 0)
      mvarY1 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y1", 0)
      mvarX2 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "X2", 0)
      mvarY2 = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Y2", 0)
      mvarText = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "")
      mvarButtons = Xml.SwXml.GetAttributeString(xmlDecoration, "Buttons", "")
      mvarLights = Xml.SwXml.GetAttributeString(xmlDecoration, "Lights", "")
      mvarLabels = Xml.SwXml.GetAttributeString(xmlDecoration, "Labels", "")
    End Sub

    ''' <summary>
    ''' Draws a rounded frame from (X1, Y1) to (X2, Y2) and moves it one step back. Only Variation 1
    ''' adds lights, buttons, labels and the bottom strip; any other value leaves just the frame.
    ''' </summary>
    Public Sub DrawControlPanel(ByVal ContainingShape As Microsoft.Office.Interop.Visio.Shape)
      Dim CP As Microsoft.Office.Interop.Visio.Shape = ContainingShape.DrawRectangle(mvarX1, mvarY1, mvarX2, mvarY2)
      SwVisioShape.SetCellFormula(CP, "Rounding", "0.0625 in")
      SwVisioShape.SetCellFormula(CP, "LineWeight", "0.24 pt")
      CP.SendBackward()

      Select Case mvarVariation
        Case Is = 1
          DrawControlPanelVar1(ContainingShape)
      End Select
    End Sub

    ''' <summary>
    ''' Lights, Buttons and Labels each hold ';'-separated entries of the form '{x,y}Text', and
    ''' lights may add a third number for color. Empty entries are skipped, and an entry without '}'
    ''' makes the text lookup throw.
    ''' </summary>
    Private Sub DrawControlPanelVar1(ByVal ContainingShape As Microsoft.Office.Interop.Visio.Shape)
      Dim dl As New DecorationLabel
      'Lights
      Dim LightsArray() As String = mvarLights.Split(";")
      For lp As Integer = 0 To LightsArray.GetUpperBound(0)
        If String.IsNullOrEmpty(LightsArray(lp)) Then Continue For
        Dim LightText() As String = LightsArray(lp).Split("}")
        Dim LightPostion() As String = LightText(0).Replace("{", "").Split(",")
        Dim LightCustomText As String = LightText(1)
        Dim X As Double = SwDouble.Parse(LightPostion(0), 0)
        Dim Y As Double = SwDouble.Parse(LightPostion(1), 0)
        ' The light master comes from the shared stencil and is dropped onto the shared parent
        ' shape, which is the shape DrawDecorations passes as ContainingShape.
        Dim LightsMaster As Microsoft.Office.Interop.Visio.Master = Stencil.Masters.Item("CPLight")
        Dim shp As Microsoft.Office.Interop.Visio.Shape = mvarParentShape.Drop(LightsMaster, X, Y)
        Dim Color As Int32 = 0
        ' Power, Comm and Status get fixed colors 3, 5 and 8; any other text uses the third number
        ' of its position, or 8 when there is none, so '{1,0.5,4}Fan' gets color 4.
        Select Case LightCustomText
          Case Is = "Power"
            Color = 3
          Case Is = "Comm"
            Color = 5
          Case Is = "Status"
            Color = 8
          Case Else
            If LightPostion.GetLength(0) = 3 Then
              Color = SwInteger.Parse(LightPostion(2), 0, "")
            Else
              Color = 8
            End If
        End Select
        SwVisioShape.SetCellFormula(shp, "User.Color", Color.ToString)
        shp.Text = LightCustomText
      Next
      'Buttons
      Dim ButtonsArray() As String = mvarButtons.Split(";")
      For lp As Integer = 0 To ButtonsArray.GetUpperBound(0)
        If String.IsNullOrEmpty(ButtonsArray(lp)) Then Continue For
        Dim SingleButton() As String = ButtonsArray(lp).Split("}")
        Dim ButtonPosition() As String = SingleButton(0).Replace("{", "").Split(",")
        Dim ButtonText As String = SingleButton(1)
        ' Buttons are 0.5 wide and 0.2 tall with their lower-left corner at the given point,
        ' rounded like the frame and with 4 pt text.
        Dim shp As Microsoft.Office.Interop.Visio.Shape = ContainingShape.DrawRectangle(SwDouble.Parse(ButtonPosition(0), 0), SwDouble.Parse(ButtonPosition(1), 0), SwDouble.Parse(ButtonPosition(0), 0) + 0.5, SwDouble.Parse(ButtonPosition(1), 0) + 0.2)
        SwVisioShape.SetCellFormula(shp, "Rounding", "0.0625 in")
        shp.Characters.Text = ButtonText
        shp.CellsSRC(VisSectionIndices.visSectionCharacter, 0, VisCellIndices.visCharacterSize).FormulaU = String.Format("{0} pt", 4)
      Next
      'Labels
      Dim LabelsArray() As String = mvarLabels.Split(";")
      For lp As Integer = 0 To LabelsArray.GetUpperBound(0)
        If String.IsNullOrEmpty(LabelsArray(lp)) Then Continue For
        Dim SingleLabel() As String = LabelsArray(lp).Split("}")
        Dim LabelPosition() As String = SingleLabel(0).Replace("{", "").Split(",")
        Dim LabelText As String = SingleLabel(1)
        ' Labels use the width-estimating DrawLabel overload, so each box starts at the given x
        ' and grows with its text.
        dl.DrawLabel(ContainingShape, LabelText, 4, SwDouble.Parse(LabelPosition(0), 0), SwDouble.Parse(LabelPosition(1), 0), DecorationLabel.LabelHorizontalAlignment.Center)
      Next
      'Logo.
      Dim CopyrightBottomPosition As Double = mvarY1 + 0.075
      Dim shpImage As Microsoft.Office.Interop.Visio.Shape = ContainingShape.DrawRectangle(0, CopyrightBottomPosition, mvarCTLR.Width, CopyrightBottomPosition + 0.15)

      Dim shpImageLabel As Microsoft.Office.Interop.Visio.Shape = dl.DrawLabel(ContainingShape, "AndoverControls", 8, mvarX1 + 0.02, CopyrightBottomPosition + 0.05, DecorationLabel.LabelHorizontalAlignment.Left)
      shpImageLabel.CellsSRC(VisSectionIndices.visSectionCharacter, 0, VisCellIndices.visCharacterFont).FormulaU = String.Format("102")

      ' The custom text starts at 0.75 * X2; with X2 = 4 that is x 3, on the same height as the
      ' fixed text at the left.
      dl.DrawLabel(ContainingShape, mvarText, 8, mvarX2 * 0.75, CopyrightBottomPosition + 0.05, DecorationLabel.LabelHorizontalAlignment.Left)
    End Sub
  End Class

  ''' <summary>
  ''' Three-position switch taken from the stencil, with its captions passed through user cells.
  ''' </summary>
  Public Class DecorationPos3Switch
    Inherits DecorationBase

    Private mvarTop As Double
    Private mvarLeft As Double
    Private mvarOrientation As DsUcDecorationOrientation
    Private mvarText As String
    Private mvarTextA As String
    Private mvarTextB As String
    Private mvarTextC As String

    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarTop = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Top", 0)
      mvarLeft = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Left", 0)
      mvarText = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "")
      mvarTextA = Xml.SwXml.GetAttributeString(xmlDecoration, "TextA", "")
      mvarTextB = Xml.SwXml.GetAttributeString(xmlDecoration, "TextB", "")
      mvarTextC = Xml.SwXml.GetAttributeString(xmlDecoration, "TextC", "")
      mvarOrientation = Xml.SwXml.GetAttributeEnum(Of DsUcDecorationOrientation)(xmlDecoration, "Orientation", DsUcDecorationOrientation.UnKnown)
    End Sub

    ''' <summary>
    ''' Drops the stencil's 3PosSwitch master at (Left, Top) on the shared parent shape and writes
    ''' the caption and the three position texts into four of its user cells.
    ''' </summary>
    Public Sub DrawPos3Switch(ByVal ContainingShape As Microsoft.Office.Interop.Visio.Shape)
      Dim M3PSS As Microsoft.Office.Interop.Visio.Master = Stencil.Masters.Item("3PosSwitch")
      Dim shp As Microsoft.Office.Interop.Visio.Shape = mvarParentShape.Drop(M3PSS, mvarLeft, mvarTop)
      SwVisioShape.SetCellStringValue(shp, "User.MyText", mvarText)
      SwVisioShape.SetCellStringValue(shp, "User.MyTextA", mvarTextA)
      SwVisioShape.SetCellStringValue(shp, "User.MyTextB", mvarTextB)
      SwVisioShape.SetCellStringValue(shp, "User.MyTextC", mvarTextC)
    End Sub
  End Class

  ''' <summary>
  ''' Circle with a slash and a caption, placed from its top-left corner.
  ''' </summary>
  Public Class DecorationManualVariable
    Inherits DecorationBase

    Private mvarTop As Double
    Private mvarLeft As Double
    Private mvarText As String

    Friend Overrides Sub LoadFromXml(ByVal DecorationType As DsUcDecorationType)
      mvarDecorationType = DecorationType
      mvarTop = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Top", 0)
      mvarLeft = Xml.SwXml.GetAttributeDouble(xmlDecoration, "Left", 0)
      mvarText = Xml.SwXml.GetAttributeString(xmlDecoration, "Text", "")
    End Sub

    ''' <summary>
    ''' Draws a 0.2 circle below and right of (Left, Top) with fill pattern 0 and a slash through
    ''' its center (Left + 0.1, Top - 0.1), from 0.03 below-left to 0.03 above-right of it. The
    ''' caption is centered from 0.05 left of Left and 0.05 above Top.
    ''' </summary>
    Public Sub DrawManualVariable(ByVal ContainingShape As Microsoft.Office.Interop.Visio.Shape)
      Dim shp As Microsoft.Office.Interop.Visio.Shape = ContainingShape.DrawOval(mvarLeft, mvarTop - 0.2, mvarLeft + 0.2, mvarTop)
      SwVisioShape.SetCellIntegerValue(shp, "FillPattern", 0)
      ContainingShape.DrawLine(mvarLeft + 0.07, mvarTop - 0.13, mvarLeft + 0.13, mvarTop - 0.07)
      Dim dl As New DecorationLabel
      dl.DrawLabel(ContainingShape, mvarText, 4, mvarLeft - 0.05, mvarTop + 0.05, DecorationLabel.LabelHorizontalAlignment.Center)
    End Sub
  End Class
End Class
