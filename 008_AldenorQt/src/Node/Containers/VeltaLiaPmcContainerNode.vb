Imports Aldenor.Qt.Node.Base


Namespace Node.Containers

  ''' <summary>
  ''' Container node that holds PMC project settings
  ''' </summary>
  Public Class VeltaLiaPmcContainerNode
    Inherits VeltaLiaDeviceContainerNode


    ''' <summary>
    ''' Passes the project to the base and then overwrites NodeType with DeviceContainer, the same
    ''' graph type a plain device container uses, so NodeType alone does not tell this node apart
    ''' from one.
    ''' </summary>
    Public Sub New(ByVal qtProject As Projects.VeltaLiaProject)
      MyBase.New(qtProject)
      NodeType.Value = Node.Graph.VeltaLiaGraphNodeType.DeviceContainer
    End Sub
#Region "Class Properties"


#Region "Node Property Declarations"
    'AUTO-GENERATED DECLARATIONS BEGIN -- MAKE NO MANUAL CHANGES TO THIS SECTION
    'Extended Property Declarations
    Private mvarPmcProjectTemplateName As Dx.VeltaLiaDxString 'local copy
    ''' <summary>
    ''' Each of these backing fields starts as Nothing and is only ever assigned by its matching
    ''' property getter below, so reading the property is the only way to get a non-null value.
    ''' </summary>
    Private mvarPmcProjectType As VeltaLiaDxPmcProjectType 'local copy
    Private mvarPmcGcmAsSerial As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcCreateLogsForSignalScreens As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcLogBufferSize As Dx.VeltaLiaDxInteger 'local copy
    Private mvarPmcLogCollectionMode As VeltaLiaDxLogCollectionMode 'local copy
    Private mvarPmcLogInterval As Dx.VeltaLiaDxInteger 'local copy
    Private mvarPmcLogArchiveNearFull As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcLogArchiveDaily As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcLogArchivePolled As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcAlarmNotificationClass As Dx.VeltaLiaDxInteger 'local copy
    Private mvarPmcCreateTrendBlockLogs As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcTrendBlockArchiveNearFull As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcTrendBlockArchiveDaily As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcTrendBlockArchivePolled As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcCreateDailyBlockSchedules As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcOssGenerateTrueOss As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcOssGenerateMsgLogs As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcOssInitiallyDisabled As Dx.VeltaLiaDxBoolean 'local copy
    Private mvarPmcOssDiagnosticFlags As Dx.VeltaLiaDxDouble 'local copy
    Private mvarPmcStyleNumber As Dx.VeltaLiaDxInteger 'local copy

    'AUTO-GENERATED DECLARATIONS END
    ' -- MAKE NO MANUAL CHANGES TO THIS SECTION
#End Region

    ''' <summary>
    ''' Returns a list of all schedule container children of this folder
    ''' </summary>
    Public Function GetChildScheduleContainers() As VeltaLiaScheduleContainerList
      ' Uses the inherited generic GetChildNodes, given the element type to match and the typed
      ' list type to fill, so callers get a VeltaLiaScheduleContainerList instead of a general
      ' node list.
      Return GetChildNodes(Of VeltaLiaScheduleContainerNode, VeltaLiaScheduleContainerList)()
    End Function
    ''' <summary>
    ''' Returns a list of all GCM device container children of this folder
    ''' </summary>
    Public Function GetChildCxGcmDeviceContainers() As VeltaLiaCxGcmDeviceContainerList
      ' Same lookup as above, matching only VeltaLiaCxGcmDeviceContainerNode children and
      ' collecting them into their typed list.
      Return GetChildNodes(Of VeltaLiaCxGcmDeviceContainerNode, VeltaLiaCxGcmDeviceContainerList)()
    End Function
#Region "Produce Accessors"


    'AUTO-GENERATED PROPERTIES BEGIN -- MAKE NO MANUAL CHANGES TO THIS SECTION
    Public ReadOnly Property PmcProjectTemplateName() As Dx.VeltaLiaDxString
      Get
        ' The first read creates an empty wrapper and stores it, so every later read returns that
        ' same instance. ReadOnly only stops callers from replacing the object; they can still
        ' change the value it holds.
        If mvarPmcProjectTemplateName Is Nothing Then
          mvarPmcProjectTemplateName = New Dx.VeltaLiaDxString
        End If
        Return mvarPmcProjectTemplateName
      End Get
    End Property
    ''' <summary>
    ''' The same create-on-first-read pattern repeats for every property below. Only the wrapper
    ''' type changes: string, boolean, integer or double wrappers, or the two enum-style wrappers
    ''' for project type and log collection mode.
    ''' </summary>
    Public ReadOnly Property PmcProjectType() As VeltaLiaDxPmcProjectType
      Get
        If mvarPmcProjectType Is Nothing Then
          mvarPmcProjectType = New VeltaLiaDxPmcProjectType
        End If
        Return mvarPmcProjectType
      End Get
    End Property
    Public ReadOnly Property PmcGcmAsSerial() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcGcmAsSerial Is Nothing Then
          mvarPmcGcmAsSerial = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcGcmAsSerial
      End Get
    End Property
    Public ReadOnly Property PmcCreateLogsForSignalScreens() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcCreateLogsForSignalScreens Is Nothing Then
          mvarPmcCreateLogsForSignalScreens = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcCreateLogsForSignalScreens
      End Get
    End Property
    ''' <summary>
    ''' The wrapper created here starts empty. The 1 to 11520 range and the default of 60 for this
    ''' setting live on its definition in InitializePropertyDefinitions, not in this getter.
    ''' </summary>
    Public ReadOnly Property PmcLogBufferSize() As Dx.VeltaLiaDxInteger
      Get
        If mvarPmcLogBufferSize Is Nothing Then
          mvarPmcLogBufferSize = New Dx.VeltaLiaDxInteger
        End If
        Return mvarPmcLogBufferSize
      End Get
    End Property
    Public ReadOnly Property PmcLogCollectionMode() As VeltaLiaDxLogCollectionMode
      Get
        If mvarPmcLogCollectionMode Is Nothing Then
          mvarPmcLogCollectionMode = New VeltaLiaDxLogCollectionMode
        End If
        Return mvarPmcLogCollectionMode
      End Get
    End Property
    Public ReadOnly Property PmcLogInterval() As Dx.VeltaLiaDxInteger
      Get
        If mvarPmcLogInterval Is Nothing Then
          mvarPmcLogInterval = New Dx.VeltaLiaDxInteger
        End If
        Return mvarPmcLogInterval
      End Get
    End Property
    Public ReadOnly Property PmcLogArchiveNearFull() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcLogArchiveNearFull Is Nothing Then
          mvarPmcLogArchiveNearFull = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcLogArchiveNearFull
      End Get
    End Property
    Public ReadOnly Property PmcLogArchiveDaily() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcLogArchiveDaily Is Nothing Then
          mvarPmcLogArchiveDaily = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcLogArchiveDaily
      End Get
    End Property
    Public ReadOnly Property PmcLogArchivePolled() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcLogArchivePolled Is Nothing Then
          mvarPmcLogArchivePolled = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcLogArchivePolled
      End Get
    End Property
    Public ReadOnly Property PmcAlarmNotificationClass() As Dx.VeltaLiaDxInteger
      Get
        If mvarPmcAlarmNotificationClass Is Nothing Then
          mvarPmcAlarmNotificationClass = New Dx.VeltaLiaDxInteger
        End If
        Return mvarPmcAlarmNotificationClass
      End Get
    End Property
    Public ReadOnly Property PmcCreateTrendBlockLogs() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcCreateTrendBlockLogs Is Nothing Then
          mvarPmcCreateTrendBlockLogs = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcCreateTrendBlockLogs
      End Get
    End Property
    Public ReadOnly Property PmcTrendBlockArchiveNearFull() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcTrendBlockArchiveNearFull Is Nothing Then
          mvarPmcTrendBlockArchiveNearFull = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcTrendBlockArchiveNearFull
      End Get
    End Property
    Public ReadOnly Property PmcTrendBlockArchiveDaily() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcTrendBlockArchiveDaily Is Nothing Then
          mvarPmcTrendBlockArchiveDaily = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcTrendBlockArchiveDaily
      End Get
    End Property
    Public ReadOnly Property PmcTrendBlockArchivePolled() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcTrendBlockArchivePolled Is Nothing Then
          mvarPmcTrendBlockArchivePolled = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcTrendBlockArchivePolled
      End Get
    End Property
    Public ReadOnly Property PmcCreateDailyBlockSchedules() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcCreateDailyBlockSchedules Is Nothing Then
          mvarPmcCreateDailyBlockSchedules = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcCreateDailyBlockSchedules
      End Get
    End Property
    Public ReadOnly Property PmcOssGenerateTrueOss() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcOssGenerateTrueOss Is Nothing Then
          mvarPmcOssGenerateTrueOss = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcOssGenerateTrueOss
      End Get
    End Property
    Public ReadOnly Property PmcOssGenerateMsgLogs() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcOssGenerateMsgLogs Is Nothing Then
          mvarPmcOssGenerateMsgLogs = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcOssGenerateMsgLogs
      End Get
    End Property
    Public ReadOnly Property PmcOssInitiallyDisabled() As Dx.VeltaLiaDxBoolean
      Get
        If mvarPmcOssInitiallyDisabled Is Nothing Then
          mvarPmcOssInitiallyDisabled = New Dx.VeltaLiaDxBoolean
        End If
        Return mvarPmcOssInitiallyDisabled
      End Get
    End Property
    ''' <summary>
    ''' This flags setting is held in a double wrapper, not an integer one, so any code reading it
    ''' gets a double value.
    ''' </summary>
    Public ReadOnly Property PmcOssDiagnosticFlags() As Dx.VeltaLiaDxDouble
      Get
        If mvarPmcOssDiagnosticFlags Is Nothing Then
          mvarPmcOssDiagnosticFlags = New Dx.VeltaLiaDxDouble
        End If
        Return mvarPmcOssDiagnosticFlags
      End Get
    End Property
    Public ReadOnly Property PmcStyleNumber() As Dx.VeltaLiaDxInteger
      Get
        If mvarPmcStyleNumber Is Nothing Then
          mvarPmcStyleNumber = New Dx.VeltaLiaDxInteger
        End If
        Return mvarPmcStyleNumber
      End Get
    End Property
    'AUTO-GENERATED PROPERTIES END -- MAKE NO MANUAL CHANGES TO THIS SECTION
#End Region

#End Region
#Region "Class Methods"
#Region "Node Property Subsystem"
    'AUTO-GENERATED CODE BEGINS -- MAKE NO MANUAL CHANGES TO THIS SECTION
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

    ''' <summary>
    ''' The list is Shared, so all instances of this class use one list, built on first read through
    ''' the overridable InitializePropertyDefinitions. Each node class declares its own shared
    ''' field, so this list is separate from its base's and its siblings' lists.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
      Get
        If mvarNodePropertyDefinitions Is Nothing Then
          mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
          InitializePropertyDefinitions(mvarNodePropertyDefinitions)
        End If
        Return mvarNodePropertyDefinitions
      End Get
    End Property
    ''' <summary>
    ''' 1) Add property definitions to the list for each class property
    ''' 2) Assign lookup tables to each newly defined property
    ''' </summary>
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
      ' The base call must come first. It adds the inherited definitions, including the
      ' ExternalAlias entry whose label is changed at the end of this method, and that lookup
      ' depends on the entry already being in the list.
      MyBase.InitializePropertyDefinitions(listDefinitions)

      'Extended Property Declarations
      'Produce Properties
      listDefinitions.AddPropertyDefinition("PmcProjectTemplateName", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      ' Arguments are the property name, a display label (empty for most entries), the InXml flag,
      ' two empty strings, and a heading. The heading is filled, as with "Log Parameters", only on
      ' the first property of each related run and left empty on the rest.
      listDefinitions.AddPropertyDefinition("PmcProjectType", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("PmcGcmAsSerial", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      ' nd keeps the definition returned by AddPropertyDefinition. Only properties that need a
      ' default value or an allowed range capture it; the others discard the return value.
      Dim nd As VeltaLiaNodePropertyDefinition
      nd = listDefinitions.AddPropertyDefinition("PmcCreateLogsForSignalScreens", "", VeltaLiaNodePropertyFlags.InXml, "", "", "Log Parameters")
      nd.DefaultValue = New Dx.VeltaLiaDxBoolean(True)
      nd = listDefinitions.AddPropertyDefinition("PmcLogBufferSize", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      ' The range is 0 + 1 = 1 up to 8 * 60 * 24 = 11520, so zero is not allowed. The default of
      ' 60 on the next line lies inside that range.
      nd.FormatInfo.SetIntegerRange(0 + 1, 8 * 60 * 24)
      nd.DefaultValue = New Dx.VeltaLiaDxInteger(60)
      nd = listDefinitions.AddPropertyDefinition("PmcLogCollectionMode", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      ' The default is the interval member of the LogCollectionMode enum nested in the Niagara XML
      ' file's Logs type, passed straight to the wrapper's constructor.
      nd.DefaultValue = New VeltaLiaDxLogCollectionMode(Devices.Niagara.VeltaLiaNiagaraXmlFile.Logs.LogCollectionMode.interval)
      nd = listDefinitions.AddPropertyDefinition("PmcLogInterval", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      ' Same range of 1 to 11520 as the buffer size. The default of 15 is set on the next line.
      nd.FormatInfo.SetIntegerRange(0 + 1, 8 * 60 * 24)
      nd.DefaultValue = New Dx.VeltaLiaDxInteger(15)
      listDefinitions.AddPropertyDefinition("PmcLogArchiveNearFull", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("PmcLogArchiveDaily", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("PmcLogArchivePolled", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("PmcAlarmNotificationClass", "", VeltaLiaNodePropertyFlags.InXml, "", "", "Alarm Parameters")
      nd = listDefinitions.AddPropertyDefinition("PmcCreateTrendBlockLogs", "", VeltaLiaNodePropertyFlags.InXml, "", "", "TREND Blocks")
      nd.DefaultValue = New Dx.VeltaLiaDxBoolean(True)
      listDefinitions.AddPropertyDefinition("PmcTrendBlockArchiveNearFull", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("PmcTrendBlockArchiveDaily", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("PmcTrendBlockArchivePolled", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("PmcCreateDailyBlockSchedules", "", VeltaLiaNodePropertyFlags.InXml, "", "", "DAILY Blocks")
      ' From here on the second argument is a non-empty display label such as "Generate True OSS
      ' Block". The earlier entries leave it empty.
      listDefinitions.AddPropertyDefinition("PmcOssGenerateTrueOss", "Generate True OSS Block", VeltaLiaNodePropertyFlags.InXml, "", "", "OSS Blocks")
      listDefinitions.AddPropertyDefinition("PmcOssGenerateMsgLogs", "Generate OSS Message Logs", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("PmcOssInitiallyDisabled", "Set OSS to be Initially Disabled", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("PmcOssDiagnosticFlags", "OSS Diagnostic Flags", VeltaLiaNodePropertyFlags.InXml, "", "", "")
      listDefinitions.AddPropertyDefinition("PmcStyleNumber", "PMC Style Number", VeltaLiaNodePropertyFlags.InXml, "", "", "")

      'Override display name for the ExternalAlias property
      listDefinitions.FindByPropertyName("ExternalAlias").PropertyLabel = "FTP Forwarding Alias"
    End Sub

    Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)
      ' Base entries are added first and these are appended in call order, which sets their order
      ' on the tab. Each name passed to NodeProperties must match a name registered in
      ' InitializePropertyDefinitions; the second argument is the category they fall under:
      ' "System", "Compiler" or "Details".
      MyBase.PopulateAutoGenerateTab(tabAutoGenerate)


      tabAutoGenerate.AddProperty(NodeProperties("PmcProjectTemplateName"), "System")
      tabAutoGenerate.AddProperty(NodeProperties("PmcProjectType"), "System")
      tabAutoGenerate.AddProperty(NodeProperties("PmcGcmAsSerial"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcCreateLogsForSignalScreens"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcLogBufferSize"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcLogCollectionMode"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcLogInterval"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcLogArchiveNearFull"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcLogArchiveDaily"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcLogArchivePolled"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcAlarmNotificationClass"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcCreateTrendBlockLogs"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcTrendBlockArchiveNearFull"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcTrendBlockArchiveDaily"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcTrendBlockArchivePolled"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcCreateDailyBlockSchedules"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcOssGenerateTrueOss"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcOssGenerateMsgLogs"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcOssInitiallyDisabled"), "Compiler")
      tabAutoGenerate.AddProperty(NodeProperties("PmcOssDiagnosticFlags"), "Compiler")
      ' PmcStyleNumber is registered last, among the OSS entries, but it is grouped under "System"
      ' with the project template and type, not under "Compiler".
      tabAutoGenerate.AddProperty(NodeProperties("PmcStyleNumber"), "System")
      ' ExternalAlias comes from the base class and is placed under "Details". It shows with the
      ' "FTP Forwarding Alias" label set on its definition in InitializePropertyDefinitions.
      tabAutoGenerate.AddProperty(NodeProperties("ExternalAlias"), "Details")
    End Sub
    'AUTO-GENERATED CODE ENDS -- MAKE NO MANUAL CHANGES TO THIS SECTION
#End Region
    ''' <summary>
    ''' Create the property pages to be displayed
    ''' </summary>
    Public Overrides Function GetPropertyTabPages(ByVal mgr As UI.PropertyTabs.VeltaLiaPropertyTabManager) As UI.PropertyTabs.VeltaLiaPropertyTabPageList
      'Start with all tabs used by base class
      Dim propTabs As UI.PropertyTabs.VeltaLiaPropertyTabPageList = MyBase.GetPropertyTabPages(mgr)


      Dim tpProperties As UI.PropertyTabs.VeltaLiaPropertyTabPage


      'Remove the Properties page which is automatically inserted by the root node
      tpProperties = propTabs.FindByTabName("Properties")
      ' Removing the page and then adding it back on the next line moves Properties to the end of
      ' the list, after all the tabs the base class supplied.
      If (tpProperties IsNot Nothing) Then propTabs.Remove(tpProperties)
      'Add a reference back to the Properties page
      propTabs.Add(tpProperties) ': Properties tab page

      'Compiler Settings
      '  This tab is cached by the tab manager and not persisted with the project.
      If VeltaLiaGlobals.Current.HasModuleSsNw8kConversion Then
        ' The cache key is the node's Name value plus ".Compiler": a container named "Plant1" uses
        ' "Plant1.Compiler". So PMC containers with different names get separate cached tabs, and
        ' two with the same name share one.
        Dim tabKey As String = Name.Value & ".Compiler"
        ' On a cache hit the existing page, with its user control and its state, is reused. A new
        ' page is built only on the first request for a given key.
        If mgr.TabPageCache.ContainsKey(tabKey) Then

          propTabs.Add(mgr.TabPageCache(tabKey)) 'Network 8000 Conversion tab page

        Else
          ' Wraps a new VeltaLiaTabPageUctNw8kCompiler user control in a tab page. This tab
          ' appears only when the global HasModuleSsNw8kConversion flag is set.
          Dim propTabUc As New UI.PropertyTabs.VeltaLiaPropertyTabPageUserControl(New UI.Node.Containers.VeltaLiaTabPageUctNw8kCompiler)
          propTabUc.TabName = "Network 8000 Conversion"
          ' The name and location are set only here, when the page is created. A cached page keeps
          ' whatever they were then, unlike the schedule tab, which resets them on every call.
          propTabUc.PreferredLocation = UI.PropertyTabs.VeltaLiaPropertyTabPageLocation.Top

          propTabs.Add(propTabUc) ': Network 8000 Conversion


          ' Stored after being added to the list, so the next call for this key takes the
          ' cache-hit branch above and adds this same instance.
          mgr.TabPageCache.Add(tabKey, propTabUc)
        End If
      End If


      Return propTabs
    End Function
    ''' <summary>
    ''' Returns TRUE if the specified device type is a valid child of this object.
    ''' </summary>
    Protected Overrides Function IsValidChild(ByVal ntInfo As Node.Stencils.VeltaLiaStencilMaster) As Boolean
      ' Only these four graph types are accepted as children: device containers, devices, schedule
      ' containers and compiler extension containers. Everything else, including a single
      ' schedule, returns False; schedules belong under a schedule container.
      Return (ntInfo.GraphNodeType = Graph.VeltaLiaGraphNodeType.DeviceContainer) _
          OrElse (ntInfo.GraphNodeType = Graph.VeltaLiaGraphNodeType.Device) _
          OrElse (ntInfo.GraphNodeType = Graph.VeltaLiaGraphNodeType.ScheduleContainer) _
          OrElse (ntInfo.GraphNodeType = Graph.VeltaLiaGraphNodeType.CompilerExtensionContainer)
    End Function
#End Region

#Region "Nw8k Compiler Dialog"

    ''' <summary>
    ''' Holds whatever form instance a caller assigns. Nothing is created lazily here, so reads
    ''' return Nothing until something sets the property.
    ''' </summary>
    Private mvarFormNw8kCompiler As Global.Aldenor.Qt.Compiler.VeltaLiaFormCompilerNw8k
    Public Property FormNw8kCompiler() As Global.Aldenor.Qt.Compiler.VeltaLiaFormCompilerNw8k
      Get
        Return mvarFormNw8kCompiler
      End Get
      Set(ByVal value As Global.Aldenor.Qt.Compiler.VeltaLiaFormCompilerNw8k)
        mvarFormNw8kCompiler = value
      End Set
    End Property

#End Region

  End Class



  ''' <summary>
  ''' Strongly typed list of VeltaLiaScheduleContainerNode objects.
  ''' </summary>
  Public Class VeltaLiaScheduleContainerList
    Inherits List(Of VeltaLiaScheduleContainerNode)
  End Class


  ''' <summary>
  ''' Container node that holds schedules
  ''' </summary>
  Public Class VeltaLiaScheduleContainerNode
    Inherits VeltaLiaContainerNode
    ''' <summary>
    ''' Sets NodeType to ScheduleContainer, which is one of the types the PMC container's
    ''' IsValidChild accepts as a child.
    ''' </summary>
    Public Sub New(ByVal qtProject As Projects.VeltaLiaProject)
      MyBase.New(qtProject)
      NodeType.Value = Node.Graph.VeltaLiaGraphNodeType.ScheduleContainer
    End Sub
#Region "Class Properties"
#End Region
#Region "Class Methods"
#Region "Node Property Subsystem"
    'AUTO-GENERATED CODE BEGINS -- MAKE NO MANUAL CHANGES TO THIS SECTION
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

    ''' <summary>
    ''' Same per-class shared definition list as in the PMC container. Because this class declares
    ''' its own shared field, the two lists never mix.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
      Get
        If mvarNodePropertyDefinitions Is Nothing Then
          mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
          InitializePropertyDefinitions(mvarNodePropertyDefinitions)
        End If
        Return mvarNodePropertyDefinitions
      End Get
    End Property
    ''' <summary>
    ''' 1) Add property definitions to the list for each class property
    ''' 2) Assign lookup tables to each newly defined property
    ''' </summary>
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
      ' Adds no definitions of its own, so the list holds only what the base class adds.
      MyBase.InitializePropertyDefinitions(listDefinitions)

    End Sub

    Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)
      MyBase.PopulateAutoGenerateTab(tabAutoGenerate)

    End Sub
    'AUTO-GENERATED CODE ENDS -- MAKE NO MANUAL CHANGES TO THIS SECTION
#End Region
    ''' <summary>
    ''' Create the property pages to be displayed
    ''' </summary>
    Public Overrides Function GetPropertyTabPages(ByVal mgr As UI.PropertyTabs.VeltaLiaPropertyTabManager) As UI.PropertyTabs.VeltaLiaPropertyTabPageList
      'Start with all tabs used by base class
      Dim propTabs As UI.PropertyTabs.VeltaLiaPropertyTabPageList = MyBase.GetPropertyTabPages(mgr)

      'Schedules tab
      Dim tabKey As String = String.Empty
      ' Both variables are assigned only inside the DeveloperMode branch below. When that flag is
      ' off, the base class's tab list is returned unchanged.
      Dim propTabUc As UI.PropertyTabs.VeltaLiaPropertyTabPageUserControl
      Dim propTabSch As UI.Node.Schedules.VeltaLiaTabPageUctSchedules
      If VeltaLiaGlobals.Current.DeveloperMode Then
        ' The key uses the full type name, not the node name, so every schedule container shares
        ' one cached page instance. That is why the name, location and key are set again on each
        ' call below.
        tabKey = Me.GetType.FullName & ".Schedules"

        If mgr.TabPageCache.ContainsKey(tabKey) Then

          ' The cached entry is cast back to the user-control tab page type so its TabName,
          ' PreferredLocation and CacheKey can be set.
          propTabUc = CType(mgr.TabPageCache(tabKey), UI.PropertyTabs.VeltaLiaPropertyTabPageUserControl)

        Else
          propTabSch = New UI.Node.Schedules.VeltaLiaTabPageUctSchedules
          propTabUc = New UI.PropertyTabs.VeltaLiaPropertyTabPageUserControl(propTabSch)

          mgr.TabPageCache.Add(tabKey, propTabUc)
        End If

        'Always set the tab name in case the container node changes
        propTabUc.TabName = "Schedules"
        propTabUc.PreferredLocation = UI.PropertyTabs.VeltaLiaPropertyTabPageLocation.Top
        ' Stores the cache key on the page itself, matching the entry this method reads from or
        ' adds to the tab manager's cache.
        propTabUc.CacheKey = tabKey
        ' Inserting at index 1 makes Schedules the second tab, after whatever tab the base class
        ' puts first.
        propTabs.Insert(1, propTabUc)

      End If


      Return propTabs
    End Function

    Public Function GetChildSchedules() As Node.Schedules.VeltaLiaScheduleList
      ' Collects child VeltaLiaScheduleNode nodes into the typed schedule list using the inherited
      ' generic lookup.
      Return GetChildNodes(Of Node.Schedules.VeltaLiaScheduleNode, Node.Schedules.VeltaLiaScheduleList)()
    End Function
    ''' <summary>
    ''' Returns TRUE if the specified device type is a valid child of this object.
    ''' </summary>
    Protected Overrides Function IsValidChild(ByVal ntInfo As Node.Stencils.VeltaLiaStencilMaster) As Boolean
      ' A schedule container accepts only Schedule nodes as children.
      Return ntInfo.GraphNodeType = Graph.VeltaLiaGraphNodeType.Schedule
    End Function
#Region "Context Menu Methods"
    Public Overrides Function GetContextMenuItems(ByVal params As UI.Application.VeltaLiaContextMenu.CreateContextMenuItemParameters) As List(Of System.Windows.Forms.ToolStripItem)
      ' The base class's menu items are returned unchanged. This override only sets fields on
      ' params for the menu builder to read.
      Dim lstItems As List(Of System.Windows.Forms.ToolStripItem) = MyBase.GetContextMenuItems(params)

      ' Reorder options are offered only when there are at least two children. They sort by Name
      ' (the comparer is given True) or by name and number.
      If Me.GetChildNodeCount > 1 Then
        params.ReorderChildItemsMenuText = "Reorder Schedules"
        params.ReorderMenuItems.AddMenuItem("By Name", New Node.Base.VeltaLiaNodeComparer(Of Graph.VeltaLiaGraphNode)("Name", True))
        params.ReorderMenuItems.AddMenuItem("By Name and Number", New Node.Base.VeltaLiaNodeNameAndNumberComparer(Of Graph.VeltaLiaGraphNode))
      End If
      ' The delete label is set whether or not there are any children.
      params.DeleteChildItemsMenuText = "Delete Schedules"


      Return lstItems
    End Function


#End Region
#End Region
  End Class


  ''' <summary>
  ''' Base class for containers like network and device containers
  ''' </summary>
  Public Class VeltaLiaContainerNode
    Inherits Graph.VeltaLiaGraphNode


    ''' <summary>
    ''' Sets no NodeType, so each subclass sets its own after calling this constructor, as the
    ''' folder, schedule and PMC containers do.
    ''' </summary>
    Public Sub New(ByVal qtProject As Projects.VeltaLiaProject)
      MyBase.New(qtProject)
    End Sub
  End Class

  ''' <summary>
  ''' Container node that represents a file folder
  ''' </summary>
  Public Class VeltaLiaFileFolderNode
    Inherits VeltaLiaContainerNode


    Public Sub New(ByVal qtProject As Projects.VeltaLiaProject)
      MyBase.New(qtProject)
      NodeType.Value = Node.Graph.VeltaLiaGraphNodeType.FileFolder
    End Sub
    ''' <summary>
    ''' Passes Nothing as the project, so a folder node can be created without one.
    ''' </summary>
    Public Sub New()
      Me.New(Nothing)
    End Sub

#Region "Class Properties"
#End Region
#Region "Class Methods"
#Region "Node Property Subsystem"
    'AUTO-GENERATED CODE BEGINS -- MAKE NO MANUAL CHANGES TO THIS SECTION
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

    Public Overloads Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
      Get
        If mvarNodePropertyDefinitions Is Nothing Then
          mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
          InitializePropertyDefinitions(mvarNodePropertyDefinitions)
        End If
        Return mvarNodePropertyDefinitions
      End Get
    End Property
    ''' <summary>
    ''' 1) Add property definitions to the list for each class property
    ''' 2) Assign lookup tables to each newly defined property
    ''' </summary>
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
      MyBase.InitializePropertyDefinitions(listDefinitions)

    End Sub

    Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)
      MyBase.PopulateAutoGenerateTab(tabAutoGenerate)

    End Sub
    'AUTO-GENERATED CODE ENDS -- MAKE NO MANUAL CHANGES TO THIS SECTION
#End Region
    ''' <summary>
    ''' Create the property pages to be displayed
    ''' </summary>
    Public Overrides Function GetPropertyTabPages(ByVal mgr As UI.PropertyTabs.VeltaLiaPropertyTabManager) As UI.PropertyTabs.VeltaLiaPropertyTabPageList
      'Start with all tabs used by base class
      Dim propTabs As UI.PropertyTabs.VeltaLiaPropertyTabPageList = MyBase.GetPropertyTabPages(mgr)


      Dim tpProperties As UI.PropertyTabs.VeltaLiaPropertyTabPage


      'Remove the Properties page which is automatically inserted by the root node
      tpProperties = propTabs.FindByTabName("Properties")
      ' Same move as in the PMC container: Properties is taken out and added back so it ends up
      ' after the base class's tabs.
      If (tpProperties IsNot Nothing) Then propTabs.Remove(tpProperties)
      'Add a reference back to the Properties page
      propTabs.Add(tpProperties) ': Properties tab page


      Return propTabs
    End Function

    ''' <summary>
    ''' Returns the ability for folders to be drop targets
    ''' </summary>
    ''' <returns>Always returns true to allow folders to be drop targets.</returns>
    Public Overrides Function IsFolderValidChild() As Boolean
      ' Returns True unconditionally, so any folder node can accept another folder dropped onto
      ' it.
      Return True
    End Function


    ''' <summary>
    ''' Returns TRUE if the specified device type is a valid child of this object.
    ''' </summary>
    Protected Overrides Function IsValidChild(ByVal ntInfo As Node.Stencils.VeltaLiaStencilMaster) As Boolean
      ' A folder accepts only FileFolder nodes as children, so folders nest only inside folders.
      Return ntInfo.GraphNodeType = Graph.VeltaLiaGraphNodeType.FileFolder
    End Function

#Region "Context Menu Methods"
    ''' <summary>
    ''' Replaced on every call to GetContextMenuItems, so it always holds the parameters of the most
    ''' recent menu request.
    ''' </summary>
    Private paramsContextMenu As UI.Application.VeltaLiaContextMenu.CreateContextMenuItemParameters
    Public Overrides Function GetContextMenuItems(ByVal params As UI.Application.VeltaLiaContextMenu.CreateContextMenuItemParameters) As List(Of System.Windows.Forms.ToolStripItem)
      ' Starts from a new, empty list instead of calling the base class, so folder menus contain
      ' only the Tools entry built here.
      Dim lstItems As New List(Of System.Windows.Forms.ToolStripItem)
      paramsContextMenu = params

      Dim mnuTools As New System.Windows.Forms.ToolStripMenuItem("Tools")
      lstItems.Add(mnuTools)
      ' The parameters are also kept in the Tools item's Tag, so anything holding that item can
      ' reach them.
      mnuTools.Tag = params
      ' Import is offered only when the project is not read-only. Export is added below in every
      ' case.
      If Not Me.ParentProject.IsReadOnly Then
        Dim mnuImportFolders As New System.Windows.Forms.ToolStripMenuItem("Import Folders...", Nothing, _
                                                                            AddressOf mnuImportFolders_Click)
        mnuTools.DropDownItems.Add(mnuImportFolders)
      End If
      Dim mnuExportFolders As New System.Windows.Forms.ToolStripMenuItem("Export Folders...", Nothing, _
                                                                        AddressOf mnuExportFolders_Click)
      mnuTools.DropDownItems.Add(mnuExportFolders)

      params.DeleteChildItemsMenuText = "Delete Child Folders"

      Return lstItems
    End Function

    Protected Overridable Sub mnuImportFolders_Click(ByVal sender As Object, ByVal e As EventArgs)
      Dim fbd As New System.Windows.Forms.FolderBrowserDialog
      fbd.Description = "Import Folder..."
      ' Only Cancel stops the import. Any other dialog result goes on to use SelectedPath.
      If fbd.ShowDialog = Global.System.Windows.Forms.DialogResult.Cancel Then
        Return
      End If

      Dim currentProgressFrm As New VeltaLiaProgressForm
      currentProgressFrm.Initialize(False)
      currentProgressFrm.Text = "Importing Folders"
      currentProgressFrm.ShowOnTop()
      ' The maximum is the count from CountSubDirectoryFiles plus one, so a folder that counts 12
      ' gives 13, and an empty one still gives 1.
      Dim count As Integer = IO.SwDirectory.CountSubDirectoryFiles(fbd.SelectedPath) + 1
      currentProgressFrm.MainProgressMaximum = count
      ' ImportFolders receives the selected path and the progress form, whose maximum was set from
      ' that count just before.
      ImportFolders(fbd.SelectedPath, currentProgressFrm)
      currentProgressFrm.Close()
      ' The node is refreshed and then expanded (with False passed) only after ImportFolders has
      ' returned and the progress form has closed.
      Me.Refresh()
      Me.Expand(False)
    End Sub

    Protected Overridable Sub mnuExportFolders_Click(ByVal sender As Object, ByVal e As EventArgs)
      Dim frm As New VeltaLiaFormExportFolders
      ' The dialog is initialized with this folder node and then shown modally, so the click
      ' handler returns only after the dialog closes.
      frm.Initialize(Me)
      frm.ShowDialog()
    End Sub

#End Region
#End Region
  End Class
  ''' <summary>
  ''' Strongly typed list of VeltaLiaFolderNode objects.
  ''' </summary>
  Public Class VeltaLiaFolderList
    Inherits List(Of VeltaLiaFolderNode)
  End Class

End Namespace
