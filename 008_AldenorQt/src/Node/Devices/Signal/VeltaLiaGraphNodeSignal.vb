' Backs a signal-database form's actions: copying each shadowed screen's proof sheet into a
' managed folder, generating Gx pages, and importing a DS list. Gx generation runs in stages. It
' keeps the included screens that name a device, loads Niagara stations for those names, and then,
' for each screen, finds its station, loads the SSF file, builds the page and copies its
' background image. Last come the optional block-database update and station saves, with all
' progress logged to one message collection exported to Excel. The file also holds a cache that
' renders digital bitmap GIFs, a reader that takes a background colour from MONITOR.INF, and a
' monitor-screen record whose list sorts, filters and links screens by SSF file name.
Imports System.Xml
Imports Aldenor.Drawing
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.Node.Screens
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Compiler
Imports Aldenor.Qt.UI.Application

Namespace Node.Devices.Signal

    Partial Public Class VeltaLiaFormSignalDatabase
        Inherits Form

#Region " Generate Screens "

#End Region

#Region " Copy proof sheets "

        ''' <summary>
        ''' Returns the destination path on success. It returns empty both when the source proof
        ''' sheet is absent (strError untouched) and when the folder lookup or copy fails (strError
        ''' set), so callers must test strError, not the return value, to tell a failure from a
        ''' missing sheet.
        ''' </summary>
        Private Function CopyProofSheetToSignalFolder(ByVal screen As VeltaLiaScreenNode, ByRef strError As String) As String
            Dim strSignalFolder As String
            ' strError is passed through ByRef so the folder lookup can report why an empty path
            ' came back.
            strSignalFolder = SignalSystemNode.GetManagedFolderFullPath("_~Proof Sheets", True, True, strError)
            If strSignalFolder = String.Empty Then Return String.Empty
            Dim strSourceFileName As String
            Dim strDestFileName As String
            strSourceFileName = screen.GetManagedFileFullPath("_~Proof Sheet.gif", True)
            If SwFile.FileExists(strSourceFileName) Then
                ' The screen name plus .gif is appended straight to the folder path, so two
                ' screens with the same name target one file, and the copy is made with the
                ' overwrite flag set.
                strDestFileName = strSignalFolder & screen.Name.Value & ".gif"
                strError = SwFile.FileCopy(strSourceFileName, strDestFileName, True)
                If strError <> String.Empty Then Return String.Empty
                Return strDestFileName
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' The progress bar is advanced before each copy, so after an early exit it shows the
        ''' position of the screen that failed.
        ''' </summary>
        Private Sub btnGenerateCollectProofSheets_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGenerateCollectProofSheets.Click

            Dim strError As String = String.Empty

            SwForm.HourglassOn(Me)

            Dim screens As VeltaLiaScreenList = GetShadowedSignalScreens()

            pbGenerateScreensStatus.Value = 0
            pbGenerateScreensStatus.Maximum = screens.Count

            Dim genParams As New VeltaLiaScreenGeneratorParameters(True, True, True, True)

            For Each screen As VeltaLiaScreenNode In screens
                txtGenerateScreenStatus.Text = "Copying Proof Sheet from " & screen.Name.Value & "..."
                SwProgressBar.IncrementValue(pbGenerateScreensStatus)
                Dim strDestFileName As String
                strDestFileName = CopyProofSheetToSignalFolder(screen, strError)
                ' A missing proof sheet leaves strError empty and the loop goes on; only a folder
                ' or copy error stops it.
                If strError <> String.Empty Then Exit For
            Next screen

            SwForm.HourglassOff(Me)
            txtGenerateScreenStatus.Text = String.Empty

            If strError <> String.Empty Then
                MessageBox.Show(strError)
            Else
                MessageBox.Show("Done")
            End If

        End Sub

#End Region

#Region " Generate Gx pages "

        ''' <summary>
        ''' Screen problems found while gathering are logged without stopping the run, while a
        ''' station-load error or any per-screen step failure ends generation; every outcome lands
        ''' in the message log exported at the end.
        ''' </summary>
        Private Sub btnGenerateGxPages_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGenerateGxPages.Click

            Dim strError As String = String.Empty

            SwForm.HourglassOn(Me)

            Dim messages As New SwMessageCollection

            Dim screens As VeltaLiaScreenList = GetShadowedSignalScreens()

            Dim lstDeviceNames As New List(Of String)

            messages.AddMessage("Gathering and verifying screens to generate", SwMessageType.Info, 0, 0)
            Dim lstScreens As New VeltaLiaScreenList
            For Each screen As VeltaLiaScreenNode In screens
                ' Only screens with GxIncludeScreen set are considered. One with no device name is
                ' logged as an error and left out of both lstScreens and lstDeviceNames. A name
                ' can appear several times in lstDeviceNames when screens share a station.
                If screen.GxIncludeScreen.Value Then
                    If screen.GxNiagaraDeviceName.Value = String.Empty Then
                        messages.AddMessage("Screen '" & screen.Name.Value & "': Unable to generate screen; NiagaraDeviceName is not specified", SwMessageType.Error, 1, 0)
                    Else
                        lstScreens.Add(screen)
                        lstDeviceNames.Add(screen.GxNiagaraDeviceName.Value)
                    End If
                End If
            Next

            messages.AddMessage("Loading Niagara Stations", SwMessageType.Info, 0, 0)

            Dim updateMessages As New SwMessageCollection
            ' Stations are loaded only for the gathered device names. Any error in updateMessages
            ' skips the whole else branch: page generation, the block database update and station
            ' saving.
            Dim niagaraDevices As VeltaLiaNiagaraDeviceList = VeltaLiaNiagaraDeviceList.LoadFromGraph(Me.QtNode.ParentProject.ProjectGraph, lstDeviceNames, chkGenerateGxPagesUnloadStations.Checked, True, False, "config-Template.xml", updateMessages)
            messages.AddList(updateMessages, 1)
            If updateMessages.ErrorCount > 0 Then
                strError = "Unable to complete GxPage Generation"
            Else
                pbGenerateScreensStatus.Value = 0
                pbGenerateScreensStatus.Maximum = lstScreens.Count
                ' One compParams object serves every screen, so DeferredLinks collects entries
                ' across the loop and is resolved once after it, while ScreenGenerator.Station is
                ' replaced for each screen.
                Dim compParams As New VeltaLiaCompilerParameters(VeltaLiaGlobals.Current)
                compParams.ScreenGenerator = New VeltaLiaScreenGeneratorParameters(False, True, True, False)
                compParams.NiagaraDevices = niagaraDevices

                messages.AddMessage("Generating GxPages", SwMessageType.Info, 0, 0)
                For Each screen As VeltaLiaScreenNode In lstScreens
                    messages.AddMessage("Generating GxPage for " & screen.SignalMonitorFileName.Value, SwMessageType.Info, 1, 0)
                    txtGenerateScreenStatus.Text = "Generating GxPage for " & screen.SignalMonitorFileName.Value & "..."
                    SwProgressBar.IncrementValue(pbGenerateScreensStatus)
                    ' A station that can't be found ends the loop, with strError filled ByRef by
                    ' FindStationByDeviceName.
                    compParams.ScreenGenerator.Station = compParams.NiagaraDevices.FindStationByDeviceName(screen.GxNiagaraDeviceName.Value, True, strError)
                    If compParams.ScreenGenerator.Station Is Nothing Then Exit For
                    ' The steps run in a fixed order: set SignalSystemNode, load the SSF file,
                    ' create shadow elements from it, then generate the page. Each step ends the
                    ' loop on error.
                    screen.SignalSystemNode = SignalSystemNode
                    ' The load receives both the signal system's source screen width and the
                    ' generator's output width.
                    strError = screen.LoadSignalSsfFile(SignalSystemNode.SourceScreenWidth.Value, compParams.ScreenGenerator.GeneratedScreenWidth)
                    If strError <> String.Empty Then Exit For
                    strError = screen.CreateShadowElementsFromSignalSsfFile()
                    If strError <> String.Empty Then Exit For
                    ' Nothing signals failure with strError set; the returned element isn't used
                    ' further here.
                    Dim gxRootElement As XmlElement = screen.GenerateGxPage(compParams, strError)
                    If gxRootElement Is Nothing Then Exit For
                    'Copy background image to image folder
                    Dim strSourceImageFileName As String = screen.GetManagedFileFullPath("_~Background Image.gif", True)
                    ' The background image goes into the station's local images folder under the
                    ' file name the page refers to, and only after the page has been generated.
                    Dim strDestImageFileName As String = compParams.ScreenGenerator.Station.NiagaraDeviceNode.StationImagesLocalAbsolutePath(True) & screen.PmGenGxPageBackgroundImageFileName
                    strError = SwFile.FileCopy(strSourceImageFileName, strDestImageFileName, True)
                    If strError <> String.Empty Then Exit For
                Next

                ' This runs even when the loop exited early, before the error check below.
                compParams.DeferredLinks.GenerateLinks(compParams)

                ' On error, the optional block database update and station saving are skipped and
                ' control jumps to the cleanup at finished.
                If strError <> String.Empty Then GoTo finished

                If chkGenerateGxPagesUpdateBlockDatabase.Checked Then
                    txtGenerateScreenStatus.Text = "Updating Signal Block Database..."
                    SwForm.DoEvents()
                    messages.AddMessage("Updating Signal Block Database", SwMessageType.Info, 0, 0)
                    ' The update is given every shadowed screen in screens, not only the ones just
                    ' generated.
                    strError = SignalSystemManager.UpdateMonitorFileBlockDatabasePmGenFields(screens, pbGenerateScreensStatus)
                    If strError <> String.Empty Then GoTo finished
                End If
                ' Only stations whose manager is loaded are saved. A save failure is logged for
                ' that device without setting strError, so the remaining stations are still saved.
                If chkGenerateGxPagesSaveStations.Checked Then
                    messages.AddMessage("Saving Niagara Stations", SwMessageType.Info, 0, 0)
                    For Each niagaraDevice As VeltaLiaNiagaraDeviceNode In niagaraDevices
                        If niagaraDevice.StationManager.IsLoaded Then
                            Dim strMessage As String = String.Empty
                            If Not niagaraDevice.SaveStationToLocalFolder(strMessage) Then
                                messages.AddMessage("Unable to save Niagara Station for '" & niagaraDevice.Name.Value & "': " & strMessage, SwMessageType.Error, 1, 0)
                            Else
                                messages.AddMessage(strMessage, SwMessageType.Info, 1, 0)
                            End If
                        End If
                    Next
                End If

            End If

' Reached both by falling through and by GoTo, so the cursor and status text are always restored.
finished:

            SwForm.HourglassOff(Me)
            txtGenerateScreenStatus.Text = String.Empty

            If strError <> String.Empty Then
                messages.AddMessage(strError, SwMessageType.Error, 0, 0)
            End If

            ' The full log, including any final error added just above, is exported.
            messages.ToExcel("", False, True, False)

        End Sub

#End Region

#Region " Import DS List "

        Private Sub btnImportDsList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImportDsList.Click

            SwForm.HourglassOn(Me)

            Dim messages As SwMessageCollection = ImportDsList()

            SwForm.HourglassOff(Me)

            ' ImportDsList can return Nothing, in which case nothing is shown.
            If Not (messages Is Nothing) Then
                Dim strMessageLog As String = messages.GetMessageLog(False, vbCrLf)
                VeltaLiaMessageBox.ShowMessage(strMessageLog)
            End If

        End Sub

#End Region

    End Class

End Namespace

''' <summary>
''' Holds one source bitmap, loaded at construction, with the scale type and scaled block size it is
''' to be rendered at; a non-empty ErrorMessage marks an entry that must not be rendered.
''' </summary>
Public Class VeltaLiaSignalDigitalBitmapImage

    Public SourceBitmapFileName As String = String.Empty
    Public ScaleType As Node.Devices.Signal.VeltaLiaSignalSsfBlock.SsfBitmapScaleType
    Public BlockWidthScaled As Integer
    Public BlockHeightScaled As Integer
    Public SourceBitmap As Bitmap
    Public SourceBitmapWidth As Integer
    Public SourceBitmapHeight As Integer
    Public ErrorMessage As String = String.Empty

    Public Sub New(ByVal strSourceFileName As String, ByVal block As Node.Devices.Signal.VeltaLiaSignalSsfBlock, ByVal strSourcePath As String)
        Dim strError As String = String.Empty
        ' The name is stored upper-cased, which AddOrGet relies on for case-insensitive matching
        ' and which also carries into the output file name.
        SourceBitmapFileName = strSourceFileName.ToUpper
        If strSourceFileName = String.Empty Then ErrorMessage = "No bitmap name was specified"
        Dim strSourceFullFileName As String = SwFile.FileSpecWithTrailingSlash(strSourcePath) & SourceBitmapFileName
        ' On a load failure SourceBitmap stays Nothing and both dimensions stay 0, so
        ' GenerateBitmap returns Nothing for this entry.
        SourceBitmap = SwBitmap.LoadFromFile(strSourceFullFileName, strError)
        If SourceBitmap IsNot Nothing Then
            SourceBitmapWidth = SourceBitmap.Width
            SourceBitmapHeight = SourceBitmap.Height
        Else
            ErrorMessage = "Unable to load bitmap file '" & strSourceFileName & "': " & strError
        End If
        ' The block size and scale type are copied now, so later changes to the block don't affect
        ' this entry.
        BlockWidthScaled = block.WidthScaled
        BlockHeightScaled = block.HeightScaled
        ScaleType = block.ScaleType
    End Sub

    Public Function DestinationFileName() As String
        ' The name is DigiBmp_, the source name as returned by FileSpecWithoutExt, _ and the scale
        ' type; a BestFit entry for a 40 by 20 block then ends in _40_20.gif.
        Dim strDestFileName As String = "DigiBmp_" & SwFile.FileSpecWithoutExt(SourceBitmapFileName) & "_" & ScaleType
        ' Only BestFit output depends on the block size, so only BestFit names carry it.
        ' OneToOneCentered and OneToOneTopLeft produce one file name per source and scale type, even when list
        ' entries differ in block size.
        If ScaleType = Node.Devices.Signal.VeltaLiaSignalSsfBlock.SsfBitmapScaleType.BestFit Then
            strDestFileName &= "_" & BlockWidthScaled & "_" & BlockHeightScaled
        End If
        strDestFileName &= ".gif"
        Return strDestFileName
    End Function

    ''' <summary>
    ''' Returns a new bitmap the caller must dispose. For a scale type other than the three handled,
    ''' or when no source was loaded, it returns Nothing.
    ''' </summary>
    Public Function GenerateBitmap(ByVal strSourcePath As String, ByRef strError As String) As Bitmap

        If SourceBitmap Is Nothing Then Return Nothing

        Dim graph As Graphics = Nothing

        Select Case ScaleType
            Case Node.Devices.Signal.VeltaLiaSignalSsfBlock.SsfBitmapScaleType.BestFit
                Dim bmdest As Bitmap = SwBitmap.CreateBitmap(BlockWidthScaled, BlockHeightScaled, Color.Transparent, Imaging.PixelFormat.Format24bppRgb)
                bmdest.MakeTransparent(Color.Transparent)
                graph = Graphics.FromImage(bmdest)
                ' DrawImage with a target size stretches to fill it without keeping the aspect
                ' ratio: a 100 by 50 source in a 40 by 40 block becomes 40 by 40.
                graph.DrawImage(SourceBitmap, 0, 0, BlockWidthScaled, BlockHeightScaled)
                ' The Graphics object is disposed before the bitmap is returned, while the bitmap
                ' itself stays alive for the caller.
                graph.Dispose()
                Return bmdest
            ' OneToOneCentered and OneToOneTopLeft keep the source pixel size and draw it at the origin without
            ' scaling.
            Case Node.Devices.Signal.VeltaLiaSignalSsfBlock.SsfBitmapScaleType.OneToOneCentered, Node.Devices.Signal.VeltaLiaSignalSsfBlock.SsfBitmapScaleType.OneToOneTopLeft
                Dim bmdest As Bitmap = SwBitmap.CreateBitmap(SourceBitmapWidth, SourceBitmapHeight, Color.Transparent, Imaging.PixelFormat.Format24bppRgb)
                bmdest.MakeTransparent(Color.Transparent)
                graph = Graphics.FromImage(bmdest)
                graph.DrawImageUnscaled(SourceBitmap, 0, 0)
                graph.Dispose()
                Return bmdest
        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' Renders the bitmap, saves it as a GIF under DestinationFileName in the destination folder
    ''' and returns an empty string or a message naming the full path.
    ''' </summary>
    Public Function GenerateGif(ByVal strSourcePath As String, ByVal strDestinationPath As String) As String

        Dim strMessage As String = String.Empty

        Dim bmResized As Bitmap = GenerateBitmap(strSourcePath, strMessage)
        If strMessage <> String.Empty Then Return strMessage

        Dim strDestFullFileName As String = SwFile.FileSpecWithTrailingSlash(strDestinationPath) & DestinationFileName()

        strMessage = SwDrawingCs.SaveBitmapToGif(bmResized, strDestFullFileName)
        ' The bitmap is disposed whether or not the save succeeded.
        If bmResized IsNot Nothing Then bmResized.Dispose()
        If strMessage <> String.Empty Then Return "Unable to save Digital Bitmap image '" & strDestFullFileName & "': " & strMessage

        Return strMessage

    End Function

End Class

''' <summary>
''' Acts as a cache: an entry is identified by source name, scale type and scaled width and height,
''' so each distinct combination is loaded from disk once. One-to-one entries that differ only in
''' block size get separate entries but share a destination file name.
''' </summary>
Public Class VeltaLiaSignalDigitalBitmapImageList
    Inherits List(Of VeltaLiaSignalDigitalBitmapImage)

    Public Function AddOrGet(ByVal strSourceFileName As String, ByVal block As Node.Devices.Signal.VeltaLiaSignalSsfBlock, ByVal strSourcePath As String) As VeltaLiaSignalDigitalBitmapImage
        For Each image As VeltaLiaSignalDigitalBitmapImage In Me
            ' The incoming name is upper-cased to match the stored form.
            If image.SourceBitmapFileName = strSourceFileName.ToUpper AndAlso _
                image.ScaleType = block.ScaleType AndAlso _
                image.BlockWidthScaled = block.WidthScaled AndAlso _
                image.BlockHeightScaled = block.HeightScaled Then
                Return image
            End If
        Next
        ' An entry whose load fails is still added, so later calls with the same key return it,
        ' with its ErrorMessage, instead of retrying the load.
        Dim image2 As New VeltaLiaSignalDigitalBitmapImage(strSourceFileName, block, strSourcePath)
        Me.Add(image2)
        Return image2
    End Function

    ''' <summary>
    ''' Entries with an ErrorMessage are skipped. The first GIF failure stops the loop and is
    ''' returned with a prefix, and files written before it remain.
    ''' </summary>
    Public Function GenerateDigitalBitmapImages(ByVal strSourcePath As String, ByVal strDestPath As String) As String
        Dim strMessage As String = String.Empty
        For Each image As VeltaLiaSignalDigitalBitmapImage In Me
            If image.ErrorMessage = String.Empty Then
                strMessage = image.GenerateGif(strSourcePath, strDestPath)
                If strMessage <> String.Empty Then Exit For
            End If
        Next
        If strMessage <> String.Empty Then strMessage = "Error generating Digital Bitmap images: " & strMessage
        Return strMessage
    End Function

End Class

''' <summary>
''' The constructor builds the MONITOR.INF path and parses at once, discarding the parse message, so
''' callers check MonitorFileFound. If the file can't be loaded, the colour stays at the 192 grey
''' default.
''' </summary>
Public Class VeltaLiaSignalMonitorInfFile

    Public MonitorInfFileName As String = String.Empty
    Public BackgroundColor As Color = Color.FromArgb(192, 192, 192)
    Public StartupFileName As String = String.Empty
    Public MonitorFileFound As Boolean = False

    Public Sub New(ByVal strSignalFolder As String)
        MonitorInfFileName = SwFile.FileSpecWithTrailingSlash(strSignalFolder) & "MONITOR.INF"
        ParseFile()
    End Sub

    Public Function ParseFile() As String
        Dim strMessage As String = String.Empty
        Dim fileData() As Byte = SwFile.BinaryFileLoad(MonitorInfFileName, strMessage)
        If strMessage = String.Empty Then
            MonitorFileFound = True
            ' Masking with 15 keeps the low four bits of the byte at offset 370, giving an index
            ' from 0 to 15.
            Dim intBackgroundColorIndex As Byte = CByte(fileData(370) And 15)
            BackgroundColor = BackgroundColorIndexToColor(intBackgroundColorIndex)
        End If
        Return strMessage
    End Function

    ''' <summary>
    ''' Only indexes 0, 1, 2 and 4 are mapped; any other, such as 3 or 9, returns the default
    ''' Color.Empty, which ParseFile then stores in place of the grey default.
    ''' </summary>
    Public Shared Function BackgroundColorIndexToColor(ByVal intColorIndex As Integer) As Color
        Dim backColor As Color
        Select Case intColorIndex
            Case 0
                backColor = Color.White
            Case 1
                backColor = Color.FromArgb(192, 192, 192)
            Case 2
                backColor = Color.FromArgb(128, 128, 128)
            Case 4
                backColor = Color.Black
        End Select
        Return backColor
    End Function

End Class

Namespace Node.Devices.Signal

    ''' <summary>
    ''' Describes one monitor file: its name, generation options, lookup flags, and the SSF file and
    ''' screen node linked to it.
    ''' </summary>
    Public Class VeltaLiaSignalMonitorScreen

        Public SignalMonitorFileName As String = String.Empty
        Public GenerateScreen As Boolean
        Public GenerateScreenName As String = String.Empty
        Public GenerateToUncName As String = String.Empty
        Public GxTextFontSize As Integer = 0
        Public IsSampleScreen As Boolean = False
        Public IsInFileManager As Boolean = False
        Public SsfFileFound As Boolean = False
        Public FileManagerDescription As String = String.Empty
        Public SignalSystemManager As VeltaLiaSignalSystemManager
        Public SsfFile As VeltaLiaSignalSsfFile = Nothing
        Public QtScreen As VeltaLiaScreenNode = Nothing

        ''' <summary>
        ''' Names are stored upper case, and IsSampleScreenName upper-cases its input before an
        ''' exact lookup, making the match case-insensitive.
        ''' </summary>
        Private Shared SampleScreenFileNames() As String = { _
            "_AC-1-ML.SSF", _
            "_ADMIN.SSF", _
            "_AHU-2.SSF", _
            "_CHILLER.SSF", _
            "_CTRLPNL.SSF", _
            "_MAINMAP.SSF", _
            "_PBOILER.SSF", _
            "_VAV_1.SSF", _
            "_VAV_2.SSF", _
            "AC-1-X.SSF", _
            "AHU-1-X.SSF", _
            "AHU-3-X.SSF", _
            "AHU-4-X.SSF", _
            "AHU-5-X.SSF", _
            "AHU-6-X.SSF", _
            "AHU-7-X.SSF", _
            "CLG-TWR3.SSF", _
            "DMSEVENT.SSF", _
            "HP-1-X.SSF", _
            "HWSYS3.SSF", _
            "HWSYS4.SSF", _
            "VAV-AHU.SSF", _
            "VAV-TERM.SSF", _
            "MORESMPL.SSF" _
            }

        Public Sub New(ByVal mgr As VeltaLiaSignalSystemManager, ByVal strMonitorFileName As String)
            SignalSystemManager = mgr
            SignalMonitorFileName = strMonitorFileName
            IsSampleScreen = IsSampleScreenName(strMonitorFileName)
        End Sub

        ''' <summary>
        ''' Builds a tab-separated row: the file name padded to 12, the description cut and padded
        ''' to 27, then a not-found message when SsfFileFound is false, otherwise a sample label or
        ''' nothing.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _
                SwString.StrPadLeft(SignalMonitorFileName, 12, " ") & vbTab & _
                SwString.StrPadLeft(SwString.StrLeft(FileManagerDescription, 27), 27, " ") & vbTab & _
                SwString.IIf(SsfFileFound, SwString.IIf(IsSampleScreen, "SIGNAL Sample Screen", ""), "SSF File Not Found in SIGBACK's MONITOR folder")
        End Function

        ''' <summary>
        ''' These three names all derive from GenerateScreenName: "AHU1" gives Sig_AHU1.gif, Gx_AHU1
        ''' and Logic_AHU1.
        ''' </summary>
        Public Function GenerateImageFileName() As String
            Return "Sig_" & GenerateScreenName & ".gif"
        End Function

        Public Function GenerateGxPageName() As String
            Return "Gx_" & GenerateScreenName
        End Function

        Public Function GenerateGxLogicContainerName() As String
            Return "Logic_" & GenerateScreenName
        End Function

        Private Function IsSampleScreenName(ByVal strFileName As String) As Boolean
            Return Array.IndexOf(SampleScreenFileNames, strFileName.ToUpper) >= 0
        End Function

        ''' <summary>
        ''' Picks the target station by project type. LoadedEs uses pmcParams.Es; LoadedUncs uses
        ''' the first UNC when no name is set, otherwise looks one up by device name. Any other type
        ''' leaves Nothing and gets the generic message. strError is cleared first and is set
        ''' whenever Nothing is returned.
        ''' </summary>
        Public Function GenerateToNiagaraDevice(ByVal pmcParams As VeltaLiaCompilerParameters, ByRef strError As String) As VeltaLiaNiagaraDeviceNode
            strError = String.Empty
            Dim doStation As VeltaLiaNiagaraDeviceNode = Nothing
            Select Case pmcParams.ProjectType
                Case Node.Containers.VeltaLiaPmcProjectType.LoadedEs
                    doStation = pmcParams.Es
                Case Node.Containers.VeltaLiaPmcProjectType.LoadedUncs
                    If GenerateToUncName = String.Empty Then
                        doStation = pmcParams.Uncs(0)
                    Else
                        doStation = pmcParams.Uncs.FindByDeviceName(GenerateToUncName)
                        If doStation Is Nothing Then
                            strError = "Unable to find destination UNC '" & GenerateToUncName & "' for screen '" & QtScreen.ScreenName & "' (" & SignalMonitorFileName & ")"
                        End If
                    End If
            End Select
            ' The message reads QtScreen.ScreenName when QtScreen is set, and keeps any message
            ' already set above.
            If doStation Is Nothing AndAlso strError = String.Empty Then
                Dim strScreenName As String = String.Empty
                If QtScreen IsNot Nothing Then strScreenName = QtScreen.ScreenName
                strError = "Unable to find determine destination station for screen '" & strScreenName & "' (" & SignalMonitorFileName & ")"
            End If
            Return doStation
        End Function

        ''' <summary>
        ''' Screens marked for generation sort ahead of the rest. Within each group, screens are
        ''' ordered by String.Compare on SignalMonitorFileName, which is culture-sensitive and
        ''' case-sensitive.
        ''' </summary>
        Public Class GenerateAndGenerateNameComparer
            Inherits Comparer(Of VeltaLiaSignalMonitorScreen)
            Public Overrides Function Compare(ByVal x As VeltaLiaSignalMonitorScreen, ByVal y As VeltaLiaSignalMonitorScreen) As Integer

                If x.GenerateScreen AndAlso Not y.GenerateScreen Then
                    Return -1
                ElseIf y.GenerateScreen AndAlso Not x.GenerateScreen Then
                    Return 1
                Else
                    Return String.Compare(x.SignalMonitorFileName, y.SignalMonitorFileName)
                End If

            End Function
        End Class

        Public Class SignalMonitorFileNameComparer
            Inherits Comparer(Of VeltaLiaSignalMonitorScreen)
            Public Overrides Function Compare(ByVal x As VeltaLiaSignalMonitorScreen, ByVal y As VeltaLiaSignalMonitorScreen) As Integer
                Return String.Compare(x.SignalMonitorFileName, y.SignalMonitorFileName)
            End Function
        End Class

    End Class

    ''' <summary>
    ''' IsLoaded is only declared here; no code shown sets it.
    ''' </summary>
    Public Class VeltaLiaSignalMonitorScreenList
        Inherits List(Of VeltaLiaSignalMonitorScreen)

        Public IsLoaded As Boolean = False

        Public Sub New()
        End Sub

        Public Sub SortByGenerateAndGenerateName()
            Me.Sort(New VeltaLiaSignalMonitorScreen.GenerateAndGenerateNameComparer)
        End Sub

        Public Sub SortBySignalMonitorFileName()
            Me.Sort(New VeltaLiaSignalMonitorScreen.SignalMonitorFileNameComparer)
        End Sub

        ''' <summary>
        ''' The comparison ignores case by upper-casing both sides. The first match is returned, or
        ''' Nothing when none matches.
        ''' </summary>
        Public Function FindByFileName(ByVal strMonitorFileName As String) As VeltaLiaSignalMonitorScreen
            For Each mfscreen As VeltaLiaSignalMonitorScreen In Me
                If mfscreen.SignalMonitorFileName.ToUpper = strMonitorFileName.ToUpper Then
                    Return mfscreen
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The new list holds the same screen objects in their original order, and its IsLoaded
        ''' starts False.
        ''' </summary>
        Public Function GetScreensToGenerate() As VeltaLiaSignalMonitorScreenList
            Dim listToGenerate As New VeltaLiaSignalMonitorScreenList
            For Each screen As VeltaLiaSignalMonitorScreen In Me
                If screen.GenerateScreen Then
                    listToGenerate.Add(screen)
                End If
            Next
            Return listToGenerate
        End Function

        ''' <summary>
        ''' Each screen's QtScreen is replaced by the container's match for its SSF file name. A
        ''' Nothing container clears the link on every screen.
        ''' </summary>
        Public Sub FindQtScreens(ByVal qtScreenContainer As Node.Containers.VeltaLiaScreenContainerNode)
            For Each mfscreen As VeltaLiaSignalMonitorScreen In Me
                If qtScreenContainer IsNot Nothing Then
                    Dim qtScreen As Node.Screens.VeltaLiaScreenNode = qtScreenContainer.FindScreenBySignalSsfFileName(mfscreen.SignalMonitorFileName)
                    mfscreen.QtScreen = qtScreen
                Else
                    mfscreen.QtScreen = Nothing
                End If
            Next
        End Sub

    End Class

End Namespace
