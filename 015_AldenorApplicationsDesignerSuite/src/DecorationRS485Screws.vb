' Draws a screw-terminal block: a back rectangle 0.2 wide whose height grows by 0.1 per screw,
' with inner lines and one circle per screw added in the rectangle's own coordinates. The block
' can then take an optional quarter turn, and a caption is drawn below it. LoadFromXml sets the
' inherited Rotate90 flag as well as the fields, so it must run before DrawOnShape. The block is
' brought to the front last, after the caption is drawn.
Imports Aldenor.Xml
Imports Aldenor.Office
Imports Aldenor.Types

Public Class DecorationRS485Screws
    Inherits Decoration


#Region " Fields "

    Private mvarTop As Double
    Private mvarLeft As Double
    Private mvarText As String
    ''' <summary>
    ''' Each screw adds 0.1 to the block height, and the fallback count is 3; a count of 0 gives a
    ''' zero-height block with no circles.
    ''' </summary>
    Private mvarScrews As Integer
#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "

    Public Property Top() As Double
        Get
            Return mvarTop
        End Get
        Set(ByVal Value As Double)
            mvarTop = Value
        End Set
    End Property

    Public Property Left() As Double
        Get
            Return mvarLeft
        End Get
        Set(ByVal Value As Double)
            mvarLeft = Value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return mvarText
        End Get
        Set(ByVal Value As String)
            mvarText = Value
        End Set
    End Property

    Public Property Screws() As Integer
        Get
            Return mvarScrews
        End Get
        Set(ByVal Value As Integer)
            mvarScrews = Value
        End Set
    End Property

#End Region

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        Rotate90 = SwXml.GetAttributeBoolean(xmlDecoration, "Rotate90", False)
        mvarTop = SwXml.GetAttributeDouble(xmlDecoration, "Top", 0)
        mvarLeft = SwXml.GetAttributeDouble(xmlDecoration, "Left", 0)
        mvarText = SwXml.GetAttributeString(xmlDecoration, "Text", "Infinet")
        mvarScrews = SwXml.GetAttributeInteger(xmlDecoration, "Screws", 3)
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal CTLR As DsUcController)
        Dim shpScrew As Microsoft.Office.Interop.Visio.Shape
        Dim TextWidth As Double = 0.2
        Dim _text As DecorationLabel

        ' With 3 screws the block is 0.3 high and spans Top - 0.3 to Top.
        Dim blkHeight As Double = Me.Screws * 0.1

        'draw back shape
        shpScrew = shpParent.DrawRectangle(Me.Left, Me.Top - blkHeight, Me.Left + 0.2, Me.Top)
        ' The back rectangle takes the decoration's ID as its shape name.
        shpScrew.Name = Me.DecorationID

        'draw screwholes
        Dim x1 As Double = Me.Left
        Dim y1 As Double = Me.Top - blkHeight

        ' From here on, coordinates are relative to the back rectangle, with its lower-left corner
        ' at 0,0. The three vertical lines run its full height, and the two horizontal lines sit
        ' 0.01 outside its top and bottom edges.
        shpScrew.DrawLine(0.015, 0, 0.015, blkHeight)
        shpScrew.DrawLine(0.03, 0, 0.03, blkHeight)
        shpScrew.DrawLine(0.13, 0, 0.13, blkHeight)

        'draw screw holes cutouts
        shpScrew.DrawLine(0.05, blkHeight + 0.01, 0.15, blkHeight + 0.01)
        shpScrew.DrawLine(0.05, -0.01, 0.15, -0.01)
        Dim x2 As Double
        For i As Integer = 1 To Me.Screws
            'draw screw geometry (circle)
            shpScrew.DrawLine(0.07, blkHeight - 0.1 * i + 0.09, 0.1, blkHeight - 0.1 * i + 0.01)
            x1 = 0.085
            ' Top minus y1 equals blkHeight, so this reduces to 0.1 * i - 0.05: screw 1 is
            ' centered 0.05 above the bottom edge and screw 3 at 0.25. The diagonal line for screw
            ' i spans blkHeight - 0.1 * i + 0.01 to blkHeight - 0.1 * i + 0.09, which with 3
            ' screws puts screw 1's line at 0.21 to 0.29.
            x2 = ((Me.Top - (blkHeight - 0.1 * i + 0.09) - y1) + (Me.Top - (blkHeight - 0.1 * i + 0.01) - y1)) / 2
            Dim r As Double = 0.035
            SwVisioShape.CreateGeometrySectionWithCircle(shpScrew, x1, x2, r, False)
        Next

        'translate the shape if necessary
        Dim _outLeft As Double = TextWidth
        Dim _outTop As Double = blkHeight
        If Rotate90 Then
            shpScrew.Rotate90()
            _outTop = TextWidth
            _outLeft = blkHeight
            shpParent.TransformXYTo(shpScrew, Me.Left, Me.Top, _outLeft, _outTop)
        End If

        _text = New DecorationLabel
        ' The caption sits 0.07 below the block's lower extent and starts further left as the
        ' screw count rises. With 3 screws and no rotation it runs from Left - 0.05 to Left + 0.2
        ' at Top - 0.37; rotated, it sits at Top - 0.27 and ends at Left + 0.3.
        _text.DrawLabel(shpParent, Me.Text, 3, Me.Left - 0.05 * (Me.Screws - 2), Me.Top - (_outTop + 0.07), _
            Me.Left + _outLeft, Me.Top - (_outTop + 0.07), DecorationLabel.LabelHorizontalAlignment.Center, False, False)

        'bring this object to the front
        shpScrew.BringToFront()
    End Sub
End Class
