' Builds Gx display objects on a generated page from signal SSF blocks: text for standard text
' points, a boolean image pair for digital bitmaps, a float with value-range images for analog
' bitmaps, and a bar graph for graduated fills. Each builder gets a linkable point for the block
' from GetLinkablePointFromSignalSsfBlock and creates the Gx element under the page. It then binds
' that element to the point's statusOutput, either straight from a setpoint's ES element or after
' making a device or SSF point linkable from the station's ES logic. The bitmap builders share one
' image list through AddOrGet and refer to images by a station-relative path. Problems are
' reported by returning a LinkablePoint that carries a report code and note, not by throwing. The
' file also holds the parameter and flag types and the LCM point info list that decide logging and
' setpoint handling.
Imports Aldenor.Office.SwExcel
Imports Aldenor.Qt.Compiler
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Types
Imports Aldenor.Types
Imports Aldenor.Data
Imports System.Collections.Generic
Imports Aldenor.Interop
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Signal

Namespace Compiler
Partial Public Class VeltaLiaCompilerAsdGcmToUnc

#Region " Signal Monitor Screens "

  Partial Public Class Signal

    ''' <summary>
    ''' Returns the linkable point the new Gx text was bound to. The point's format and flags are
    ''' adjusted first, and CreateGxTextLinkedToLinkablePoint then consumes them.
    ''' </summary>
    Public Shared Function CreateGxTextForStandardTextPoint(ByVal pmcParams As VeltaLiaCompilerParameters, _
                                                            ByVal xmlGxPage As Global.System.Xml.XmlElement, _
                                                            ByVal strGxTextName As String, _
                                                            ByVal block As VeltaLiaSignalSsfBlock, _
                                                            ByVal sigMonitorFile As VeltaLiaSignalMonitorScreen, _
                                                            ByVal xmlEsLogic As Global.System.Xml.XmlElement, _
                                                            ByVal stationEs As VeltaLiaNiagaraDeviceNode) _
                                              As VeltaLiaCompilerLinkablePoints.LinkablePoint
      Dim linkPoint As VeltaLiaCompilerLinkablePoints.LinkablePoint = GetLinkablePointFromSignalSsfBlock(pmcParams, _
                                                                                                    block, _
                                                                                                    sigMonitorFile)
      Dim gxTextParams As VeltaLiaNiagaraXmlFile.Gx.GxTextParams = SignalSsfTextBlockToGxTextParams(block, _
                                                                                                strGxTextName, _
                                                                                                pmcParams.ScreenGenerator.GxTextFontName, _
                                                                                                pmcParams.ScreenGenerator.GxTextFontSize)

      ' Logging starts from the screen-wide setting, and the checks below can only turn it off,
      ' never back on.
      linkPoint.CreateLog = pmcParams.CreateLogsForSignalScreens

      Dim signalLcmPointInfo As Compiler.VeltaLiaCompilerAsdGcmToUnc.SignalLcmPointInfo
      ' Returns Nothing when no LCM point has this descriptor, and in that case neither of the two
      ' LCM checks below applies.
      signalLcmPointInfo = pmcParams.SignalLcmPoints.FindByPointDescriptor(block.PointDescriptor)

      ' A matching LCM entry overrides the screen setting only when it disables logging.
      If signalLcmPointInfo IsNot Nothing AndAlso (Not signalLcmPointInfo.CreateLog) Then linkPoint.CreateLog = False

      ' Don't log points in monitor screen if chasing LCM for GCM in Serial
      If pmcParams.GenerateGcmAsSerial Then linkPoint.CreateLog = False

      ' PollOnDemand is also the default PollType of SignalLcmPointInfo, so any matching entry
      ' left at its default marks the point as an LCM setpoint.
      If signalLcmPointInfo IsNot Nothing AndAlso signalLcmPointInfo.PollType = VeltaLiaPollType.PollOnDemand Then linkPoint.IsLcmSetpoint = True

      ' A grid size of zero or less leaves the position exactly as scaled from the block.
      If pmcParams.PmcStyle.PmcGxTextBoxSnapToGrid > 0 Then
        gxTextParams.X = SwInteger.RoundToGrid(gxTextParams.X, pmcParams.PmcStyle.PmcGxTextBoxSnapToGrid)
        gxTextParams.Y = SwInteger.RoundToGrid(gxTextParams.Y, pmcParams.PmcStyle.PmcGxTextBoxSnapToGrid)
      End If

      ' This is applied before the Gx text is created, so the generated states show the
      ' re-capitalised active and inactive text.
      If pmcParams.PmcStyle.PmcActiveInactiveTextInitialCaps Then
        linkPoint.FormatInfo.ActiveText = SwString.StrInitCaps(linkPoint.FormatInfo.ActiveText)
        linkPoint.FormatInfo.InactiveText = SwString.StrInitCaps(linkPoint.FormatInfo.InactiveText)
      End If

      linkPoint.CreateGxTextLinkedToLinkablePoint(pmcParams, _
                                                  gxTextParams, _
                                                  xmlGxPage, _
                                                  xmlEsLogic, _
                                                  stationEs)
      Return linkPoint
    End Function


    ''' <summary>
    ''' Copies the block's scaled geometry, colours, border and font style. The font name and size
    ''' come from the caller, which passes the screen generator settings, not values from the block.
    ''' </summary>
    Private Shared Function SignalSsfTextBlockToGxTextParams(ByVal block As VeltaLiaSignalSsfBlock, _
                                                             ByVal strNodeName As String, _
                                                             ByVal strFontName As String, _
                                                             ByVal dblFontSize As Double) _
                            As VeltaLiaNiagaraXmlFile.Gx.GxTextParams
      Dim gxTextParams As VeltaLiaNiagaraXmlFile.Gx.GxTextParams = New VeltaLiaNiagaraXmlFile.Gx.GxTextParams(strNodeName, _
                                                                                        block.XScaled, _
                                                                                        block.YScaled, _
                                                                                        String.Empty)
      gxTextParams.Width = block.WidthScaled
      gxTextParams.Height = block.HeightScaled
      gxTextParams.TextColor = block.TextColor
      gxTextParams.BackColor = block.BackColor
      gxTextParams.BorderColor = block.BorderColor
      gxTextParams.BorderWidth = block.BorderWidthScaled
      gxTextParams.FontBold = block.FontBold
      gxTextParams.FontItalics = block.FontItalic
      gxTextParams.FontName = strFontName
      gxTextParams.FontSize = dblFontSize
      gxTextParams.TextAlignment = block.TextAlignmentForGxText
      Return gxTextParams
    End Function


    ''' <summary>
    ''' Creates a Gx boolean that shows one image for the on state and one for the off state. Its
    ''' size follows the on image according to the block's scale type, and it returns the bound
    ''' linkable point or an error-coded point.
    ''' </summary>
    Public Shared Function CreateGxBooleanForDigitalBitmap(ByVal pmcParams As VeltaLiaCompilerParameters, _
                                                           ByVal xmlGxPage As Global.System.Xml.XmlElement, _
                                                           ByVal strGxBooleanName As String, _
                                                           ByVal block As VeltaLiaSignalSsfBlock, _
                                                           ByVal sigMonitorScreen As VeltaLiaSignalMonitorScreen, _
                                                           ByVal xmlEsLogic As Global.System.Xml.XmlElement, _
                                                           ByVal stationEs As VeltaLiaNiagaraDeviceNode, _
                                                           ByVal listDigitalBitmaps As VeltaLiaSignalDigitalBitmapImageList) _
                            As VeltaLiaCompilerLinkablePoints.LinkablePoint
      Dim dataRowFound As DataRow
      Dim bitmapOn As VeltaLiaSignalDigitalBitmapImage = Nothing
      Dim bitmapOff As VeltaLiaSignalDigitalBitmapImage = Nothing
      Dim intWidth As Integer
      Dim intHeight As Integer
      Dim intX As Integer
      Dim intY As Integer

      Dim strError As String = String.Empty
      Dim linkPoint As VeltaLiaCompilerLinkablePoints.LinkablePoint = Nothing

      ' When the descriptor is not in the project tree, the method returns an error-coded point
      ' before any Gx object or image entry is created.
      dataRowFound = pmcParams.Signal.SignalSystemManager.ProjectTree.FindPointByDescriptor(block.PointDescriptor, _
                                                                                            strError)
      If dataRowFound Is Nothing Then
        linkPoint = New VeltaLiaCompilerLinkablePoints.LinkablePoint
        linkPoint.PmGenReportCode = VeltaLiaCompilerReportCodes.LinkablePointReportCode.ErrorSignalPointInfoNotFound
        linkPoint.PmGenReportNote = "Unable to find Point Descriptor '" & block.PointDescriptor & "' for Digital Bitmap"
        Return linkPoint
      End If
      ' The point's own on and off state texts are what the bitmap conditions are compared
      ' against.
      Dim sigProjTreePointInfo As New Qt.Node.Devices.Signal.VeltaLiaSignalProjectTree.PointInfo(dataRowFound)

      ' The condition slots run 1 to 4. A condition equal to the point's on text, or to "ON",
      ' picks the on image, and likewise for off; a later matching slot replaces an earlier one.
      ' For example, with PointDigitalOn = "RUN" and conditions ("OFF", "", "RUN", ""), slot 3
      ' gives the on image and slot 1 the off image.
      For i = 1 To 4
        Dim strCondition As String = block.DigitalBitmapConditions(i)
        If strCondition = sigProjTreePointInfo.PointDigitalOn OrElse _
           strCondition = "ON" Then
          bitmapOn = listDigitalBitmaps.AddOrGet(block.DigitalBitmapFileNames(i), _
                                                 block, _
                                                 pmcParams.Signal.SignalSystemManager.DigiBmpFolderWithTrailingSlash)
        ElseIf strCondition = sigProjTreePointInfo.PointDigitalOff OrElse _
               strCondition = "OFF" Then
          bitmapOff = listDigitalBitmaps.AddOrGet(block.DigitalBitmapFileNames(i), _
                                                  block, _
                                                  pmcParams.Signal.SignalSystemManager.DigiBmpFolderWithTrailingSlash)
        ElseIf strCondition = "" Then
          Continue For
        End If
      Next

      ' The path has the form /stations/<station name>/<relative image folder with trailing
      ' slash><destination file name>. For station "S1", folder "img" and file "on.png" it gives
      ' "/stations/S1/img/on.png". It stays empty when no condition chose an image.
      Dim strImageSourceOn As String = String.Empty
      If bitmapOn IsNot Nothing Then
        strImageSourceOn = "/stations/" & stationEs.StationManager.StationName & "/" & _
                           SwString.StrEnsureSuffix(stationEs.PmGenRelativePathForImages, "/", False) & _
                           bitmapOn.DestinationFileName
      End If
      Dim strImageSourceOff As String = String.Empty
      If bitmapOff IsNot Nothing Then
        strImageSourceOff = "/stations/" & stationEs.StationManager.StationName & "/" & _
                            SwString.StrEnsureSuffix(stationEs.PmGenRelativePathForImages, "/", False) & _
                            bitmapOff.DestinationFileName
      End If

      ' The Gx object defaults to the block's scaled rectangle. Only the on image can change it,
      ' and the off image's size is never used.
      intX = block.XScaled
      intY = block.YScaled
      intWidth = block.WidthScaled
      intHeight = block.HeightScaled
      If bitmapOn IsNot Nothing Then
        ' In centred mode the image keeps its native size and is centred in the block. A block 100
        ' wide with a 60-wide image moves X by 20, and an image wider than the block gives a
        ' negative offset, for example (50 - 61) \ 2 = -5.
        Select Case block.ScaleType
          Case VeltaLiaSignalSsfBlock.SsfBitmapScaleType.OneToOneCentered
            intWidth = bitmapOn.SourceBitmapWidth
            intHeight = bitmapOn.SourceBitmapHeight
            intX += (block.WidthScaled - bitmapOn.SourceBitmapWidth) \ 2
            intY += (block.HeightScaled - bitmapOn.SourceBitmapHeight) \ 2

          ' Top-left mode keeps the block's X and Y and only takes the image's native size. Any
          ' other scale type stretches to the block rectangle.
          Case VeltaLiaSignalSsfBlock.SsfBitmapScaleType.OneToOneTopLeft
            intWidth = bitmapOn.SourceBitmapWidth
            intHeight = bitmapOn.SourceBitmapHeight
        End Select
      End If
      Dim xmlGxBooleanBinding As Global.System.Xml.XmlElement = Nothing
      ' The Gx object must exist before linking, because the links below target this element's
      ' "binding" slot.
      Dim xmlGxBoolean As Global.System.Xml.XmlElement = VeltaLiaNiagaraXmlFile.Gx.CreateGxBooleanObject(xmlGxPage, _
                                                                            strGxBooleanName, _
                                                                            intX, _
                                                                            intY, _
                                                                            intWidth, _
                                                                            intHeight, _
                                                                            strImageSourceOn, _
                                                                            strImageSourceOff, _
                                                                            xmlGxBooleanBinding)


      ' The point is fetched only after the Gx object is created, so a lookup that fails here
      ' still leaves the boolean on the page.
      linkPoint = GetLinkablePointFromSignalSsfBlock(pmcParams, _
                                                     block, _
                                                     sigMonitorScreen)

      ' Setpoints bind from their ES setpoint element. Device and SSF block points are first made
      ' linkable from the station ES logic, and the point returned by that call replaces
      ' linkPoint. Any other link type adds no link, and the point is returned as is.
      Select Case linkPoint.LinkType
        Case VeltaLiaCompilerLinkablePoints.LinkablePointLinkTypes.Setpoint
          VeltaLiaNiagaraXmlFile.Links.AddUiLink(linkPoint.Setpoint.PmGenXmlSwSetpointEs, _
                                             "statusOutput", _
                                             xmlGxBoolean, _
                                             "binding")

        Case VeltaLiaCompilerLinkablePoints.LinkablePointLinkTypes.Device, _
             VeltaLiaCompilerLinkablePoints.LinkablePointLinkTypes.SignalSsfBlock
          ' Here logging follows only the screen-wide setting; the LCM and serial overrides used
          ' for text points are not applied.
          linkPoint.CreateLog = pmcParams.CreateLogsForSignalScreens
          linkPoint = linkPoint.MakePointLinkableFromEs(pmcParams, _
                                                        stationEs, _
                                                        xmlEsLogic)
          VeltaLiaNiagaraXmlFile.Links.AddUiLink(linkPoint.PmGenXmlInput, _
                                "statusOutput", _
                                xmlGxBoolean, _
                                "binding")
      End Select

      Return linkPoint
    End Function


    ''' <summary>
    ''' Creates a Gx float that picks an image by value range and returns the bound point. On any
    ''' outcome except a failed descriptor lookup the float is added to the page, even when the
    ''' value later proves not to be analog.
    ''' </summary>
    Public Shared Function CreateGxFloatForAnalogBitmap(ByVal pmcParams As VeltaLiaCompilerParameters, _
                                                        ByVal xmlGxPage As Global.System.Xml.XmlElement, _
                                                        ByVal strGxFloatName As String, _
                                                        ByVal block As VeltaLiaSignalSsfBlock, _
                                                        ByVal sigMonitorScreen As VeltaLiaSignalMonitorScreen, _
                                                        ByVal xmlEsLogic As Global.System.Xml.XmlElement, _
                                                        ByVal stationEs As VeltaLiaNiagaraDeviceNode, _
                                                        ByVal listDigitalBitmaps As VeltaLiaSignalDigitalBitmapImageList) _
                            As VeltaLiaCompilerLinkablePoints.LinkablePoint
      Dim dataRowFound As DataRow
      Dim bitmap As VeltaLiaSignalDigitalBitmapImage
      Dim intWidth As Integer
      Dim intHeight As Integer
      Dim intX As Integer
      Dim intY As Integer

      Dim strError As String = String.Empty
      Dim linkPoint As VeltaLiaCompilerLinkablePoints.LinkablePoint = Nothing

      dataRowFound = pmcParams.Signal.SignalSystemManager.ProjectTree.FindPointByDescriptor(block.PointDescriptor, _
                                                                                            strError)
      If dataRowFound Is Nothing Then
        linkPoint = New VeltaLiaCompilerLinkablePoints.LinkablePoint
        linkPoint.PmGenReportCode = VeltaLiaCompilerReportCodes.LinkablePointReportCode.ErrorSignalPointInfoNotFound
        linkPoint.PmGenReportNote = "Unable to find Point Descriptor '" & block.PointDescriptor & "' for Analog Bitmap"
        Return linkPoint
      End If
      Dim sigProjTreePointInfo As New Qt.Node.Devices.Signal.VeltaLiaSignalProjectTree.PointInfo(dataRowFound)

      intX = block.XScaled
      intY = block.YScaled
      intWidth = block.WidthScaled
      intHeight = block.HeightScaled

      Dim gxFloatParams As New VeltaLiaNiagaraXmlFile.Gx.GxFloatParams(strGxFloatName, _
                                                                   intX, intY, _
                                                                   intWidth, intHeight)
      Dim strImageSourceDefault As String = String.Empty
      bitmap = Nothing
      Dim strImageSource As String
      ' The under-range image covers everything below the minimum, with NaN as the open lower
      ' bound. A minimum of 0 gives the range (NaN, 0).
      If block.AnalogBitmapUnderRangeFileName <> String.Empty Then
        bitmap = listDigitalBitmaps.AddOrGet(block.AnalogBitmapUnderRangeFileName, _
                                             block, _
                                             pmcParams.Signal.SignalSystemManager.DigiBmpFolderWithTrailingSlash)
        strImageSource = "/stations/" & stationEs.StationManager.StationName & "/" & _
                         SwString.StrEnsureSuffix(stationEs.PmGenRelativePathForImages, "/", False) & _
                         bitmap.DestinationFileName
        gxFloatParams.AddRange(Double.NaN, block.AnalogBitmapMinValue, strImageSource)
      End If
      ' The analog slots are 0-based (0 to 3), unlike the 1-based digital conditions. Empty file
      ' names are skipped, and ranges are added in the order under-range, slots 0 to 3,
      ' over-range.
      For i = 0 To 3
        If block.AnalogBitmapFileNames(i) <> String.Empty Then
          bitmap = listDigitalBitmaps.AddOrGet(block.AnalogBitmapFileNames(i), _
                                               block, _
                                               pmcParams.Signal.SignalSystemManager.DigiBmpFolderWithTrailingSlash)
          strImageSource = "/stations/" & stationEs.StationManager.StationName & "/" & _
                           SwString.StrEnsureSuffix(stationEs.PmGenRelativePathForImages, "/", False) & _
                           bitmap.DestinationFileName
          gxFloatParams.AddRange(block.AnalogBitmapMinValues(i), block.AnalogBitmapMaxValues(i), strImageSource)
        End If
      Next
      ' The over-range image covers everything above the maximum, with NaN as the open upper
      ' bound.
      If block.AnalogBitmapOverRangeFileName <> String.Empty Then
        bitmap = listDigitalBitmaps.AddOrGet(block.AnalogBitmapOverRangeFileName, _
                                             block, _
                                             pmcParams.Signal.SignalSystemManager.DigiBmpFolderWithTrailingSlash)
        strImageSource = "/stations/" & stationEs.StationManager.StationName & "/" & _
                         SwString.StrEnsureSuffix(stationEs.PmGenRelativePathForImages, "/", False) & _
                         bitmap.DestinationFileName
        gxFloatParams.AddRange(block.AnalogBitmapMaxValue, Double.NaN, strImageSource)
      End If

      ' bitmap holds the last image added, so the scaling uses the over-range image if there is
      ' one, otherwise the last filled slot or the under-range image. With no images at all, the
      ' float keeps the block rectangle.
      If bitmap IsNot Nothing Then
        Select Case block.ScaleType
          Case VeltaLiaSignalSsfBlock.SsfBitmapScaleType.OneToOneCentered
            gxFloatParams.Width = bitmap.SourceBitmapWidth
            gxFloatParams.Height = bitmap.SourceBitmapHeight
            ' intWidth and intHeight still hold the block size, which is needed because Width and
            ' Height were just overwritten. For a block of 80x40 and a 32x32 image, X moves by 24
            ' and Y by 4.
            gxFloatParams.X += (intWidth - bitmap.SourceBitmapWidth) \ 2
            gxFloatParams.Y += (intHeight - bitmap.SourceBitmapHeight) \ 2

          Case VeltaLiaSignalSsfBlock.SsfBitmapScaleType.OneToOneTopLeft
            gxFloatParams.Width = bitmap.SourceBitmapWidth
            gxFloatParams.Height = bitmap.SourceBitmapHeight
        End Select
      End If


      Dim xmlGxFloatBinding As Global.System.Xml.XmlElement = Nothing
      Dim xmlGxFloat As Global.System.Xml.XmlElement = VeltaLiaNiagaraXmlFile.Gx.CreateGxFloatObject(xmlGxPage, _
                                                                                   gxFloatParams, _
                                                                                   xmlGxFloatBinding)


      linkPoint = GetLinkablePointFromSignalSsfBlock(pmcParams, _
                                                     block, _
                                                     sigMonitorScreen)

      Select Case linkPoint.LinkType
        Case VeltaLiaCompilerLinkablePoints.LinkablePointLinkTypes.Setpoint
          VeltaLiaNiagaraXmlFile.Links.AddUiLink(linkPoint.Setpoint.PmGenXmlSwSetpointEs, _
                                             "statusOutput", _
                                             xmlGxFloat, _
                                             "binding")
        Case VeltaLiaCompilerLinkablePoints.LinkablePointLinkTypes.Device, _
             VeltaLiaCompilerLinkablePoints.LinkablePointLinkTypes.SignalSsfBlock
          linkPoint.CreateLog = pmcParams.CreateLogsForSignalScreens
          ' The linkable point is held in its own variable, so on success this method returns the
          ' point from GetLinkablePointFromSignalSsfBlock, not the one MakePointLinkableFromEs
          ' returned, unlike the boolean and bar graph builders.
          Dim linkPointLinkable As VeltaLiaCompilerLinkablePoints.LinkablePoint = linkPoint.MakePointLinkableFromEs(pmcParams, _
                                                                                                                stationEs, _
                                                                                                                xmlEsLogic)
          Dim linkableType As VeltaLiaEngineeringPointDataType = linkPointLinkable.DataType(pmcParams)
          ' Only an analog value is bound. Any other type replaces the result with an error point,
          ' and the float stays on the page without a binding.
          If linkableType = VeltaLiaEngineeringPointDataType.Analog Then
            VeltaLiaNiagaraXmlFile.Links.AddUiLink(linkPointLinkable.PmGenXmlInput, _
                                  "statusOutput", _
                                  xmlGxFloat, _
                                  "binding")
          Else
            strError = "Unable to link Analog Bitmap object to non-Analog value " & _
                       "(was linked to type '" & linkableType.ToString & "')"
            linkPoint = VeltaLiaCompilerLinkablePoints.LinkablePointError(strError, _
                                                                      VeltaLiaCompilerLinkablePoints.LinkablePointLinkTypes.Error)
            linkPoint.PmGenReportCode = VeltaLiaCompilerReportCodes.LinkablePointReportCode.ErrorSignalAnalogBitmapLinkedToNonAnalogValue
            linkPoint.PmGenReportNote = strError
          End If
      End Select

      Return linkPoint
    End Function

    ''' <summary>
    ''' Creates a Gx bar graph for a graduated fill: the scale is taken from the block's fill
    ''' minimum and maximum, labels are hidden, the background comes from the block colour and the
    ''' bar from the fill colour. No image or scale-type handling applies.
    ''' </summary>
    Public Shared Function CreateGxBarGraphForGraduatedFill(ByVal pmcParams As VeltaLiaCompilerParameters, _
                                                            ByVal xmlGxPage As Global.System.Xml.XmlElement, _
                                                            ByVal strGxBarGraphName As String, _
                                                            ByVal block As VeltaLiaSignalSsfBlock, _
                                                            ByVal sigMonitorScreen As VeltaLiaSignalMonitorScreen, _
                                                            ByVal xmlEsLogic As Global.System.Xml.XmlElement, _
                                                            ByVal stationEs As VeltaLiaNiagaraDeviceNode) _
                            As VeltaLiaCompilerLinkablePoints.LinkablePoint
      Dim dataRowFound As DataRow
      Dim intWidth As Integer
      Dim intHeight As Integer
      Dim intX As Integer
      Dim intY As Integer

      Dim strError As String = String.Empty
      Dim linkPoint As VeltaLiaCompilerLinkablePoints.LinkablePoint = Nothing

      dataRowFound = pmcParams.Signal.SignalSystemManager.ProjectTree.FindPointByDescriptor(block.PointDescriptor, _
                                                                                            strError)
      If dataRowFound Is Nothing Then
        linkPoint = New VeltaLiaCompilerLinkablePoints.LinkablePoint
        linkPoint.PmGenReportCode = VeltaLiaCompilerReportCodes.LinkablePointReportCode.ErrorSignalPointInfoNotFound
        linkPoint.PmGenReportNote = "Unable to find Point Descriptor '" & block.PointDescriptor & "' for Analog Bitmap"
        Return linkPoint
      End If
      Dim sigProjTreePointInfo As New Qt.Node.Devices.Signal.VeltaLiaSignalProjectTree.PointInfo(dataRowFound)

      intX = block.XScaled
      intY = block.YScaled
      intWidth = block.WidthScaled
      intHeight = block.HeightScaled

      Dim gxBarGraphParams As New VeltaLiaNiagaraXmlFile.Gx.GxBarGraphParams(strGxBarGraphName, _
                                                                         intX, intY, _
                                                                         intWidth, intHeight)
      gxBarGraphParams.ShowLabels = False
      gxBarGraphParams.MinValue = block.GraduatedFillMinValue
      gxBarGraphParams.MaxValue = block.GraduatedFillMaxValue
      gxBarGraphParams.BackgroundColor = block.BackColor
      gxBarGraphParams.ForegroundColor = block.GraduatedFillValueColor

      Dim xmlGxBarGraphBinding As Global.System.Xml.XmlElement = Nothing
      Dim xmlGxBarGraph As Global.System.Xml.XmlElement = VeltaLiaNiagaraXmlFile.Gx.CreateGxBarGraphObject(xmlGxPage, _
                                                                                         gxBarGraphParams, _
                                                                                         xmlGxBarGraphBinding)


      linkPoint = GetLinkablePointFromSignalSsfBlock(pmcParams, _
                                                     block, _
                                                     sigMonitorScreen)

      ' Linking follows the same rules as the digital bitmap: setpoints bind directly, while
      ' device and SSF points are made linkable from ES logic and then replace linkPoint.
      Select Case linkPoint.LinkType
        Case VeltaLiaCompilerLinkablePoints.LinkablePointLinkTypes.Setpoint
          VeltaLiaNiagaraXmlFile.Links.AddUiLink(linkPoint.Setpoint.PmGenXmlSwSetpointEs, _
                                             "statusOutput", _
                                             xmlGxBarGraph, _
                                             "binding")
        Case VeltaLiaCompilerLinkablePoints.LinkablePointLinkTypes.Device, _
             VeltaLiaCompilerLinkablePoints.LinkablePointLinkTypes.SignalSsfBlock
          linkPoint.CreateLog = pmcParams.CreateLogsForSignalScreens
          linkPoint = linkPoint.MakePointLinkableFromEs(pmcParams, _
                                                        stationEs, _
                                                        xmlEsLogic)
          VeltaLiaNiagaraXmlFile.Links.AddUiLink(linkPoint.PmGenXmlInput, _
                                "statusOutput", _
                                xmlGxBarGraph, _
                                "binding")
      End Select

      Return linkPoint
    End Function

  End Class

#End Region

End Class

#Region " BuildGcmAsdLogicInUncStation params & flags classes "

  Partial Public Class VeltaLiaCompilerAsdGcmToUnc

    ''' <summary>
    ''' Plain field holder with no defaults, so Flags starts at None (0) and GenerateLcmBlocks at
    ''' False unless the caller sets them.
    ''' </summary>
    Public Class BuildGcmAsdLogicInUncStationParameters
      Public PmcParams As VeltaLiaCompilerParameters
      Public Unc As VeltaLiaNiagaraDeviceNode
      Public Gcm As VeltaLiaGcmDeviceNode
      Public MessageList As SwMessageCollection
      Public PageRootBlock As VeltaLiaAsdBlockNode
      Public Cursor As SwCursor
      Public Flags As BuildGcmAsdLogicInUncStationFlags
      Public GenerateLcmBlocks As Boolean
      Public DisableOssBoXml As Global.System.Xml.XmlElement
    End Class

    ''' <summary>
    ''' The values are distinct bits, so they combine with Or and are tested with And; for example,
    ''' GenerateSetpoints Or GenerateDevices = 5. All (-1) has every bit set, so any And test
    ''' against it succeeds.
    ''' </summary>
    Public Enum BuildGcmAsdLogicInUncStationFlags As Integer
      None = 0
      All = -1
      GenerateSetpoints = 1
      GenerateSchedules = 2
      GenerateDevices = 4
      GenerateLogic = 8
    End Enum

  End Class


#End Region

#Region " SignalLcmPointInfo class "

  Partial Public Class VeltaLiaCompilerAsdGcmToUnc

    ''' <summary>
    ''' Defaults are PollOnDemand with logging off, so an entry found by the text builder that was
    ''' left unchanged disables logging and marks the point as an LCM setpoint.
    ''' </summary>
    Public Class SignalLcmPointInfo

      Public IsValid As Boolean
      Public Exception As String = String.Empty
      Public PointInfo As Node.Devices.Signal.VeltaLiaSignalProjectTree.PointInfo
      Public PanelInfo As Node.Devices.Signal.VeltaLiaSignalProjectTree.PanelInfo
      Public AttributeTableEntry As PmCompilerAsdBlockAttributeTableEntry
      Public Gcm As VeltaLiaGcmDeviceNode
      Public LcmNumber As Integer
      Public XmlLcmBlock As Global.System.Xml.XmlElement
      Public LinkToProperty As String = String.Empty
      Public PollType As VeltaLiaPollType = VeltaLiaPollType.PollOnDemand
      Public CreateLog As Boolean = False


      ''' <summary>
      ''' Reads AttributeTableEntry without a check, so it must be set before calling. Only the
      ''' analog, digital and multistate types return True.
      ''' </summary>
      Public Function IsAnalogDigitalOrMultistate() As Boolean

        Select Case AttributeTableEntry.EngineeringPointDataType
          Case VeltaLiaEngineeringPointDataType.Analog : Return True
          Case VeltaLiaEngineeringPointDataType.Digital : Return True
          Case VeltaLiaEngineeringPointDataType.Multistate : Return True
          Case Else : Return False
        End Select

      End Function

    End Class

#End Region

#Region " SignalLcmPointInfoList List class "

    ''' <summary>
    ''' FindByPointDescriptor scans in list order and returns the first entry with an equal
    ''' descriptor, or Nothing. Every entry's PointInfo must be set, because it is read without a
    ''' check.
    ''' </summary>
    Public Class SignalLcmPointInfoList
      Inherits List(Of SignalLcmPointInfo)

      Public Function FindByPointDescriptor(ByVal strPointDescriptor As String) As SignalLcmPointInfo
        For Each pointInfo As SignalLcmPointInfo In Me
          If pointInfo.PointInfo.PointDescriptor = strPointDescriptor Then Return pointInfo
        Next
        Return Nothing
      End Function

    End Class

#End Region

  End Class

End Namespace
