' Turns one fixed-size 336-byte block of an SSF file buffer into typed fields: the origin, and per
' block type the corners, text, fonts, colors, polyline points, bitmap names and point data. The
' constructor copies the block's slice of the buffer and calls ParseBlock at once. ParseBlock
' dispatches on the type word and fills only the fields that type uses, through small
' little-endian and text readers over the copied bytes. The scaled accessors multiply raw
' coordinates by the owning SSF file's DestScaleFactor. Other helpers map the SSF enums to GDI+
' dash and hatch styles, and GetSqlInsertUpdateCommand writes the block's summary as SQL INSERT or
' UPDATE text for a block table.
Option Explicit On
Option Strict Off

Imports System.Drawing
Imports Aldenor.Types
Imports Aldenor.IO

Namespace Node.Devices.Signal

    Public Class VeltaLiaSignalSsfBlock

        ''' <summary>
        ''' Each value is matched against the type word in bytes 4-5 of the block; a word with no
        ''' member here lands in ParseBlock's Case Else and clears BlockIsKnown, while Unused (0) is
        ''' treated as known and parses nothing.
        ''' </summary>
        Public Enum SsfBlockType
            Unused = 0
            Unknown = 65536
            Line = 10
            Circle = 25
            Box = 20
            Pline = 15
            Bitmap = 400
            Text = 35
            SimpleText = 30
            StandardTextPoint = 115
            MonitorScreenLink = 210
            TrendGraph = 220
            ExecuteProgram = 230
            DigitalBitmap = 120
            AnalogBitmap = 125
            GraduatedFill = 110
        End Enum

        ''' <summary>
        ''' Read from byte 118 of a polyline block; PlineFillPatternToGdiHatchStyle sends any value
        ''' not listed, including 0, to Cross.
        ''' </summary>
        Public Enum SsfFillPattern
            Horizontal = 1
            Vertical = 2
            LeftDiagonal = 3
            RightDiagonal = 4
            Cross = 5
            DiagonalCross = 6
        End Enum

        ''' <summary>
        ''' Read from byte 271 of a Text block; link, trend, program and standard text point blocks
        ''' force Center instead of reading it.
        ''' </summary>
        Public Enum SsfTextAlignment
            Left = 1
            Center = 2
            Right = 3
        End Enum

        ''' <summary>
        ''' Dashes is 1 and Dots is 2, the raw value of byte 16 of a Line block;
        ''' LineStyleToGdiDashStyle treats unlisted values as solid.
        ''' </summary>
        Public Enum SsfLineStyle
            Solid = 0
            Dots = 2
            Dashes = 1
        End Enum

        ''' <summary>
        ''' LineWidth returns the underlying number, so these values double as pen widths of 1, 3
        ''' and 6.
        ''' </summary>
        Public Enum SsfLineThickness
            Normal = 1
            Bold = 3
            Thick = 6
        End Enum

        ''' <summary>
        ''' Read from byte 116 of a polyline block.
        ''' </summary>
        Public Enum SsfFillType
            None = 0
            Color = 1
            Pattern = 2
        End Enum

        ''' <summary>
        ''' Taken from a nibble or low byte whose position differs per block type, so a value
        ''' outside 1..3 can appear.
        ''' </summary>
        Public Enum SsfBorderStyle
            Standard = 1
            Raised = 2
            Lowered = 3
        End Enum

        ''' <summary>
        ''' Read from byte 190 of digital and analog bitmap blocks and returned by ScaleType.
        ''' </summary>
        Public Enum SsfBitmapScaleType
            BestFit = 1
            OneToOneCentered = 2
            OneToOneTopLeft = 3
        End Enum

        ' =====================================
        ' Raw SSF Block Data
        ' =====================================
        Public BlockNumber As Integer
        ''' <summary>
        ''' Raw copy of the block; the constructor fills indexes 0..335, and the readers below index
        ''' into it by byte offset.
        ''' </summary>
        Private mvarBytes(336) As Byte
        Public BlockType As SsfBlockType
        ''' <summary>
        ''' Source of DestScaleFactor and SourceScreenWidth; the scaled accessors fall back to raw
        ''' values when this is Nothing, but ParseBlock for several types, FontSizeScaled and
        ''' BorderWidthScaled read it with no such check.
        ''' </summary>
        Public SsfFile As VeltaLiaSignalSsfFile
        Public DataRow As DataRow
        ''' <summary>
        ''' Set True at the start of ParseBlock and False only when the type word matches no branch.
        ''' </summary>
        Public BlockIsKnown As Boolean
        ''' <summary>
        ''' Collects "; "-terminated diagnostics such as coordinate or font-style mismatches;
        ''' parsing continues after each one.
        ''' </summary>
        Public ErrorMessage As String = String.Empty

        ''' <summary>
        ''' Unscaled origin from bytes 0-3, read for every block type.
        ''' </summary>
        Public X As Integer
        Public Y As Integer
        ''' <summary>
        ''' Second corner, set only by types that store one; for others it stays 0, which makes
        ''' Width and Height equal to -X and -Y.
        ''' </summary>
        Public X2 As Integer
        Public Y2 As Integer

        Public Text As String
        ''' <summary>
        ''' Stored already multiplied by DestScaleFactor when ParseBlock ran; it is not recomputed
        ''' on later reads.
        ''' </summary>
        Public TextRectangleScaled As New Rectangle
        Public FontName As String
        Public FontSize As Integer
        Public FontBold As Boolean
        Public FontItalic As Boolean
        ''' <summary>
        ''' Set only in the default section of ParseBlock: 7 for an empty font name, 9 for MS Sans
        ''' Serif, otherwise left at 0 so FontSizeScaled uses its parameter.
        ''' </summary>
        Private FontSizeScaledMinimum As Integer
        Public TextAlignment As SsfTextAlignment
        Public TextColor As New Color

        Public BorderWidth As Integer
        Public BorderStyle As SsfBorderStyle
        Public BorderColor As New Color
        Public BackColor As New Color

        ' BITMAP Block
        Public BitmapName As String

        ' LINE Block
        Public LineColor As New Color
        Public LineThickness As SsfLineThickness
        Public LineStyle As SsfLineStyle

        ' CIRCLE Block
        Public CircleRadius As Integer
        Public CircleColor As New Color
        Public CircleFill As Boolean

        ' BOX Block
        Public BoxColor As New Color
        Public BoxFill As Boolean

        ' PLINE Block
        Public PlineThickness As SsfLineThickness
        Public PlineFillType As SsfFillType
        Public PlineLineColor As New Color
        Public PlineFillColor As New Color
        Public PlineFillPattern As SsfFillPattern
        ''' <summary>
        ''' Column 0 holds X and column 1 holds Y; only rows 0 to PlinePointCount - 1 are valid.
        ''' </summary>
        Public PlinePoints(25, 2) As Integer            'X,Y
        Public PlinePointCount As Integer

        ' Digital Bitmap Block
        Public DigitalBitmapConditions(4) As String
        Public DigitalBitmapFileNames(4) As String
        Public DigitalBitmapDefaultFileName As String = String.Empty
        ''' <summary>
        ''' Meaningful only for DigitalBitmap blocks; ScaleType picks between this and the analog
        ''' field by block type.
        ''' </summary>
        Public DigitalBitampScaleType As SsfBitmapScaleType

        ' Analog Bitmap Block
        Public AnalogBitmapMinValues(4) As Double
        Public AnalogBitmapMaxValues(4) As Double
        Public AnalogBitmapFileNames(4) As String
        Public AnalogBitmapUnderRangeFileName As String = String.Empty
        Public AnalogBitmapOverRangeFileName As String = String.Empty
        Public AnalogBitampScaleType As SsfBitmapScaleType

        ' Graduated Fill Block
        Public GraduatedFillDisableScale As Boolean
        Public GraduatedFillTextBackgroundColor As New Color
        Public GraduatedFillValueColor As New Color
        Public GraduatedFillSeparatorColor As New Color
        ''' <summary>
        ''' The graduated fill limits are read with GetDouble, so tiny positive values come back as
        ''' 0.
        ''' </summary>
        Public GraduatedFillMaxValue As Double
        Public GraduatedFillMinValue As Double
        Public GraduatedFillDivisions As Integer
        Public GraduatedFillDecimal As Integer

        ' Monitor Screen Link Block
        Public ButtonBitmapName As String = String.Empty
        Public ButtonIsInvisible As Boolean
        Public ButtonBitmapBestFit As Boolean
        ''' <summary>
        ''' Button and border rectangles are stored in scaled units, like TextRectangleScaled.
        ''' </summary>
        Public ButtonRectangleScaled As New Rectangle
        Public LinkCommand As String
        Public BorderRectangleScaled As New Rectangle

        ' *** Set Point Data
        Public PointDescriptor As String = String.Empty
        Public PointVerboseName As String = String.Empty
        Public PointPhysicalName As String = String.Empty
        Public PointType As String
        Public PointAttribute As String

        Public OverrideColor As New Color
        ''' <summary>
        ''' The setpoint fields are filled only by StandardTextPoint and GraduatedFill blocks, at
        ''' different offsets for each.
        ''' </summary>
        Public HighSPDisable As Boolean
        Public HighSPValue As Double
        Public HighSPReturnValue As Double
        Public HighSPColor As New Color
        Public LowSPDisable As Boolean
        Public LowSPValue As Double
        Public LowSPReturnValue As Double
        Public LowSPColor As New Color

        ' Reporting items
        Public PmGenDoNotGenerate As Boolean
        Public PmGenXmlGxObject As Global.System.Xml.XmlElement
        Public PmGenReportNote As String = String.Empty

        ''' <summary>
        ''' SsfFile must be assigned before ParseBlock runs, because parsing computes scaled
        ''' rectangles from DestScaleFactor; bytes must hold at least (intBlockNumber + 1) * 336
        ''' bytes or the copy throws.
        ''' </summary>
        Public Sub New(ByVal bytes As Byte(), ByVal intBlockNumber As Integer, ByVal ssf As VeltaLiaSignalSsfFile)
            ' ---------------------------------------------------------------------------------------------------
            MyBase.New()
            ' ----- Save reference to the SSF file
            Me.SsfFile = ssf
            ' ----- Save the block number
            Me.BlockNumber = intBlockNumber
            ' ----- Copy the 336 bytes of this block into mvarBytes
            Dim intFirstByte As Integer = intBlockNumber * 336
            ' Block n occupies bytes n*336 through n*336+335 of the file buffer; block 2, for
            ' example, copies bytes 672..1007 into indexes 0..335.
            For i As Integer = intFirstByte To intFirstByte + 335
                Me.mvarBytes(i - intFirstByte) = bytes(i)
            Next
            ' ----- Parse the block
            Me.ParseBlock()

        End Sub

        Public Overrides Function ToString() As String
            ' --- Value text
            ' ---------------------------------------------------------------------------------------------------
            Dim sb As New System.Text.StringBuilder
            With sb
                ' The bracketed pair is the origin in 30-unit cells by integer division, so (95,
                ' 61) prints as [3, 2].
                .Append("Location:  (" & Me.X.ToString & ", " & Me.Y.ToString & ")  [" & (Me.X \ 30).ToString & ", " & (Me.Y \ 30).ToString & "]" & vbCrLf)
            End With
            ' ===================================
            ' === Return the value
            ' ===================================
            Return sb.ToString

        End Function

        ''' <summary>
        ''' Negative when the second corner lies left of the origin, which BlockHasBadSize uses to
        ''' flag some types.
        ''' </summary>
        Public Function Width() As Integer
            ' ----------------------------------------------------------------------
            Return Me.X2 - Me.X

        End Function

        Public Function Height() As Integer
            ' ----------------------------------------------------------------------
            Return Me.Y2 - Me.Y

        End Function

        ''' <summary>
        ''' Math.Floor returns a Double that Option Strict Off narrows to Integer; X = 100 with a
        ''' factor of 0.78125 gives 78.125, then 78.
        ''' </summary>
        Public Function XScaled() As Integer
            ' -------------------------------------------------------------------
            If Me.SsfFile Is Nothing Then
                Return Me.X
            Else
                Return Math.Floor(Me.X * Me.SsfFile.DestScaleFactor)
            End If

        End Function

        Public Function YScaled() As Integer
            ' -------------------------------------------------------------------
            If Me.SsfFile Is Nothing Then
                Return Me.Y
            Else
                Return Math.Floor(Me.Y * Me.SsfFile.DestScaleFactor)
            End If

        End Function

        Public Function X2Scaled() As Integer
            ' -------------------------------------------------------------------
            If Me.SsfFile Is Nothing Then
                Return Me.X2
            Else
                Return Math.Floor(Me.X2 * Me.SsfFile.DestScaleFactor)
            End If

        End Function

        Public Function Y2Scaled() As Integer
            ' -------------------------------------------------------------------
            If Me.SsfFile Is Nothing Then
                Return Me.Y2
            Else
                Return Math.Floor(Me.Y2 * Me.SsfFile.DestScaleFactor)
            End If

        End Function

        ''' <summary>
        ''' Differences of floored edges rather than a floored width, so the size matches XScaled
        ''' and X2Scaled; X = 1, X2 = 4 at factor 0.5 gives 2 - 0 = 2, where flooring 1.5 would give
        ''' 1.
        ''' </summary>
        Public Function WidthScaled() As Integer
            ' -------------------------------------------------------------------
            If Me.SsfFile Is Nothing Then
                Return Me.Width
            Else
                Return Me.X2Scaled - Me.XScaled
            End If

        End Function

        Public Function HeightScaled() As Integer
            ' -------------------------------------------------------------------
            If Me.SsfFile Is Nothing Then
                Return Me.Height
            Else
                Return Me.Y2Scaled - Me.YScaled
            End If

        End Function


        ''' <summary>
        ''' Valid unless the type is Unknown or BlockHasBadSize reports a reversed second corner.
        ''' </summary>
        Public Function BlockIsValid() As Boolean
            ' Sub - Added 2006-02-10
            ' ----------------------------------------------------------------------------
            Return Not (Me.BlockType = SsfBlockType.Unknown OrElse Me.BlockHasBadSize)

        End Function

        ''' <summary>
        ''' True only for the four types that carry point descriptor data, which
        ''' GetSqlInsertUpdateCommand writes to the IsPoint column.
        ''' </summary>
        Public Function BlockIsPoint() As Boolean
            ' Sub - Added 2005-05-06
            ' ----------------------------------------------------------------------------
            Select Case Me.BlockType
                Case SsfBlockType.AnalogBitmap, SsfBlockType.DigitalBitmap, SsfBlockType.GraduatedFill, SsfBlockType.StandardTextPoint
                    Return True
                Case Else
                    Return False
            End Select

        End Function

        ''' <summary>
        ''' Bitmaps, lines, polylines, circles and simple text are never reported as bad. For the other types, a second
        ''' corner left or above the first counts as bad.
        ''' </summary>
        Public Function BlockHasBadSize() As Boolean
            ' Sub - Added 2005-05-03
            ' ----------------------------------------------------------------------------
            If Me.BlockType = SsfBlockType.Bitmap OrElse Me.BlockType = SsfBlockType.Line OrElse Me.BlockType = SsfBlockType.Pline OrElse Me.BlockType = SsfBlockType.Circle OrElse Me.BlockType = SsfBlockType.SimpleText Then
                ' ----- Just return FALSE
                Return False
            Else
                ' Unused and unrecognised blocks fall in this branch with X2 and Y2 left at 0, so
                ' any of them with a positive origin counts as bad.
                Return Me.Width < 0 OrElse Me.Height < 0
            End If

        End Function

        ''' <summary>
        ''' Floored like the coordinate accessors; radius 15 at factor 0.5 gives 7.
        ''' </summary>
        Public Function CircleRadiusScaled() As Integer
            ' -------------------------------------------------------------------
            If Me.SsfFile Is Nothing Then
                Return Me.CircleRadius
            Else
                Return Math.Floor(Me.CircleRadius * Me.SsfFile.DestScaleFactor)
            End If

        End Function

        ''' <summary>
        ''' The local FontSize shadows the field, so Me.FontSize is the parsed point size and
        ''' FontSize is the result; 10 points at factor 1 gives 9.5, and the narrowing to Integer
        ''' rounds half to even, giving 10.
        ''' </summary>
        Public Function FontSizeScaled(Optional ByVal intMinFontSize As Integer = 7) As Integer
            ' Function modified 27-FEB-2007 to use BaseSizeFactor of 0.95
            ' -------------------------------------------------------------------
            Const BaseSizeFactor As Double = 0.95
            Dim FontSize As Integer = 0
            ' For 1024-wide sources the caller's minimum is ignored and 6 is used, so 8 points at
            ' factor 0.5 gives 3.8, raised to 6.
            If Me.SsfFile.SourceScreenWidth = 1024 Then
                ' 27-FEB-2007 - modification to generate proper print file sizes for 1024-width SSF files (based on relative size of 800 to 1024 screen resolutions)
                intMinFontSize = 6
                FontSize = Math.Max((Me.FontSize * Me.SsfFile.DestScaleFactor * BaseSizeFactor), intMinFontSize)
            Else
                ' --- For all font sizes less than 9, CDDG manuals usually list a minimum font size of 9
                If (Me.FontSizeScaledMinimum > 0) Then intMinFontSize = Me.FontSizeScaledMinimum
                ' FontSizeScaledMinimum overrides the parameter when ParseBlock set it, so MS Sans
                ' Serif text of 8 points at factor 1 gives 7.6, raised to 9.
                FontSize = Math.Max((Me.FontSize * Me.SsfFile.DestScaleFactor * BaseSizeFactor), intMinFontSize)
            End If
            Return FontSize

        End Function


        ''' <summary>
        ''' Math.Round rounds halves to even, so a border of 3 at factor 0.5 gives 2 and a border of
        ''' 1 gives 0.
        ''' </summary>
        Public Function BorderWidthScaled() As Integer
            ' ----------------------------------------------------------------------
            Return Math.Round(Me.BorderWidth * Me.SsfFile.DestScaleFactor)

        End Function

        ''' <summary>
        ''' Any unlisted raw byte from the block passes through unchanged as the width.
        ''' </summary>
        Public Function LineWidth() As Integer
            ' -------------------------------------------------------------------
            Return CInt(Me.LineThickness)

        End Function

        ''' <summary>
        ''' An alignment that was never set, or any value outside 1..3, yields an empty string.
        ''' </summary>
        Public Function TextAlignmentForGxText() As String
            ' -------------------------------------------------------------------
            Select Case Me.TextAlignment
                Case SsfTextAlignment.Left
                    Return "left"
                Case SsfTextAlignment.Right
                    Return "right"
                Case SsfTextAlignment.Center
                    Return "center"
                Case Else
                    Return String.Empty
            End Select

        End Function

        ''' <summary>
        ''' SsfLineStyle numbers Dashes 1 and Dots 2, so each case maps by member rather than by
        ''' order.
        ''' </summary>
        Public Function LineStyleToGdiDashStyle() As Drawing2D.DashStyle
            ' -------------------------------------------------------------------
            Select Case Me.LineStyle
                Case SsfLineStyle.Solid
                    Return Drawing2D.DashStyle.Solid

                Case SsfLineStyle.Dashes
                    Return Drawing2D.DashStyle.Dash

                Case SsfLineStyle.Dots
                    Return Drawing2D.DashStyle.Dot

                Case Else
                    Return Drawing2D.DashStyle.Solid

            End Select

        End Function

        ''' <summary>
        ''' LeftDiagonal maps to ForwardDiagonal and RightDiagonal to BackwardDiagonal; unset or
        ''' unlisted patterns become Cross.
        ''' </summary>
        Public Function PlineFillPatternToGdiHatchStyle() As Drawing2D.HatchStyle
            ' -------------------------------------------------------------------
            Select Case Me.PlineFillPattern
                Case SsfFillPattern.Cross
                    Return Drawing2D.HatchStyle.Cross

                Case SsfFillPattern.DiagonalCross
                    Return Drawing2D.HatchStyle.DiagonalCross

                Case SsfFillPattern.Horizontal
                    Return Drawing2D.HatchStyle.Horizontal

                Case SsfFillPattern.LeftDiagonal
                    Return Drawing2D.HatchStyle.ForwardDiagonal

                Case SsfFillPattern.RightDiagonal
                    Return Drawing2D.HatchStyle.BackwardDiagonal

                Case SsfFillPattern.Vertical
                    Return Drawing2D.HatchStyle.Vertical

                Case Else
                    Return Drawing2D.HatchStyle.Cross

            End Select

        End Function

        ''' <summary>
        ''' The default file wins; otherwise slots 1..4 are scanned in order, and VB string
        ''' comparison treats a Nothing slot as equal to String.Empty, so unfilled slots are
        ''' skipped.
        ''' </summary>
        Public Function DigitalBitmapFirstFileName() As String
            ' ------------------------------------------------------------------
            If Me.DigitalBitmapDefaultFileName <> String.Empty Then
                Return Me.DigitalBitmapDefaultFileName
            Else
                For i As Integer = 1 To 4
                    If Me.DigitalBitmapFileNames(i) <> String.Empty Then
                        Return Me.DigitalBitmapFileNames(i)
                    End If
                Next
                Return String.Empty
            End If

        End Function

        ''' <summary>
        ''' Only slots that have a file name take part, so files in slots 1 and 3 with minimums 10
        ''' and 0 give 0.
        ''' </summary>
        Public Function AnalogBitmapMinValue() As Double
            ' ------------------------------------------------------------------
            Dim dblMin As Double = Double.MaxValue
            For i As Integer = 1 To 4
                If Me.AnalogBitmapFileNames(i) <> String.Empty Then dblMin = Math.Min(dblMin, Me.AnalogBitmapMinValues(i))
            Next
            ' With no named slot the sentinel is never lowered, so callers get NaN rather than
            ' Double.MaxValue.
            If (dblMin = Double.MaxValue) Then dblMin = Double.NaN
            Return dblMin

        End Function

        ''' <summary>
        ''' Mirrors AnalogBitmapMinValue over the maximums; NaN when no slot has a file.
        ''' </summary>
        Public Function AnalogBitmapMaxValue() As Double
            ' ------------------------------------------------------------------
            Dim dblMax As Double = Double.MinValue
            For i As Integer = 1 To 4
                If Me.AnalogBitmapFileNames(i) <> String.Empty Then dblMax = Math.Max(dblMax, Me.AnalogBitmapMaxValues(i))
            Next
            If (dblMax = Double.MinValue) Then dblMax = Double.NaN
            Return dblMax

        End Function

        ''' <summary>
        ''' The search order is the under-range file, then slots 1..4, then the over-range file,
        ''' giving the first name found.
        ''' </summary>
        Public Function AnalogBitmapFirstFileName() As String
            ' ------------------------------------------------------------------
            If Me.AnalogBitmapUnderRangeFileName <> String.Empty Then
                Return Me.AnalogBitmapUnderRangeFileName
            Else
                For i As Integer = 1 To 4
                    If Me.AnalogBitmapFileNames(i) <> String.Empty Then
                        Return Me.AnalogBitmapFileNames(i)
                    End If
                Next

                If Me.AnalogBitmapOverRangeFileName <> String.Empty Then
                    Return Me.AnalogBitmapOverRangeFileName
                End If

                Return String.Empty
            End If

        End Function

        ''' <summary>
        ''' Only the two bitmap block types have a scale type.
        ''' </summary>
        Public Function ScaleType() As SsfBitmapScaleType
            ' ------------------------------------------------------------------
            Dim [type] As SsfBitmapScaleType
            Select Case Me.BlockType
                Case SsfBlockType.AnalogBitmap
                    [type] = Me.AnalogBitampScaleType

                Case SsfBlockType.DigitalBitmap
                    [type] = Me.DigitalBitampScaleType

                Case Else
                    ' Other types call Debugger.Break and then return the default 0, which is none
                    ' of the named scale types.
                    Debugger.Break()

            End Select

            Return [type]

        End Function

#Region "      Property   Bytes"
        ' #####################################################################################################################################################
        ' #####################################################################################################################################################
        ' #############                                                                                                                             #############
        ' #############     P R O P E R T Y     B Y T E S                                                                                             #############
        ' #############                                                                                                                             #############
        ' #####################################################################################################################################################
        ' #####################################################################################################################################################
        Public Property Bytes() As Byte()
            Get
                ' Every private reader goes through this property, so a replaced array is what
                ' they see.
                Return Me.mvarBytes
            End Get
            Set(ByVal Value As Byte())
                ' Assigning a new array does not reparse; ParseBlock must be called again to
                ' refresh the fields.
                Me.mvarBytes = Value
            End Set
        End Property
#End Region


        ' ##############################################################################################################################
        ' ########                                                                                                              ########
        ' ########     P R I V A T E     F U N C T I O N S                                                                        ########
        ' ########                                                                                                              ########
        ' ##############################################################################################################################
        Private Function GetWord(ByVal intByteNumber As Integer) As Integer
            ' ----------------------------------------------------------------------------
            Return Me.Bytes(intByteNumber) + (Me.Bytes(intByteNumber + 1) * 256)

        End Function

        ''' <summary>
        ''' The nibble readers split one byte; 0x31 gives a high nibble of 3 and a low nibble of 1.
        ''' </summary>
        Private Function GetLowNibble(ByVal intByteNumber As Integer) As Integer
            ' ----------------------------------------------------------------------------
            Return Me.Bytes(intByteNumber) Mod 16

        End Function

        Private Function GetHighNibble(ByVal intByteNumber As Integer) As Integer
            ' ----------------------------------------------------------------------------
            Return Me.Bytes(intByteNumber) \ 16

        End Function

        ''' <summary>
        ''' The caller gives a start offset and a maximum length.
        ''' </summary>
        Private Function GetText(ByVal intByteNumber As Integer, ByVal intMaxLength As Integer) As String
            ' ----------------------------------------------------------------------------
            Dim sb As New System.Text.StringBuilder
            ' The end index is clamped to 335, the last byte of the block, so GetText(6, 255)
            ' reads indexes 6..260 at most.
            For i As Integer = intByteNumber To Math.Min(335, (intByteNumber + intMaxLength - 1))
                If Me.Bytes(i) <> 0 Then
                    ' Reading stops at the first zero byte; each earlier byte becomes one
                    ' character via Chr.
                    sb.Append(Chr(Me.Bytes(i)))
                Else
                    Return sb.ToString
                End If
            Next
            Return sb.ToString

        End Function

        ''' <summary>
        ''' Three consecutive bytes are passed as red, green and blue, in that order, with full
        ''' opacity.
        ''' </summary>
        Private Function GetColorRgb(ByVal intByteNumber As Integer) As Color
            ' ----------------------------------------------------------------------------
            Return Color.FromArgb(Me.Bytes(intByteNumber), Me.Bytes(intByteNumber + 1), Me.Bytes(intByteNumber + 2))

        End Function

        ''' <summary>
        ''' The eight-byte decoding is done by SwDouble.FromBinary from the given offset.
        ''' </summary>
        Private Function GetDouble(ByVal intByteNumber As Integer) As Double
            ' ----------------------------------------------------------------------------
            Dim dbl As Double = SwDouble.FromBinary(Me.Bytes, intByteNumber)
            ' Positive values below 1E-100 become 0; negative values and exact zeros pass through
            ' unchanged.
            If dbl > 0 AndAlso dbl < 1.0E-100 Then
                dbl = 0
            End If

            Return dbl
        End Function

        Private Function GetSingle(ByVal intByteNumber As Integer) As Single
            Dim sngValue As Single = SwSingle.FromBinary(Me.Bytes, intByteNumber)
            ' Positive values below 0.000001 become 0, so a minimum of 1E-7 is stored as 0.
            If sngValue > 0 AndAlso sngValue < 0.000001 Then sngValue = 0

            Return sngValue
        End Function
#Region "      Function: RectangleFromXY"
        ' #####################################################################################################################################################
        ' #####################################################################################################################################################
        ' #############                                                                                                                             #############
        ' #############     F U N C T I O N     R E C T A N G L E     F R O M     X Y                                                               #############
        ' #############                                                                                                                             #############
        ' #####################################################################################################################################################
        ' #####################################################################################################################################################
        Public Function RectangleFromXY(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer) As Rectangle
            ' -----------------------------------------------------------------------------------------------------------------------------------------------------
            Dim rectRet As New Rectangle(x1, y1, x2 - x1, y2 - y1)
            ' The corner form becomes origin plus size, negative when x2 < x1. Callers that pass
            ' Word * DestScaleFactor products have them narrowed to Integer with half-to-even
            ' rounding rather than Floor, so 101 * 0.5 gives 50 and 103 * 0.5 gives 52.
            Return rectRet
        End Function
#End Region


        ' ##############################################################################################################################
        ' ########                                                                                                              ########
        ' ########     P A R S E    B L O C K                                                                                   ########
        ' ########                                                                                                              ########
        ' ##############################################################################################################################
        Public Sub ParseBlock()
            ' ----------------------------------------------------------------------
            Me.X = Me.GetWord(0)
            ' Words are little-endian and unsigned: GetWord adds byte n to 256 times byte n+1, so
            ' bytes 0x2C, 0x01 give 300, with a range of 0..65535.
            Me.Y = Me.GetWord(2)
            Me.BlockType = Me.GetWord(4)
            ' Fields that a branch does not touch keep whatever values they held before, so a
            ' reparse after replacing Bytes does not clear data from an earlier block type.
            Me.BlockIsKnown = True

            Select Case Me.BlockType

                Case SsfBlockType.Unused
                    ' ----- The block is unused, return without doing anything

                Case SsfBlockType.Bitmap
                    ' --- 10-BITMAP          - Yes - Yes
                    Me.BitmapName = Me.GetText(6, 63)
                    ' The text is passed through SwFile.FileSpecFileName and FileSpecWithoutExt,
                    ' and .BMP is appended, so BitmapName always ends in .BMP.
                    Me.BitmapName = SwFile.FileSpecWithoutExt(SwFile.FileSpecFileName(Me.BitmapName)) & ".BMP"

                Case SsfBlockType.Line
                    ' --- 20-LINES           - Yes - No
                    Me.X2 = Me.GetWord(6)
                    Me.Y2 = Me.GetWord(8)
                    ' For a Line block, bytes 6-9 hold the second corner, byte 10 the thickness,
                    ' bytes 12-14 the color and byte 16 the style.
                    Me.LineThickness = Me.Bytes(10)
                    Me.LineStyle = Me.Bytes(16)
                    Me.LineColor = Me.GetColorRgb(12)                'BGR

                Case SsfBlockType.Circle
                    ' --- 25-CIRCLES         - Yes - No
                    Me.CircleRadius = Me.GetWord(6)
                    Me.CircleColor = Me.GetColorRgb(16)              'BGR
                    ' Only a value of exactly 1 in byte 12 counts as filled; unlike Box, the
                    ' circle reads no second corner, so its extent is the radius.
                    Me.CircleFill = (Me.Bytes(12) = 1)

                Case SsfBlockType.Box
                    ' --- 30-BOX             - Yes - No
                    Me.X2 = Me.GetWord(6)
                    Me.Y2 = Me.GetWord(8)
                    ' Any nonzero word at bytes 10-11 means filled.
                    Me.BoxFill = GetWord(10) <> 0
                    Me.BoxColor = Me.GetColorRgb(14)                 'BGR

                Case SsfBlockType.Pline
                    ' --- 40-POLYLINE        - Yes - No
                    Me.PlineThickness = Me.Bytes(108)
                    Me.PlineFillType = Me.Bytes(116)
                    Me.PlineLineColor = Me.GetColorRgb(110)          'BGR
                    Me.PlineFillColor = Me.GetColorRgb(120)          'BGR
                    Me.PlineFillPattern = Me.Bytes(118)
                    Me.PlinePointCount = 0
                    ' There are at most 26 points: X words start at byte 6 and Y words at byte 56,
                    ' each two bytes apart.
                    For i As Integer = 0 To 25
                        ' ----- Read in the point values (which are stored in two tables)
                        Me.PlinePoints(i, 0) = Me.GetWord(6 + (i * 2))
                        Me.PlinePoints(i, 1) = Me.GetWord(56 + (i * 2))
                        ' ----- If the point is 0,0 and we've already read points in, assume the end of our list
                        If Me.PlinePointCount >= 2 AndAlso Me.PlinePoints(i, 0) = 0 AndAlso Me.PlinePoints(i, 1) = 0 Then Exit For
                        Me.PlinePointCount += 1
                    Next

                Case SsfBlockType.Text
                    ' --- 50-TEXT BLOCK      - Yes - Yes
                    If (Me.X <> Me.GetWord(262)) Then Me.ErrorMessage &= "X Mismatch (&H106 = " & Me.GetWord(262) & "); "
                    If (Me.Y <> Me.GetWord(264)) Then Me.ErrorMessage &= "Y Mismatch (&H108 = " & Me.GetWord(264) & "); "
                    Me.X2 = Me.GetWord(266)
                    Me.Y2 = Me.GetWord(268)
                    ' Both rectangles span the same scaled corners and are fixed at parse time.
                    Me.TextRectangleScaled = Me.RectangleFromXY(Me.XScaled, Me.YScaled, Me.X2Scaled, Me.Y2Scaled)
                    Me.BorderRectangleScaled = Me.RectangleFromXY(Me.XScaled, Me.YScaled, Me.X2Scaled, Me.Y2Scaled)
                    Me.Text = Me.GetText(6, 255)
                    ' Byte 270 packs the border width in its high nibble and the style in its low
                    ' nibble, the reverse of StandardTextPoint's byte 182.
                    Me.BorderWidth = Me.GetHighNibble(270)
                    Me.BorderStyle = Me.GetLowNibble(270)
                    Me.TextAlignment = Me.Bytes(271)
                    Me.BorderColor = Me.GetColorRgb(272)                'BGR
                    Me.BackColor = Me.GetColorRgb(276)                  'BGR
                    Me.TextColor = Me.GetColorRgb(280)                  'BGR
                    Me.FontSize = Me.FontSizeToPoints(Me.GetWord(284))  'font size in twips (1440/inch)
                    Me.ParseBlockFontStyle(292)                  'Word & for bold or Word | for italic
                    Me.FontName = Me.GetText(302, 32)           ''' Range may need to be expanded

                Case SsfBlockType.SimpleText
                    ' --- 55-SIMPLE TEXT     - Yes - No
                    Me.Text = Me.GetText(6, 255)
                    ' The converted size is cut to 60% and narrowed half-to-even; a word of 20
                    ' gives 12, and a word of 65516 gives 20 / 1.333 = 15, then 9.
                    Me.FontSize = CInt(Me.FontSizeToPoints(Me.GetWord(92)) * 0.6)   'font size in twips (1440/inch)
                    Me.TextColor = Me.GetColorRgb(88)                   'BGR

                Case SsfBlockType.MonitorScreenLink, SsfBlockType.TrendGraph, SsfBlockType.ExecuteProgram
                    ' --- 70-MONITOR SCREEN LINK - Yes - No
                    Me.LinkCommand = Me.GetText(6, 50)
                    ' The link, trend and execute-program types share this layout; the command
                    ' text is up to 50 bytes from offset 6, and the button bitmap name is up to 12
                    ' bytes from offset 65.
                    Me.ButtonIsInvisible = (Me.Bytes(79) <> 0)
                    Me.ButtonBitmapName = Me.GetText(65, 12)
                    Me.ButtonBitmapBestFit = (Me.Bytes(78) <> 0)
                    If (Me.X <> Me.GetWord(57)) Then Me.ErrorMessage &= "X Mismatch (&H39 = " & Me.GetWord(57) & "); "
                    If (Me.Y <> Me.GetWord(59)) Then Me.ErrorMessage &= "Y Mismatch (&H3B = " & Me.GetWord(59) & "); "
                    Me.X2 = Me.GetWord(61)
                    Me.Y2 = Me.GetWord(63)
                    Me.ButtonRectangleScaled = Me.RectangleFromXY(Me.XScaled, Me.YScaled, Me.X2Scaled, Me.Y2Scaled)
                    ' The text rectangle comes from its own four words at bytes 96-103, not from
                    ' the block corners, scaled here and rounded on narrowing.
                    Me.TextRectangleScaled = Me.RectangleFromXY(Me.GetWord(96) * Me.SsfFile.DestScaleFactor,
                                                    Me.GetWord(98) * Me.SsfFile.DestScaleFactor,
                                                    Me.GetWord(100) * Me.SsfFile.DestScaleFactor,
                                                    Me.GetWord(102) * Me.SsfFile.DestScaleFactor)
                    Me.Text = Me.GetText(104, 40)
                    Me.TextAlignment = SsfTextAlignment.Center
                    Me.TextColor = Me.GetColorRgb(146)                  'BGR
                    Me.FontSize = Me.FontSizeToPoints(Me.GetWord(150))   'font size in twips (1440/inch)
                    Me.ParseBlockFontStyle(158)                  'This is a single non-bold/italic value, not a Word&|
                    Me.FontName = Me.GetText(168, 32)           ''' Range may need to be expanded
                    Me.BorderRectangleScaled = Me.RectangleFromXY(Me.GetWord(216) * Me.SsfFile.DestScaleFactor,
                                                      Me.GetWord(218) * Me.SsfFile.DestScaleFactor,
                                                      Me.GetWord(220) * Me.SsfFile.DestScaleFactor,
                                                      Me.GetWord(222) * Me.SsfFile.DestScaleFactor)
                    Me.BorderColor = Me.GetColorRgb(227)                'BGR
                    ' Both border values are low nibbles, of bytes 225 and 224.
                    Me.BorderWidth = Me.GetLowNibble(225)
                    Me.BorderStyle = Me.GetLowNibble(224)
                    Me.BackColor = Me.GetColorRgb(231)                 'BGR

                Case SsfBlockType.StandardTextPoint
                    ' --- 75-STANDARD TEXT POINT - Yes - Yes
                    If (Me.X <> Me.GetWord(183)) Then Me.ErrorMessage &= "X Mismatch (&HB7 = " & Me.GetWord(183) & "); "
                    If (Me.Y <> Me.GetWord(185)) Then Me.ErrorMessage &= "Y Mismatch (&HB9 = " & Me.GetWord(185) & "); "
                    Me.X2 = Me.GetWord(187)
                    Me.Y2 = Me.GetWord(189)
                    Me.PointDescriptor = Me.GetText(6, 33)
                    Me.PointVerboseName = Me.GetText(39, 50)
                    Me.PointPhysicalName = Me.GetText(90, 50)
                    Me.PointType = Me.GetText(141, 11)
                    Me.PointAttribute = Me.GetText(152, 30)
                    Me.TextColor = Me.GetColorRgb(199)                  'BGR
                    Me.FontSize = Me.FontSizeToPoints(Me.GetWord(207)) 'font size in twips (1440/inch)
                    Me.ParseBlockFontStyle(215)
                    Me.FontName = Me.GetText(225, 32)           ''' Range may need to be expanded
                    Me.BorderColor = Me.GetColorRgb(191)                'BGR
                    Me.BorderWidth = Me.GetLowNibble(182)
                    ' Byte 182 gives the width from its low nibble and the style from its high
                    ' nibble.
                    Me.BorderStyle = Me.GetHighNibble(182)
                    Me.BackColor = Me.GetColorRgb(195)                  'BGR
                    Me.BorderRectangleScaled = Me.RectangleFromXY(Me.XScaled, Me.YScaled, Me.X2Scaled, Me.Y2Scaled)
                    Me.OverrideColor = Me.GetColorRgb(203)
                    Me.HighSPDisable = (Me.Bytes(257) = 1)
                    ' The high and low setpoints each hold a value and a return value eight bytes
                    ' apart, followed by a color.
                    Me.HighSPValue = Me.GetDouble(260)
                    Me.HighSPReturnValue = Me.GetDouble(268)
                    Me.HighSPColor = Me.GetColorRgb(276)
                    Me.LowSPDisable = (Me.Bytes(280) = 1)
                    Me.LowSPValue = Me.GetDouble(283)
                    Me.LowSPReturnValue = Me.GetDouble(291)
                    Me.LowSPColor = Me.GetColorRgb(299)
                    Me.TextRectangleScaled = Me.RectangleFromXY(Me.XScaled, Me.YScaled, Me.X2Scaled, Me.Y2Scaled)
                    ' The text is a fixed placeholder, centred in the block rectangle.
                    Me.Text = "-DATA-"
                    Me.TextAlignment = SsfTextAlignment.Center

                Case SsfBlockType.DigitalBitmap
                    ' --- 90-DIGITAL BITMAP  - Yes - Yes
                    If (Me.X <> Me.GetWord(182)) Then Me.ErrorMessage &= "X Mismatch (&HB6 = " & Me.GetWord(182) & "); "
                    If (Me.Y <> Me.GetWord(184)) Then Me.ErrorMessage &= "Y Mismatch (&HB8 = " & Me.GetWord(184) & "); "
                    Me.X2 = Me.GetWord(186)
                    Me.Y2 = Me.GetWord(188)
                    Me.PointDescriptor = Me.GetText(6, 33)
                    Me.PointVerboseName = Me.GetText(39, 50)
                    Me.PointPhysicalName = Me.GetText(90, 50)
                    Me.PointType = Me.GetText(141, 11)
                    Me.PointAttribute = Me.GetText(152, 30)
                    ' Slot i reads a condition of up to 10 bytes from 192 + 11*(i-1) and a file
                    ' name of up to 12 bytes from 247 + 13*(i-1); slot 2, for example, uses 203
                    ' and 260.
                    For i As Integer = 1 To 4
                        Me.DigitalBitmapConditions(i) = Me.GetText(192 + ((i - 1) * 11), 10)
                        Me.DigitalBitmapFileNames(i) = Me.GetText(247 + ((i - 1) * 13), 12)
                    Next
                    Me.DigitalBitmapDefaultFileName = Me.GetText(299, 12)
                    Me.DigitalBitampScaleType = Me.Bytes(190)

                Case SsfBlockType.AnalogBitmap
                    ' --- 100-ANALOG BITMAP  - Yes - Yes
                    If (Me.X <> Me.GetWord(182)) Then Me.ErrorMessage &= "X Mismatch (&HB6 = " & Me.GetWord(182) & "); "
                    If (Me.Y <> Me.GetWord(184)) Then Me.ErrorMessage &= "Y Mismatch (&HB8 = " & Me.GetWord(184) & "); "
                    Me.X2 = Me.GetWord(186)
                    Me.Y2 = Me.GetWord(188)
                    Me.PointDescriptor = Me.GetText(6, 33)
                    Me.PointVerboseName = Me.GetText(39, 50)
                    Me.PointPhysicalName = Me.GetText(90, 50)
                    Me.PointType = Me.GetText(141, 11)
                    Me.PointAttribute = Me.GetText(152, 30)
                    For i As Integer = 1 To 4
                        ' Slot i reads its maximum at 207 + 4*(i-1), its minimum at 223 + 4*(i-1)
                        ' and its file name at 239 + 13*(i-1); slot 2 uses 211, 227 and 252.
                        Me.AnalogBitmapMinValues(i) = Me.GetSingle(223 + ((i - 1) * 4))
                        Me.AnalogBitmapMaxValues(i) = Me.GetSingle(207 + ((i - 1) * 4))
                        Me.AnalogBitmapFileNames(i) = Me.GetText(239 + ((i - 1) * 13), 12)
                    Next
                    Me.AnalogBitmapUnderRangeFileName = Me.GetText(299, 12)
                    ' The over-range name is read from offset 192, ahead of the value tables; the
                    ' under-range name is read from 299, the same offset DigitalBitmap uses for
                    ' its default file.
                    Me.AnalogBitmapOverRangeFileName = Me.GetText(192, 12)
                    Me.AnalogBitampScaleType = Me.Bytes(190)

                Case SsfBlockType.GraduatedFill
                    ' --- 110-GRADUATED FILL - Yes - No
                    If (Me.X <> Me.GetWord(182)) Then Me.ErrorMessage &= "X Mismatch (&HB6 = " & Me.GetWord(182) & "); "
                    If (Me.Y <> Me.GetWord(184)) Then Me.ErrorMessage &= "Y Mismatch (&HB8 = " & Me.GetWord(184) & "); "
                    Me.X2 = Me.GetWord(186)
                    Me.Y2 = Me.GetWord(188)
                    Me.PointDescriptor = Me.GetText(6, 33)
                    Me.PointVerboseName = Me.GetText(39, 50)
                    Me.PointPhysicalName = Me.GetText(90, 50)
                    Me.PointType = Me.GetText(141, 11)
                    Me.PointAttribute = Me.GetText(152, 30)
                    Me.GraduatedFillDisableScale = (Me.Bytes(264) = 1)
                    ' As with the link types, the border rectangle comes from its own words at
                    ' 216-223, scaled and rounded on narrowing.
                    Me.BorderRectangleScaled = Me.RectangleFromXY(Me.GetWord(216) * Me.SsfFile.DestScaleFactor,
                                                                  Me.GetWord(218) * Me.SsfFile.DestScaleFactor,
                                                                  Me.GetWord(220) * Me.SsfFile.DestScaleFactor,
                                                                  Me.GetWord(222) * Me.SsfFile.DestScaleFactor)
                    Me.BorderColor = Me.GetColorRgb(190)                 'BGR
                    ' The width is fixed at 1 rather than read from the block; only the style
                    ' comes from byte 331.
                    Me.BorderWidth = 1
                    Me.BorderStyle = Me.GetLowNibble(331)
                    Me.BackColor = Me.GetColorRgb(194)                   'BGR
                    Me.TextColor = Me.GetColorRgb(206)                   'BGR
                    Me.FontSize = Me.FontSizeToPoints(Me.GetWord(214)) 'font size in twips (1440/inch)
                    Me.ParseBlockFontStyle(222)
                    Me.FontName = Me.GetText(232, 32)
                    Me.HighSPDisable = (Me.Bytes(285) = 1)
                    Me.HighSPValue = Me.GetDouble(288)
                    Me.HighSPReturnValue = Me.GetDouble(296)
                    Me.HighSPColor = Me.GetColorRgb(304)                 'BGR
                    Me.LowSPDisable = (Me.Bytes(308) = 1)
                    Me.LowSPValue = Me.GetDouble(311)
                    Me.LowSPReturnValue = Me.GetDouble(319)
                    Me.LowSPColor = Me.GetColorRgb(327)                  'BGR

                    Me.GraduatedFillTextBackgroundColor = Me.GetColorRgb(210)   '-- dark green [130,135,17]  =130,132,17
                    Me.GraduatedFillValueColor = Me.GetColorRgb(198)            '-- bright green [97,207,0]
                    Me.GraduatedFillSeparatorColor = Me.GetColorRgb(202)        '-- gray [214,214,214]
                    ' The limits are read with GetDouble, so the min/max at 265 and 273 follow its
                    ' near-zero rule.
                    Me.GraduatedFillMaxValue = Me.GetDouble(265)                              ' 23 [39,0,0,128]      32 bit Real Number
                    Me.GraduatedFillMinValue = Me.GetDouble(273)                              ' 19 [0,0,0,0]         32 bit Real Number
                    Me.GraduatedFillDivisions = Me.Bytes(281)                                ' 16
                    Me.GraduatedFillDecimal = Me.Bytes(283)                                  ' 32   0x20 = fixed location of decimal point

                ' Unrecognised types keep only X, Y and the raw BlockType.
                Case Else
                    ' --- We don't know the block
                    Me.BlockIsKnown = False

            End Select

            ' ------------------------------------------------------
            ' --- Use some defaults if needed
            ' ------------------------------------------------------
            If Me.FontName = String.Empty Then
                ' VB treats Nothing as equal to String.Empty here, so every block whose branch
                ' sets no font name, lines and bitmaps included, gets Arial with bold and italic
                ' cleared.
                Me.FontName = "Arial"
                Me.FontBold = False
                Me.FontItalic = False
                Me.FontSizeScaledMinimum = 7
            ElseIf Me.FontName = "MS Sans Serif" Then
                ' Other named fonts leave the minimum at 0, so FontSizeScaled falls back to its
                ' intMinFontSize argument.
                Me.FontSizeScaledMinimum = 9
            End If

        End Sub

        ''' <summary>
        ''' Words under 100 are taken as points directly.
        ''' </summary>
        Public Function FontSizeToPoints(ByVal intFontSizeWord As Integer) As Integer
            ' ----------------------------------------------------------------------------
            If intFontSizeWord < 100 Then
                Return intFontSizeWord
            Else
                Dim intTwips As Integer = 65536 - intFontSizeWord
                ' Larger words are read as a 16-bit negative count: 65536 minus the word, divided
                ' by 1.333 and rounded half-to-even; 65520 gives 16, then 12.
                Return Math.Round(intTwips / 1.33333333333)
            End If

        End Function

        ''' <summary>
        ''' Reads two bold bytes at the offset and one italic byte after them; a pattern that is not
        ''' recognised leaves the flag unchanged and records the bytes in hex in ErrorMessage.
        ''' </summary>
        Public Sub ParseBlockFontStyle(ByVal intByteNumber As Integer)
            ' ----------------------------------------------------------------------
            If (Me.Bytes(intByteNumber) = &HBC AndAlso Me.Bytes(intByteNumber + 1) = &H2) Then
                Me.FontBold = True
            ElseIf (Me.Bytes(intByteNumber) = &H90 AndAlso Me.Bytes(intByteNumber + 1) = &H1) Then
                Me.FontBold = False
            ElseIf (Me.Bytes(intByteNumber) = 0 AndAlso Me.Bytes(intByteNumber + 1) = 0) Then
                Me.FontBold = False
            Else
                Me.ErrorMessage &= "Bold Value Mismatch: " &
                                   "Bytes(" & SwString.StrHex(intByteNumber, 3) & ") = " & SwString.StrHex(Me.Bytes(intByteNumber), 2) & ", " &
                                   "Bytes(" & SwString.StrHex((intByteNumber + 1), 3) & ") = " & SwString.StrHex(Me.Bytes(intByteNumber + 1), 2) & "; "
            End If

            ' Only 0, 1 and &HFF are recognised, with 1 and &HFF both meaning italic.
            If Me.Bytes(intByteNumber + 2) = 0 Then
                Me.FontItalic = False
            ElseIf Me.Bytes(intByteNumber + 2) = &HFF Or Me.Bytes(intByteNumber + 2) = &H1 Then
                Me.FontItalic = True
            Else
                Me.ErrorMessage &= "Italic Value Mismatch: " &
                                   "Bytes(" & SwString.StrHex((intByteNumber + 2), 3) & ") = " & SwString.StrHex(Me.Bytes(intByteNumber + 2), 2) & "; "
            End If

        End Sub


        ''' <summary>
        ''' An Unused block returns an empty string, and so does a block with more than one matching
        ''' row, which also sets strError; otherwise the method returns a single UPDATE or INSERT
        ''' statement.
        ''' </summary>
        Public Function GetSqlInsertUpdateCommand(ByVal strTableName As String,
                                                  ByVal sigManager As VeltaLiaSignalSystemManager, ByVal dvMonitorFileBlocks As DataView, ByRef strError As String) As String
            ' Sub - Modified 2007-07-17
            ' ----------------------------------------------------------------------------
            Dim sql As New System.Text.StringBuilder
            Dim strParamText, strParamFileName As String
            Dim strDescriptor, strPanelAddress, strPointPhysicalFullName As String

            ' --- Ignore unused blocks
            If Me.BlockType = SsfBlockType.Unused Then Return String.Empty

            ' --- Get Text, FileName and PointDescriptor according to block type
            strDescriptor = String.Empty
            strParamText = String.Empty
            strParamFileName = String.Empty
            ' Only the four point types set a descriptor, so only they trigger the project tree
            ' lookups; an Unknown block records placeholder text.
            Select Case Me.BlockType
                Case SsfBlockType.Unknown
                    strParamText = "Unknown Block Type"

                Case SsfBlockType.Bitmap
                    strParamFileName = Me.BitmapName

                Case SsfBlockType.Text
                    strParamText = Me.Text

                Case SsfBlockType.MonitorScreenLink, SsfBlockType.ExecuteProgram, SsfBlockType.TrendGraph
                    strParamText = Me.Text
                    strParamFileName = Me.LinkCommand

                Case SsfBlockType.DigitalBitmap
                    strParamFileName = Me.DigitalBitmapDefaultFileName
                    strDescriptor = Me.PointDescriptor

                Case SsfBlockType.AnalogBitmap
                    strParamFileName = Me.AnalogBitmapUnderRangeFileName
                    strDescriptor = Me.PointDescriptor

                Case SsfBlockType.StandardTextPoint
                    strDescriptor = Me.PointDescriptor

                Case SsfBlockType.GraduatedFill
                    strDescriptor = Me.PointDescriptor

            End Select

            ' --- Get the Panel Address
            strPanelAddress = String.Empty
            strPointPhysicalFullName = String.Empty
            ' When a lookup fails, both columns get a readable placeholder instead of being left
            ' empty.
            If strDescriptor <> String.Empty Then
                Dim strPointError As String = String.Empty
                ' Messages from the point lookup go to a local variable that is not returned,
                ' while the panel lookup is given the caller's strError.
                Dim pi As VeltaLiaSignalProjectTree.PointInfo = sigManager.ProjectTree.FindPointInfoByDescriptor(strDescriptor, strPointError)
                If pi Is Nothing Then
                    strPanelAddress = "(Point Descriptor not found)"
                    strPointPhysicalFullName = "(Point Descriptor not found)"
                Else
                    strPointPhysicalFullName = pi.PointPhysicalFullName
                    Dim pni As VeltaLiaSignalProjectTree.PanelInfo = sigManager.ProjectTree.FindPanelInfo(pi, strError)
                    If pni Is Nothing Then
                        strPanelAddress = "(Panel '" & pi.PanelID & "' not found)"
                    Else
                        strPanelAddress = pni.PanelAddress
                    End If
                End If
            End If

            ' --- If a MonitorFileBlocks dataview was given, then check to see if a record for this file and block number
            '     already exists and if so, then generate an SQL UPDATE command instead of an INSERT command
            Dim intID As Integer = 0
            ' Without a DataView, the method always produces an INSERT.
            If Not dvMonitorFileBlocks Is Nothing Then
                ' Single quotes in the file name are doubled for the filter literal; the filter
                ' stays on the caller's DataView after the method returns.
                dvMonitorFileBlocks.RowFilter = "SsfFileName = '" & Replace(SwFile.FileSpecFileName(Me.SsfFile.FileNameFullPath), "'", "''") & "' AND SsfBlockNumber = " & Me.BlockNumber
                If dvMonitorFileBlocks.Count > 1 Then
                    strError = "There are " & dvMonitorFileBlocks.Count & " records for " & SwFile.FileSpecFileName(Me.SsfFile.FileNameFullPath) & "[" & Me.BlockNumber & "]"
                    Return sql.ToString
                ElseIf dvMonitorFileBlocks.Count = 1 Then
                    ' An ID of 0 from this row still leads to INSERT, because UPDATE requires
                    ' intID > 0.
                    intID = Aldenor.Data.SwDataRow.GetIntegerValue(dvMonitorFileBlocks.Item(0).Row, "ID", 0, 0)
                End If
            End If

            ' --- Generate the SQL command
            If intID > 0 Then
                ' BlockType.ToString stores the enum member name, such as StandardTextPoint,
                ' rather than the number; in both statements only the last StrSqlParam call passes
                ' True as its second argument.
                sql.Append("UPDATE " & strTableName &
                           " SET " &
                           "SsfBlockType = " & SwString.StrSqlParam(Me.BlockType.ToString, False) &
                           "X = " & SwString.StrSqlParam(Me.X.ToString, False) &
                           "Y = " & SwString.StrSqlParam(Me.Y.ToString, False) &
                           "Width = " & SwString.StrSqlParam(Me.Width.ToString, False) &
                           "Height = " & SwString.StrSqlParam(Me.Height.ToString, False) &
                           "XScaled = " & SwString.StrSqlParam(Me.XScaled.ToString, False) &
                           "YScaled = " & SwString.StrSqlParam(Me.YScaled.ToString, False) &
                           "WidthScaled = " & SwString.StrSqlParam(Me.WidthScaled.ToString, False) &
                           "HeightScaled = " & SwString.StrSqlParam(Me.HeightScaled.ToString, False) &
                           "PointDescriptor = " & SwString.StrSqlParam(strDescriptor, False) &
                           "IsPoint = " & SwString.StrSqlParam(Me.BlockIsPoint, False, True) &
                           "PanelAddress = " & SwString.StrSqlParam(strPanelAddress, False) &
                           "PointPhysicalFullName = " & SwString.StrSqlParam(strPointPhysicalFullName, False) &
                           "BlockHasBadSize = " & SwString.StrSqlParam(Me.BlockHasBadSize, False, True) &
                           "BlockParamText = " & SwString.StrSqlParam(strParamText, False) &
                           "BlockParamFileName = " & SwString.StrSqlParam(strParamFileName, True) &
                           "WHERE ID = " & intID.ToString)
            Else
                ' The column list and the value calls run in the same order; the file name is
                ' stored without its path, via SwFile.FileSpecFileName.
                sql.Append("INSERT INTO " & strTableName &
                           " (SsfFileName,SsfBlockNumber,SsfBlockType" &
                           ",X,Y,Width,Height,XScaled,YScaled,WidthScaled,HeightScaled" &
                           ",PointDescriptor,IsPoint,PanelAddress,PointPhysicalFullName" &
                           ",BlockHasBadSize,BlockParamText,BlockParamFileName) VALUES (" &
                           SwString.StrSqlParam(SwFile.FileSpecFileName(Me.SsfFile.FileNameFullPath), False) &
                           SwString.StrSqlParam(Me.BlockNumber.ToString, False) &
                           SwString.StrSqlParam(Me.BlockType.ToString, False) &
                           SwString.StrSqlParam(Me.X.ToString, False) &
                           SwString.StrSqlParam(Me.Y.ToString, False) &
                           SwString.StrSqlParam(Me.Width.ToString, False) &
                           SwString.StrSqlParam(Me.Height.ToString, False) &
                           SwString.StrSqlParam(Me.XScaled.ToString, False) &
                           SwString.StrSqlParam(Me.YScaled.ToString, False) &
                           SwString.StrSqlParam(Me.WidthScaled.ToString, False) &
                           SwString.StrSqlParam(Me.HeightScaled.ToString, False) &
                           SwString.StrSqlParam(strDescriptor, False) &
                           SwString.StrSqlParam(Me.BlockIsPoint, False, True) &
                           SwString.StrSqlParam(strPanelAddress, False) &
                           SwString.StrSqlParam(strPointPhysicalFullName, False) &
                           SwString.StrSqlParam(Me.BlockHasBadSize, False, True) &
                           SwString.StrSqlParam(strParamText, False) &
                           SwString.StrSqlParam(strParamFileName, True) &
                           ")")
            End If

            ' --- Return the SQL command
            Return sql.ToString

        End Function

    End Class

End Namespace
