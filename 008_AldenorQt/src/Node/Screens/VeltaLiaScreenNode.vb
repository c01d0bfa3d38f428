' Represents one screen in the project graph and turns it into two outputs: a bitmap preview and a
' Niagara GxPage XML element. Both generators follow the same path. For the two
' signal-monitor-file screen types they first load the SSF file through the signal system manager
' and set the generator's background color. They then create the canvas or page and ask each entry
' of ChildElements, in list order, to draw or emit itself. Element failures go into
' pmcParams.ErrorMessages instead of stopping the run. Screen settings live in lazily created Dx
' wrappers, which the shared property-definition list maps to XML fields and the property tabs.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.Windows.Forms
Imports Aldenor.Drawing
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.Qt.Compiler
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Signal
Imports Aldenor.Qt.Node.Screens.Elements
Imports Aldenor.Qt.UI.PropertyTabs

Namespace Node.Screens
''' <summary>
''' Its state falls into three groups: Dx-wrapped settings that round-trip through XML, references
''' to signal system objects that callers assign, and the ChildElements list that both generators
''' walk in order.
''' </summary>
Public Class VeltaLiaScreenNode
    Inherits VeltaLiaGraphNode

#Region " Module-Level Definitions "
    ' ---------------------------------------------------------------------------------------------
    ' VeltaLiaScreenNode - A screen node is a graph node in Aldenor Qt that represents a screen on 
    ' a signal system.  It can either be a signal monitor screen or a signal monitor appended 
    ' screen.
    '
    ' Please note that a screen node inherits from a graph node.  It is a member of the 
    ' Graph (Topology) group of nodes.  A screen is the base node for all screen-related nodes.
    ' ---------------------------------------------------------------------------------------------

#Region " Generator File Name Definitions "
    ''' <summary>
    ''' Fixed file names for the artifacts produced for a screen; as constants they can be used
    ''' without a screen instance.
    ''' </summary>
    Public Class ManagedFileNames
        Public Const ProofSheet As String = "_~Proof Sheet.gif"
        Public Const BackgroundImage As String = "_~Background Image.gif"
        Public Const ScreenCapture As String = "_~Screen Capture.bmp"
    End Class

#End Region
#End Region

#Region " Variables "
    ''' <summary>
    ''' Shared by every screen node: it is built once on the first read of NodePropertyDefinitions
    ''' and reused, so a change to it affects all screens.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

    ' Screen Definition Properties
    Private mvarScreenType As VeltaLiaDxScreenType
    ''' <summary>
    ''' Path of the signal monitor file that LoadSignalSsfFile hands to the SSF loader.
    ''' </summary>
    Private mvarSignalMonitorFileName As VeltaLiaDxString

    ' Runtime properties set during Generation
    Private mvarSelected As VeltaLiaDxBoolean

    ' Xml Properties
    Private mvarGxIncludeScreen As VeltaLiaDxBoolean
    ''' <summary>
    ''' GenerateGxPage reads GxPageName, GxPageDescription and GxLogicContainerName from this group;
    ''' all of the group round-trip through XML via InitializePropertyDefinitions.
    ''' </summary>
    Private mvarGxNiagaraDeviceName As VeltaLiaDxString
    Private mvarGxParentSwid As VeltaLiaDxString
    Private mvarGxPageName As VeltaLiaDxString
    Private mvarGxPageDescription As VeltaLiaDxString
    Private mvarGxLogicContainerName As VeltaLiaDxString
    Private mvarGxTreeDescription As VeltaLiaDxString
    Private mvarGxTreeNodePath As VeltaLiaDxString
    ''' <summary>
    ''' Overwritten by GenerateGxPage with the swid of the page it creates, so it reflects the most
    ''' recent generation.
    ''' </summary>
    Private mvarNiagaraSwid As VeltaLiaDxString

    ' Related Objects
    Private mvarParentScreenContainer As VeltaLiaScreenContainerNode

    ' Child Elements
    Private mvarChildElements As New VeltaLiaScreenElementList

    ' Related Signal Objects
    Private mvarSignalSystemNode As VeltaLiaSignalSystemNode
    ''' <summary>
    ''' Cached parsed SSF file; LoadSignalSsfFile reuses it while its screen widths still match and
    ''' replaces it otherwise.
    ''' </summary>
    Private mvarSignalSsfFile As VeltaLiaSignalSsfFile
    ''' <summary>
    ''' GenerateGxPage reads the source screen width through this object for signal-monitor-file
    ''' screens, so it has to be assigned before such a page is generated.
    ''' </summary>
    Private mvarSignalMonitorScreen As VeltaLiaSignalMonitorScreen

    ' Temporary PMG variables
    Public PmGenGxPageBackgroundImageFileName As String = String.Empty

#End Region

#Region " Constructors and Initialization "
    ''' <summary>
    ''' Unlike the project constructor, this one passes no project and does not set NodeType or
    ''' ImageName.
    ''' </summary>
    Public Sub New()
        MyBase.New(Nothing)
    End Sub

    Public Sub New(ByVal qtProject As VeltaLiaProject)
        MyBase.New(qtProject)

        ' Marks the node as a screen in the graph and selects the tree image by name.
        NodeType.Value = VeltaLiaGraphNodeType.Screen
        ImageName.Value = "Screen"
    End Sub

    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
        Get
            ' Built on first access only; every later call, from any instance, returns the same
            ' list.
            If mvarNodePropertyDefinitions Is Nothing Then
                mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
                Call InitializePropertyDefinitions(mvarNodePropertyDefinitions)
            End If
            Return mvarNodePropertyDefinitions
        End Get
    End Property

    ''' <summary>
    ''' Base definitions are added first, then the screen fields. The first argument of each
    ''' definition is the key that PopulateAutoGenerateTab later passes to NodeProperties.
    ''' </summary>
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
        MyBase.InitializePropertyDefinitions(listDefinitions)

        ' Add project-specific property names and types here.  This controls how fields that show
        ' up in the XML node are equivalenced to the runtime node properties.
        Call listDefinitions.AddPropertyDefinition("ScreenType", "Screen Type", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        Call listDefinitions.AddPropertyDefinition("SignalMonitorFileName", "Signal Monitor File Name", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        Call listDefinitions.AddPropertyDefinition("Selected", "Selected", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        Call listDefinitions.AddPropertyDefinition("GxIncludeScreen", "Include Screen in Graphics Station", VeltaLiaNodePropertyFlags.InXml, "", "Convert", "")
        Call listDefinitions.AddPropertyDefinition("GxNiagaraDeviceName", "Niagara Device Name", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        Call listDefinitions.AddPropertyDefinition("GxParentSwid", "Parent Swid for GxPage and Logic Container", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        Call listDefinitions.AddPropertyDefinition("GxPageName", "GxPage Name", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        Call listDefinitions.AddPropertyDefinition("GxPageDescription", "GxPage Description", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        Call listDefinitions.AddPropertyDefinition("GxLogicContainerName", "Logic Container Name", VeltaLiaNodePropertyFlags.InXml, "", "Logic Cont Name", "")
        Call listDefinitions.AddPropertyDefinition("GxTreeDescription", "Tree Node Description", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        Call listDefinitions.AddPropertyDefinition("GxTreeNodePath", "Tree Node Path", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        Call listDefinitions.AddPropertyDefinition("NiagaraSwid", "Niagara Station Swid", VeltaLiaNodePropertyFlags.InXml, "", "", "")
    End Sub

    Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)
        MyBase.PopulateAutoGenerateTab(tabAutoGenerate)

        ' Add project-specific property names and types here.  This controls how fields that show
        ' up in the Details tab
        tabAutoGenerate.AddProperty(NodeProperties("ScreenType"), "Details")
        tabAutoGenerate.AddProperty(NodeProperties("SignalMonitorFileName"), "Details")
        tabAutoGenerate.AddProperty(NodeProperties("Selected"), "Details")
        ' NiagaraSwid is the only field on the Network tab; GenerateGxPage fills it in.
        tabAutoGenerate.AddProperty(NodeProperties("NiagaraSwid"), "Network")

        ' Put rarely used stuff in Developer Mode.
        If VeltaLiaGlobals.Current.DeveloperMode Then
            ' With developer mode off these fields are left off the tab but are still defined for
            ' XML, so they keep loading and saving.
            tabAutoGenerate.AddProperty(NodeProperties("GxIncludeScreen"), "System")
            tabAutoGenerate.AddProperty(NodeProperties("GxNiagaraDeviceName"), "System")
            tabAutoGenerate.AddProperty(NodeProperties("GxParentSwid"), "System")
            tabAutoGenerate.AddProperty(NodeProperties("GxPageName"), "System")
            tabAutoGenerate.AddProperty(NodeProperties("GxPageDescription"), "System")
            tabAutoGenerate.AddProperty(NodeProperties("GxLogicContainerName"), "System")
            tabAutoGenerate.AddProperty(NodeProperties("GxTreeDescription"), "System")
            tabAutoGenerate.AddProperty(NodeProperties("GxTreeNodePath"), "System")
        End If
    End Sub

    ''' <summary>
    ''' Adds an Images tab whose cache key is this type's full name plus ".Images", and asks for it
    ''' to be placed at the top.
    ''' </summary>
    Public Overrides Function GetPropertyTabPages(ByVal mgr As VeltaLiaPropertyTabManager) As VeltaLiaPropertyTabPageList
        Dim tabs As VeltaLiaPropertyTabPageList = MyBase.GetPropertyTabPages(mgr)
        Dim tabPageExtendedImage As VeltaLiaPropertyTabPageUserControl
        tabPageExtendedImage = tabs.AddUctTabPage(Me.GetType.FullName & ".Images", mgr.TabPageCache, "Images", GetType(Aldenor.Qt.UI.Node.Screens.VeltaLiaTabPageUctScreenImages), 1)
        tabPageExtendedImage.PreferredLocation = VeltaLiaPropertyTabPageLocation.Top
        Return tabs
    End Function
#End Region

#Region " Properties "
    ''' <summary>
    ''' Returns the base Name value directly, so renaming the node renames the screen.
    ''' </summary>
    Public ReadOnly Property ScreenName() As String
        Get
            Return Name.Value
        End Get
    End Property
    ''' <summary>
    ''' Each Dx getter creates an empty wrapper on first read, so callers can read or set .Value
    ''' without a Nothing check.
    ''' </summary>
    Public ReadOnly Property ScreenType() As VeltaLiaDxScreenType
        Get
            If mvarScreenType Is Nothing Then mvarScreenType = New VeltaLiaDxScreenType
            Return mvarScreenType
        End Get
    End Property

    Public ReadOnly Property SignalMonitorFileName() As VeltaLiaDxString
        Get
            If mvarSignalMonitorFileName Is Nothing Then mvarSignalMonitorFileName = New VeltaLiaDxString
            Return mvarSignalMonitorFileName
        End Get
    End Property

    Public ReadOnly Property Selected() As VeltaLiaDxBoolean
        Get
            If mvarSelected Is Nothing Then mvarSelected = New VeltaLiaDxBoolean
            Return mvarSelected
        End Get
    End Property

#End Region

#Region " Related Object Definitions "
    ''' <summary>
    ''' NiagaraSwid appears on the Network tab; the Gx getters that follow are shown only in
    ''' developer mode.
    ''' </summary>
    Public ReadOnly Property NiagaraSwid() As VeltaLiaDxString
        Get
            If mvarNiagaraSwid Is Nothing Then mvarNiagaraSwid = New VeltaLiaDxString
            Return mvarNiagaraSwid
        End Get
    End Property

    Public ReadOnly Property GxIncludeScreen() As VeltaLiaDxBoolean
        Get
            If mvarGxIncludeScreen Is Nothing Then mvarGxIncludeScreen = New VeltaLiaDxBoolean
            Return mvarGxIncludeScreen
        End Get
    End Property

    Public ReadOnly Property GxNiagaraDeviceName() As VeltaLiaDxString
        Get
            If mvarGxNiagaraDeviceName Is Nothing Then mvarGxNiagaraDeviceName = New VeltaLiaDxString
            Return mvarGxNiagaraDeviceName
        End Get
    End Property

    Public ReadOnly Property GxParentSwid() As VeltaLiaDxString
        Get
            If mvarGxParentSwid Is Nothing Then mvarGxParentSwid = New VeltaLiaDxString
            Return mvarGxParentSwid
        End Get
    End Property

    Public ReadOnly Property GxPageName() As VeltaLiaDxString
        Get
            If mvarGxPageName Is Nothing Then mvarGxPageName = New VeltaLiaDxString
            Return mvarGxPageName
        End Get
    End Property

    Public ReadOnly Property GxPageDescription() As VeltaLiaDxString
        Get
            If mvarGxPageDescription Is Nothing Then mvarGxPageDescription = New VeltaLiaDxString
            Return mvarGxPageDescription
        End Get
    End Property

    Public ReadOnly Property GxLogicContainerName() As VeltaLiaDxString
        Get
            If mvarGxLogicContainerName Is Nothing Then mvarGxLogicContainerName = New VeltaLiaDxString
            Return mvarGxLogicContainerName
        End Get
    End Property

    Public ReadOnly Property GxTreeDescription() As VeltaLiaDxString
        Get
            If mvarGxTreeDescription Is Nothing Then mvarGxTreeDescription = New VeltaLiaDxString
            Return mvarGxTreeDescription
        End Get
    End Property

    Public ReadOnly Property GxTreeNodePath() As VeltaLiaDxString
        Get
            If mvarGxTreeNodePath Is Nothing Then mvarGxTreeNodePath = New VeltaLiaDxString
            Return mvarGxTreeNodePath
        End Get
    End Property

    ''' <summary>
    ''' These references are not created lazily: ParentScreenContainer, SignalSsfFile,
    ''' SignalMonitorScreen and SignalSystemNode stay Nothing until a caller assigns them.
    ''' </summary>
    Public Property ParentScreenContainer() As VeltaLiaScreenContainerNode
        Get
            Return mvarParentScreenContainer
        End Get
        Set(ByVal Value As VeltaLiaScreenContainerNode)
            mvarParentScreenContainer = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list. The setter replaces the whole list, so any shadow elements added
    ''' earlier are dropped when it is reassigned.
    ''' </summary>
    Public Property ChildElements() As VeltaLiaScreenElementList
        Get
            Return mvarChildElements
        End Get
        Set(ByVal Value As VeltaLiaScreenElementList)
            mvarChildElements = Value
        End Set
    End Property

    Public Property SignalSsfFile() As VeltaLiaSignalSsfFile
        Get
            Return mvarSignalSsfFile
        End Get
        Set(ByVal Value As VeltaLiaSignalSsfFile)
            mvarSignalSsfFile = Value
        End Set
    End Property

    Public Property SignalMonitorScreen() As VeltaLiaSignalMonitorScreen
        Get
            Return mvarSignalMonitorScreen
        End Get
        Set(ByVal Value As VeltaLiaSignalMonitorScreen)
            mvarSignalMonitorScreen = Value
        End Set
    End Property

    Public Property SignalSystemNode() As VeltaLiaSignalSystemNode
        Get
            Return mvarSignalSystemNode
        End Get
        Set(ByVal Value As VeltaLiaSignalSystemNode)
            mvarSignalSystemNode = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing instead of throwing when no signal system node is set; LoadSignalSsfFile
    ''' checks for that to report a readable error.
    ''' </summary>
    Public ReadOnly Property SignalSystemManager() As VeltaLiaSignalSystemManager
        Get
            If (SignalSystemNode Is Nothing) Then
                Return Nothing
            Else
                Return SignalSystemNode.SignalSystemManager
            End If
        End Get
    End Property
#End Region

#Region " General Load and Generation Procedures "
    ''' <summary>
    ''' Returns an empty string on success or an error message otherwise. The loaded file is kept in
    ''' SignalSsfFile for the shadow-element, export and generation methods.
    ''' </summary>
    Public Function LoadSignalSsfFile(ByVal intSourceScreenWidth As Integer, ByVal intDestScreenWidth As Integer) _
            As String
        Dim strError As String = String.Empty
        If SignalSsfFile IsNot Nothing Then
            ' The cached file is reused only when its destination width equals the requested one
            ' and its source width equals the signal system node's SourceScreenWidth. For example,
            ' a file loaded for width 640 is reloaded when 800 is requested.
            If SignalSsfFile.DestScreenWidth = intDestScreenWidth AndAlso _
                    SignalSsfFile.SourceScreenWidth = SignalSystemNode.SourceScreenWidth.Value Then
                Return String.Empty ' Already loaded
            End If
        End If

        ' -----------------------------------------------------------------------------------------
        ' Check to see if we have signal system manager--we will need it for reading the SSF file
        ' -----------------------------------------------------------------------------------------
        If SignalSystemManager Is Nothing Then
            Return "The Signal System Manager is not loaded"
        End If

        ' ------------------------------------------------------
        ' Load the the menu from the respective SSF file screen
        ' ------------------------------------------------------
        SignalSsfFile = New VeltaLiaSignalSsfFile(SignalMonitorFileName.Value, SignalSystemManager, intDestScreenWidth)
        ' On a failed parse the invalid file stays assigned to SignalSsfFile, and its ErrorMessage
        ' is returned.
        If SignalSsfFile.IsValid = False Then
            Return SignalSsfFile.ErrorMessage
        End If

        ' --------------------------------------------------------------------------
        ' Adjust SourceScreenWidth of file as requested (used to interpret menu in)
        ' --------------------------------------------------------------------------
        SignalSsfFile.SourceScreenWidth = intSourceScreenWidth
        ' Both widths are stored on the file after construction so the next call's cache check can
        ' compare against them.
        SignalSsfFile.DestScreenWidth = intDestScreenWidth

        Return strError
    End Function

    ''' <summary>
    ''' Appends one shadow element for each block whose BlockIsKnown is True and skips unknown
    ''' blocks. Existing ChildElements are kept, so each call adds another set. LoadSignalSsfFile
    ''' must have run first.
    ''' </summary>
    Public Function CreateShadowElementsFromSignalSsfFile() As String
        Dim strError As String = String.Empty

        If SignalSsfFile Is Nothing Then
            Return "The Signal SSF file is not loaded"
        End If

        For Each ssfBlock As VeltaLiaSignalSsfBlock In SignalSsfFile.Blocks
            If ssfBlock.BlockIsKnown = True Then
                Dim nodeElement As New VeltaLiaScreenElementSsfBlock
                ' The back-reference to this screen is set before the element joins the list.
                nodeElement.ParentScreen = Me

                ' Set Source to SignalMonitorFile
                nodeElement.Source.Value = VeltaLiaScreenElementSource.SignalMonitorFileBlockShadow

                ' Set block number
                nodeElement.SignalBlockNumber.Value = ssfBlock.BlockNumber
                nodeElement.Visible.Value = True

                Call Me.ChildElements.Add(nodeElement)
            End If
        Next

        Return strError
    End Function

    ''' <summary>
    ''' Sends every SSF block, known or not, to the MonitorFileBlocks table, executing one SQL
    ''' statement per block on cmd.
    ''' </summary>
    Public Function ExportSsfBlocksToSignalDatabase(ByVal cmd As Aldenor.Data.SwDbCommand) As String
        Dim strError As String = String.Empty

        If SignalSsfFile Is Nothing Then
            Return "The Signal SSF file is not loaded"
        End If

        For Each smBlock As VeltaLiaSignalSsfBlock In SignalSsfFile.Blocks
            ' strError is passed to both the SQL builder and the command for each block; the
            ' method returns its value as it stands after the last block.
            Dim strSql As String = smBlock.GetSqlInsertUpdateCommand("MonitorFileBlocks", SignalSystemManager, Nothing, strError)
            Call cmd.ExecuteNonQuery(strSql, strError)
        Next

        Return strError
    End Function

    ''' <summary>
    ''' Returns the drawn bitmap, or Nothing with strError set when the SSF file cannot be loaded.
    ''' pmcParams.ErrorMessages is replaced with a new collection on every call, so it holds only
    ''' this screen's element messages.
    ''' </summary>
    Public Function GenerateImage(ByVal pmcParams As VeltaLiaCompilerParameters, ByRef strError As String) As Bitmap
        strError = String.Empty
        pmcParams.ErrorMessages = New SwMessageCollection

        Dim bmp As Bitmap = Nothing                              ' Objects
        Dim gr As System.Drawing.Graphics = Nothing

        '-------------------------------------------------------------------------------------------
        ' For screens that are based on a signal monitor file, make sure the SSF file is available
        '-------------------------------------------------------------------------------------------
        Select Case ScreenType.Value
            ' Only the two signal-monitor-file types need the SSF file; other types draw on the
            ' generator's current background color. The color is set here, before CreateBitmap,
            ' because the bitmap is filled with it when created.
            Case VeltaLiaScreenType.SignalMonitorFileImport, VeltaLiaScreenType.SignalMonitorFileShadow

                ' Load the SSF file, if not loaded
                strError = LoadSignalSsfFile(SignalSystemNode.SourceScreenWidth.Value, pmcParams.ScreenGenerator.GeneratedScreenWidth)
                ' The jump to EH skips bitmap creation, so gr and bmp are still Nothing and the
                ' method returns Nothing.
                If strError <> String.Empty Then GoTo EH

                ' Set the background color based on the signal monitor file
                pmcParams.ScreenGenerator.BackgroundColor = VeltaLiaSignalMonitorInfFile.BackgroundColorIndexToColor( _
                    CInt(SignalSystemNode.BackgroundColor.Value))

        End Select

        ' ------------------------------------------------------------------------------------------
        ' Create bitmap and correctly sized screen with the generator's background color
        ' ------------------------------------------------------------------------------------------
        bmp = SwBitmap.CreateBitmap( _
            pmcParams.ScreenGenerator.GeneratedScreenWidth, _
            pmcParams.ScreenGenerator.GeneratedScreenHeight, _
            pmcParams.ScreenGenerator.BackgroundColor, _
            System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        ' All element drawing goes through this Graphics, which is disposed at EH; the returned
        ' bitmap passes to the caller.
        gr = System.Drawing.Graphics.FromImage(bmp)

        ' --------------
        ' Draw elements
        ' --------------
        For Each element As VeltaLiaScreenElementNode In Me.ChildElements
            ' A failing element is logged as StopProcessing and strError is cleared. The loop then
            ' goes on, and that failure does not make the method return Nothing.
            If element.GenerateToImage(gr, pmcParams, strError) = False Then
                pmcParams.ErrorMessages.AddMessage(element.ElementDisplayName & ": " & strError, SwMessageType.StopProcessing, 0, 0)
                strError = String.Empty
            End If   ' Draw element
        Next

        ' -------------------------------------------------------
        ' Draw Name on bottom of image for accurate proof sheets
        ' -------------------------------------------------------
        If pmcParams.ScreenGenerator.GenerateIndexSheet = True Then
            ' Drawn after the elements so the name and coordinate marks lie on top of them.
            Call Me.GenerateImageProofSheetDetail(gr, pmcParams)
        End If
EH: ' ===========================================================================================
        If gr IsNot Nothing Then gr.Dispose()

        If strError <> String.Empty Then Return Nothing

        Return bmp
    End Function

    ''' <summary>
    ''' Draws the screen's file name at the top-left and bottom-left. It then draws 15-unit tick
    ''' marks with labels every 100 units along all four edges, placing each label 2 units from its
    ''' tick.
    ''' </summary>
    Private Sub GenerateImageProofSheetDetail(ByVal g As System.Drawing.Graphics, ByVal params As VeltaLiaCompilerParameters)
        ' -----------------------------------------------------------------------------------------
        ' Draw Name on top and bottom of image and coordinate marks along the edges for proof sheets
        ' -----------------------------------------------------------------------------------------
        Dim format As StringFormat
        Dim myFont As Font, fontProofSheetHeading As Font
        Dim intWidth As Integer, intHeight As Integer

        intWidth = params.ScreenGenerator.GeneratedScreenWidth
        intHeight = params.ScreenGenerator.GeneratedScreenHeight

        fontProofSheetHeading = New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular, GraphicsUnit.Point)
        myFont = New Font(FontFamily.GenericSansSerif, 6, FontStyle.Regular, GraphicsUnit.Point)

        g.DrawString(SwFile.FileSpecFileName(Me.Name.Value), fontProofSheetHeading, _
            Brushes.Black, 2, 2)
        ' Placed so the bottom heading ends 2 units above the bottom edge: y is height minus font
        ' height minus 2.
        g.DrawString(SwFile.FileSpecFileName(Me.Name.Value), fontProofSheetHeading, _
            Brushes.Black, 2, intHeight - fontProofSheetHeading.Height - 2)

        ' Now add coordinates
        format = New StringFormat()
        ' Reset formatting string for below sections
        format.Alignment = StringAlignment.Far
        format.LineAlignment = StringAlignment.Near
        ' intPointsFromLeft is the 100-unit spacing and label box size, intPointsFromTop the
        ' 15-unit tick length, and intOffset the 2-unit label gap. For a height of 480 the side
        ' marks fall at 100, 200, 300 and 400. A mark equal to the height is also drawn, since the
        ' loop bound is inclusive.
        Dim intPointsFromLeft As Integer = 100
        Dim intPointsFromTop As Integer = 15
        Dim intOffset As Integer = 2

        ' ---------------------------------------------------
        ' Draw marks every 100 points on left and right sides
        ' ---------------------------------------------------
        For y As Integer = intPointsFromLeft To intHeight Step intPointsFromLeft
            ' Left side
            g.DrawLine(Pens.Black, 0, y, intPointsFromTop, y)
            g.DrawString(y.ToString(), myFont, Brushes.Black, intOffset, y + intOffset)
            ' Right side
            g.DrawLine(Pens.Black, intWidth - intPointsFromTop, y, intWidth, y)

            Dim rectDestination As RectangleF
            ' Right-edge labels are right-aligned in a box that runs from width minus 100 to width
            ' minus 2. For example, width 640 and y 100 give a box at x 540, y 102, 98 units wide.
            rectDestination = New System.Drawing.RectangleF(intWidth - intPointsFromLeft, y + intOffset, intPointsFromLeft - intOffset, intPointsFromLeft)
            g.DrawString(y.ToString(), myFont, Brushes.Black, rectDestination, format)
        Next

        ' Reset formatting string for below sections
        format.Alignment = StringAlignment.Near
        ' Bottom labels use Far line alignment so they rest at the foot of a 100-unit box that
        ' ends at the image bottom; top labels are drawn at x plus 2, y 2.
        format.LineAlignment = StringAlignment.Far

        For x As Integer = intPointsFromLeft To intWidth Step intPointsFromLeft
            ' Top side
            g.DrawLine(Pens.Black, x, 0, x, intPointsFromTop)
            g.DrawString(x.ToString(), myFont, Brushes.Black, x + intOffset, intOffset)
            ' Bottom side
            g.DrawLine(Pens.Black, x, intHeight - intPointsFromTop, x, intHeight)

            Dim rectDestination As RectangleF
            ' For example, height 480 and x 200 give a box at (202, 380), 98 by 100 units, with
            ' the label at its bottom-left.
            rectDestination = New System.Drawing.RectangleF(x + intOffset, intHeight - intPointsFromLeft, intPointsFromLeft - intOffset, intPointsFromLeft)
            g.DrawString(x.ToString(), myFont, Brushes.Black, rectDestination, format)
        Next

        ' Only the fonts created here are disposed; g belongs to GenerateImage, which disposes it.
        fontProofSheetHeading.Dispose()
        myFont.Dispose()
    End Sub


    ' ================================================================================
    ' PMG - Project Management Generator - GxPage Generation
    ' ================================================================================
    Public Function GenerateGxPage(ByVal pmcParams As VeltaLiaCompilerParameters, ByRef strError As String) As System.Xml.XmlElement
        ' Builds the page under the parent container named by GxPageParentSwid, next to a logic
        ' container, a background image and one object per child element. It returns the page, or
        ' Nothing with strError prefixed by the screen name.
        Dim xmlGxPage As System.Xml.XmlElement = Nothing
        strError = String.Empty
        pmcParams.ErrorMessages = New SwMessageCollection

        ' -----------------------------------
        ' Load and add the appended SSF file
        ' -----------------------------------
        Select Case ScreenType.Value
            ' Same SSF preload as GenerateImage, but the source width comes through
            ' SignalMonitorScreen and the color from the manager's monitor INF file.
            Case VeltaLiaScreenType.SignalMonitorFileImport, _
                VeltaLiaScreenType.SignalMonitorFileShadow
                strError = LoadSignalSsfFile(SignalMonitorScreen.SignalSystemManager.SignalSystem.SourceScreenWidth.Value, _
                    pmcParams.ScreenGenerator.GeneratedScreenWidth)
                If strError <> String.Empty Then GoTo EH
                pmcParams.ScreenGenerator.BackgroundColor = _
                    SignalSystemManager.MonitorInfFile.BackgroundColor
        End Select

        ' ----------------------------------------------------------------------------------------
        ' Create the GxPage node with the proper name and size in the parent container cursor list
        ' ----------------------------------------------------------------------------------------
        Dim strParentNode As String = pmcParams.ScreenGenerator.GxPageParentSwid
        Dim xmlParentNode As System.Xml.XmlElement = Nothing
        ' The parent container is found, or created if absent, in the station XML. A Nothing
        ' result ends generation, and the message includes the parent path.
        xmlParentNode = VeltaLiaNiagaraXmlFile.Container.GetContainerNodeAndEnsureExists( _
            pmcParams.ScreenGenerator.Station.XmlStation, strParentNode, _
            pmcParams.ScreenGenerator.Station.ParentContainerCursors, strError)
        If xmlParentNode Is Nothing Then
            strError = "Unable to find or create Parent Node at '" & strParentNode & "': " & strError
            GoTo EH
        End If
        ' Set size of parent node to be 1500x1500 so no overlap occurs
        VeltaLiaNiagaraXmlFile.Node.SetSize(xmlParentNode, 1500, 1500)

        Dim cursor As Aldenor.Types.SwCursor

        ' The position comes from the station's ParentContainerCursors for this parent, with a new
        ' SwCursor passed as the default. The page takes the current position, and MoveNext runs
        ' before the logic container is placed, so the two get different positions.
        cursor = pmcParams.ScreenGenerator.Station.ParentContainerCursors.GetCursor(xmlParentNode, _
            New Aldenor.Types.SwCursor(32, 32, 1400, 1400, 112, 64))

        ' -----------------------------------------------------------
        ' Create GxPage object with proper page name and description
        ' -----------------------------------------------------------
        Dim xmlExistingGxPageNode As System.Xml.XmlElement = Nothing
        ' The page is sized to the generated screen and placed at the cursor position.
        Dim gxPageNodeParams As New VeltaLiaNiagaraXmlFile.Gx.GxPageNodeParams(pmcParams.ScreenGenerator.Station, _
            GxPageName.Value, cursor.XInt, cursor.YInt, _
            pmcParams.ScreenGenerator.GeneratedScreenWidth, pmcParams.ScreenGenerator.GeneratedScreenHeight)
        gxPageNodeParams.Description = GxPageDescription.Value
        xmlGxPage = VeltaLiaNiagaraXmlFile.Gx.CreateGxPage(xmlParentNode, gxPageNodeParams, xmlExistingGxPageNode)
        cursor.MoveNext()
        Me.NiagaraSwid.Value = VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlGxPage)

        ' Create associated esLogic
        Dim containerParams As New VeltaLiaNiagaraXmlFile.Container.ContainerNodeParams( _
            Me.GxLogicContainerName.Value, cursor.XInt, cursor.YInt, 1500, 1500)
        Dim xmlExistingLogicNode As System.Xml.XmlElement = Nothing
        Dim xmlEsLogic As System.Xml.XmlElement = _
            VeltaLiaNiagaraXmlFile.Container.CreateContainerNode(xmlParentNode, containerParams, _
            xmlExistingLogicNode)
        cursor.MoveNext()
        ' Stored on the screen generator before the element loop, so it is already set when
        ' GenerateToGxPage runs for each element.
        pmcParams.ScreenGenerator.XmlEsLogic = xmlEsLogic


        ' ----------------------
        ' Add background objects
        ' ----------------------
        Dim gxImageParams As New VeltaLiaNiagaraXmlFile.Gx.GxImageParams(pmcParams.ScreenGenerator.Station, "imgBackground", 0, 0, pmcParams.ScreenGenerator.GeneratedScreenWidth, pmcParams.ScreenGenerator.GeneratedScreenHeight)
        ' The background image covers the whole page from 0,0 on the background layer. Its URL is
        ' the images-folder swid followed by PmGenGxPageBackgroundImageFileName, which callers
        ' fill in first; otherwise the URL is just the folder.
        gxImageParams.Layer = "background"
        gxImageParams.ImageUrl = _
            pmcParams.ScreenGenerator.Station.NiagaraDeviceNode.PmGenImagesFolderSwid(True) & _
            Me.PmGenGxPageBackgroundImageFileName
        Dim xmlGxImage As System.Xml.XmlElement = Nothing
        Dim xmlExistingImage As System.Xml.XmlElement = Nothing
        xmlGxImage = VeltaLiaNiagaraXmlFile.Gx.CreateGxImage(xmlGxPage, gxImageParams, xmlExistingImage)

        ' -----------------------
        ' Add Screen elements
        ' -----------------------
        Dim xmlObject As System.Xml.XmlElement
        For Each element As VeltaLiaScreenElementNode In Me.ChildElements
            ' Failure is detected by a non-empty strError rather than by the returned element. It
            ' is logged as StopProcessing and cleared so the remaining elements still run.
            xmlObject = element.GenerateToGxPage(xmlGxPage, pmcParams, strError)
            If strError <> String.Empty Then
                pmcParams.ErrorMessages.AddMessage(element.ElementDisplayName & ": " & strError, SwMessageType.StopProcessing, 0, 0)
                strError = String.Empty
            End If
        Next

        ' User notes are added only when the PMC style asks for them.
        If pmcParams.PmcStyle.PmcCreateUserNotes = True Then
            Me.GenerateUserNotesGxObjects(pmcParams, xmlGxPage, xmlEsLogic)
        End If
EH: ' =========================================================================================

        If strError <> String.Empty Then
            strError = "Unable to generate GxPage for Screen '" & Me.Name.Value & "': " & strError
            Return Nothing
        End If

        Return xmlGxPage
    End Function

    ''' <summary>
    ''' Adds four command nodes, UserNoteCmd1 to UserNoteCmd4, to the logic container. Near the page
    ''' bottom it adds a User Notes heading above four text boxes, each linked to the matching
    ''' command node.
    ''' </summary>
    Private Sub GenerateUserNotesGxObjects(ByVal pmcParams As VeltaLiaCompilerParameters, _
                ByVal xmlGxPage As System.Xml.XmlElement, _
                ByVal xmlEsLogic As System.Xml.XmlElement)
        Dim xmlExistingNode As System.Xml.XmlElement = Nothing
        Dim cursor As Aldenor.Types.SwCursor
        ' Logic-container positions come from a separate cursor collection, LogicContainerCursors,
        ' fetched for the logic element with its own default spacing.
        cursor = pmcParams.ScreenGenerator.Station.LogicContainerCursors.GetCursor(xmlEsLogic, _
            New Aldenor.Types.SwCursor(48, 48, 1350, 1350, 176, 96))

        ' Five slots so notes can be indexed 1 to 4 directly; slot 0 is never filled.
        Dim xmlSelectionText() As System.Xml.XmlElement = New System.Xml.XmlElement(4) {}
        ' ----------------------------------------------------------------
        ' Add User Note buttons
        ' ----------------------------------------------------------------
        Dim nodeParams As VeltaLiaNiagaraXmlFile.Node.NodeParams
        For intNote As Integer = 1 To 4
            nodeParams = New VeltaLiaNiagaraXmlFile.Node.NodeParams( _
                "UserNoteCmd" & intNote.ToString(), "tridiumx.aldenor.sw.SwCmdString", _
                cursor.XInt, cursor.YInt, "aldenor", "")
            ' Each created node is kept by note number so the second loop can link text box n to
            ' command n.
            xmlSelectionText(intNote) = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlEsLogic, nodeParams, xmlExistingNode)
            ' Set label on object
            Call SwXml.SetChildNodeText(xmlExistingNode, "commandText", "Add Note", True)
            cursor.MoveNext()
        Next

        Dim intX As Integer = 10
        ' The heading sits 115 units above the bottom: 25 for the heading, plus four 20-unit rows
        ' (together 105), plus a 10-unit margin. For example, height 480 gives y 365.
        Dim intY As Integer = pmcParams.ScreenGenerator.GeneratedScreenHeight - 105 - 10
        Dim gxTextParams As New VeltaLiaNiagaraXmlFile.Gx.GxTextParams( _
            "UserNotesHeading", intX, intY, "User Notes")
        ' ---------------------------------
        ' Add "User Notes" header
        ' ---------------------------------
        gxTextParams.FontName = "Helvetica"
        gxTextParams.FontSize = 16
        gxTextParams.BorderColor = Color.Black
        gxTextParams.BackColor = Color.White
        gxTextParams.BorderWidth = 2
        gxTextParams.Width = 255
        gxTextParams.Height = 25
        Dim xmlGxObj As System.Xml.XmlElement = Nothing
        xmlGxObj = VeltaLiaNiagaraXmlFile.Gx.CreateGxTextObject(xmlGxPage, gxTextParams, xmlExistingNode)

        ' ----------------------------------------------------------------
        ' Add User note text (and link to each variable)
        ' ----------------------------------------------------------------
        gxTextParams.Height = 20
        ' The same params object is reused for the notes, so only the fields changed here differ
        ' from the heading; Text is cleared so the boxes start empty.
        gxTextParams.BorderWidth = 1
        gxTextParams.FontSize = 12
        gxTextParams.TextAlignment = "left"
        gxTextParams.Text = String.Empty

        For intNote As Integer = 1 To 4
            gxTextParams.NodeName = "GxUserNote" & intNote.ToString
            ' Rows stack directly under the heading. With the heading at y 365 they sit at 390,
            ' 410, 430 and 450, and the last ends at 470.
            gxTextParams.Y = intY + 25 + (intNote - 1) * 20
            Dim xmlGxUserNoteObj As System.Xml.XmlElement = Nothing
            xmlGxUserNoteObj = VeltaLiaNiagaraXmlFile.Gx.CreateGxTextObject(xmlGxPage, gxTextParams, xmlExistingNode)

            ' Links the command node's value slot to the text object's binding slot.
            Call VeltaLiaNiagaraXmlFile.Links.AddUiLink(xmlSelectionText(intNote), "value", _
                xmlGxUserNoteObj, "binding")
        Next
    End Sub

#End Region

#Region " Identification Procedures "
    ''' <summary>
    ''' The identifier is "Screens." plus the node name; for example, a screen named Main gives
    ''' Screens.Main.
    ''' </summary>
    Public Function GetLpid() As String
        Return "Screens" & "." & Me.Name.Value
    End Function

#End Region
End Class
End Namespace
