' Models an engineering point as a node whose attributes are typed value wrappers, each created on
' first read so none of these properties returns Nothing. A shared definition list registers each
' attribute name with a flag: every entry is InXml except PointTypeDisplay. Change handlers on
' three wrappers push data into others: display text is parsed into PointType, and the field
' device and controller data strings are split on a colon into a part id and a point name.
' PointManager and TempRelativePath are plain storage with no logic.
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Types

Namespace Node.Engineering
    Public Class VeltaLiaEngineeringPointNode
        Inherits VeltaLiaNode

        ''' <summary>
        ''' The one and only property definition. It contains the name,
        ''' description and so on of each property of this class.
        ''' </summary>
        Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New()
            ' Only the base constructor runs here; no attribute wrapper is built at construction,
            ' since each getter below creates its own on first access.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Plain reference with no checks; it stays Nothing until a caller assigns it, and nothing
        ''' in this class reads it.
        ''' </summary>
        Private mvarPointManager As VeltaLiaEngineeringPointManager
        Public Property PointManager() As VeltaLiaEngineeringPointManager
            Get
                Return mvarPointManager
            End Get
            Set(ByVal value As VeltaLiaEngineeringPointManager)
                mvarPointManager = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so a caller that never sets it can still
        ''' call string methods on the result.
        ''' </summary>
        Private mvarTempRelativePath As String = String.Empty
        Public Property TempRelativePath() As String
            Get
                Return mvarTempRelativePath
            End Get
            Set(ByVal value As String)
                mvarTempRelativePath = value
            End Set
        End Property

        ''' <summary>
        ''' Overridden version of the property definitions for this class.
        ''' </summary>
        Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
            Get
                ' The list lives in a Shared field, so it is built once, by whichever instance
                ' first reads this property, and every later instance gets that same list back.
                ' Instances never build their own copy.
                If mvarNodePropertyDefinitions Is Nothing Then
                    mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
                    Me.InitializePropertyDefinitions(mvarNodePropertyDefinitions)
                End If
                Return mvarNodePropertyDefinitions
            End Get
        End Property

        ''' <summary>
        ''' Call to initialize the property definitions.
        ''' </summary>
        Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
            ' Base definitions are added first, so inherited properties come ahead of these in the
            ' list. Each name here matches one of the public properties below.
            MyBase.InitializePropertyDefinitions(listDefinitions)
            listDefinitions.AddPropertyDefinition("PointId", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("LockedToModule", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("IsNotTypical", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("PointType", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            ' PointTypeDisplay alone gets the None flag; its text is turned into PointType, which
            ' is the InXml entry.
            listDefinitions.AddPropertyDefinition("PointTypeDisplay", "", VeltaLiaNodePropertyFlags.None, "", "", "")
            listDefinitions.AddPropertyDefinition("SoftwareTag", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("FieldDevicePartId", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("FieldDevicePartNumber", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("FieldDeviceBomTag", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("FieldDevicePointName", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("FieldDeviceDataValue", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("IoType", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("ControllerPartId", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("ControllerPartNumber", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("ControllerBomTag", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("ControllerPointName", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("ControllerDataValue", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("IsTrended", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("IsAlarm", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("IsOnGui", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("UnitsIndex", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("Precision", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("ActiveText", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("InactiveText", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        End Sub

        ''' <summary>
        ''' If you want to add your own tab to display properties then override this
        ''' method.
        ''' </summary>
        ''' <param name="tabAutoGenerate"></param>
        Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)
            ' Only forwards to the base class; no extra controls are added for this node type.
            MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
        End Sub

        ''' <summary>
        ''' Each getter in this class follows the same pattern: the wrapper is created the first
        ''' time it is read and reused after that. Callers change a value through its Value member,
        ''' because the property is read-only and the wrapper object cannot be replaced.
        ''' </summary>
        Private mvarPointId As VeltaLiaDxInteger
        Public ReadOnly Property PointId() As VeltaLiaDxInteger
            Get
                If mvarPointId Is Nothing Then mvarPointId = New VeltaLiaDxInteger
                Return mvarPointId
            End Get
        End Property

        Private mvarLockedToModule As VeltaLiaDxString
        Public ReadOnly Property LockedToModule() As VeltaLiaDxString
            Get
                If mvarLockedToModule Is Nothing Then mvarLockedToModule = New VeltaLiaDxString
                Return mvarLockedToModule
            End Get
        End Property

        Private mvarIsNotTypical As VeltaLiaDxBoolean
        Public ReadOnly Property IsNotTypical() As VeltaLiaDxBoolean
            Get
                If mvarIsNotTypical Is Nothing Then mvarIsNotTypical = New VeltaLiaDxBoolean
                Return mvarIsNotTypical
            End Get
        End Property

        Private mvarPointType As VeltaLiaDxEngineeringPointType
        Public ReadOnly Property PointType() As VeltaLiaDxEngineeringPointType
            Get
                ' The handler is attached inside the Nothing check, so each wrapper gets it once,
                ' however many times the property is read.
                If mvarPointType Is Nothing Then
                    mvarPointType = New VeltaLiaDxEngineeringPointType
                    AddHandler mvarPointType.ValueChanged, AddressOf PointType_ValueChanged
                End If
                Return mvarPointType
            End Get
        End Property
        ''' <summary>
        ''' Intentionally empty: a change to PointType is not copied back into PointTypeDisplay, so
        ''' the link between the two runs in one direction only.
        ''' </summary>
        Private Sub PointType_ValueChanged(ByVal sender As Object, ByVal e As Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
            ' Do Nothing
        End Sub

        Private mvarPointTypeDisplay As VeltaLiaDxString
        Public ReadOnly Property PointTypeDisplay() As VeltaLiaDxString
            Get
                ' Wiring happens when the wrapper is created, so before anything reads this
                ' property there is no wrapper and no handler to fire.
                If mvarPointTypeDisplay Is Nothing Then
                    mvarPointTypeDisplay = New VeltaLiaDxString
                    AddHandler mvarPointTypeDisplay.ValueChanged, AddressOf PointTypeDisplay_ValueChanged
                End If
                Return mvarPointTypeDisplay
            End Get
        End Property
        ''' <summary>
        ''' Parses the new display text as an enum description and stores the result in
        ''' PointType.Value. The handler treats e.NewValue as a VeltaLiaDxString and reads its
        ''' Value; any other object in NewValue makes the CType cast throw.
        ''' </summary>
        Private Sub PointTypeDisplay_ValueChanged(ByVal sender As Object, ByVal e As Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
            Me.PointType.Value = VeltaLiaDxEnum(Of VeltaLiaEngineeringPointType).ParseDescription(CType(e.NewValue, VeltaLiaDxString).Value)
        End Sub

        Private mvarSoftwareTag As VeltaLiaDxString
        Public ReadOnly Property SoftwareTag() As VeltaLiaDxString
            Get
                If mvarSoftwareTag Is Nothing Then mvarSoftwareTag = New VeltaLiaDxString
                Return mvarSoftwareTag
            End Get
        End Property

        Private mvarFieldDevicePartId As VeltaLiaDxInteger
        Public ReadOnly Property FieldDevicePartId() As VeltaLiaDxInteger
            Get
                If mvarFieldDevicePartId Is Nothing Then mvarFieldDevicePartId = New VeltaLiaDxInteger
                Return mvarFieldDevicePartId
            End Get
        End Property

        Private mvarFieldDevicePartNumber As VeltaLiaDxString
        Public ReadOnly Property FieldDevicePartNumber() As VeltaLiaDxString
            Get
                If mvarFieldDevicePartNumber Is Nothing Then mvarFieldDevicePartNumber = New VeltaLiaDxString
                Return mvarFieldDevicePartNumber
            End Get
        End Property

        Private mvarFieldDeviceBomTag As VeltaLiaDxString
        Public ReadOnly Property FieldDeviceBomTag() As VeltaLiaDxString
            Get
                If mvarFieldDeviceBomTag Is Nothing Then mvarFieldDeviceBomTag = New VeltaLiaDxString
                Return mvarFieldDeviceBomTag
            End Get
        End Property

        Private mvarFieldDevicePointName As VeltaLiaDxString
        Public ReadOnly Property FieldDevicePointName() As VeltaLiaDxString
            Get
                If mvarFieldDevicePointName Is Nothing Then mvarFieldDevicePointName = New VeltaLiaDxString
                Return mvarFieldDevicePointName
            End Get
        End Property

        Private mvarFieldDeviceDataValue As VeltaLiaDxString
        Public ReadOnly Property FieldDeviceDataValue() As VeltaLiaDxString
            Get
                ' Same once-only wiring as above, so each change to this string re-derives
                ' FieldDevicePartId and FieldDevicePointName.
                If mvarFieldDeviceDataValue Is Nothing Then
                    mvarFieldDeviceDataValue = New VeltaLiaDxString
                    AddHandler mvarFieldDeviceDataValue.ValueChanged, AddressOf FieldDeviceDataValue_Changed
                End If
                Return mvarFieldDeviceDataValue
            End Get
        End Property
        ''' <summary>
        ''' Splits the new text on colons. Example: "123:Temp" gives {"123", "Temp"}, so
        ''' FieldDevicePartId becomes the parsed 123 and FieldDevicePointName becomes "Temp". Text
        ''' with no colon yields a single element, so only the part id is set and the point name
        ''' keeps its old value.
        ''' </summary>
        Private Sub FieldDeviceDataValue_Changed(ByVal sender As Object, ByVal e As Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
            Dim arrData() As String
            arrData = e.NewValue.ToString.Split(CChar(":"))
            ' String.Split returns at least one element, even for an empty string, so this branch
            ' always runs and the part id is re-parsed on every change.
            If arrData.Length > 0 Then FieldDevicePartId.Value = SwInteger.Parse(arrData(0), 0, "")
            ' The last element is used, not the second. For "5:a:b" the name becomes "b", and the
            ' middle segments are dropped.
            If arrData.Length > 1 Then FieldDevicePointName.Value = arrData(arrData.Length - 1)
        End Sub

        ''' <summary>
        ''' Integer wrapper with no handler; it is registered as an InXml property, and this class
        ''' does not tie it to any other value.
        ''' </summary>
        Private mvarIoType As VeltaLiaDxInteger
        Public ReadOnly Property IoType() As VeltaLiaDxInteger
            Get
                If mvarIoType Is Nothing Then mvarIoType = New VeltaLiaDxInteger
                Return mvarIoType
            End Get
        End Property

        ''' <summary>
        ''' Written by ControllerDataValue_Changed whenever the controller data string changes, as
        ''' well as by direct assignment.
        ''' </summary>
        Private mvarControllerPartId As VeltaLiaDxInteger
        Public ReadOnly Property ControllerPartId() As VeltaLiaDxInteger
            Get
                If mvarControllerPartId Is Nothing Then mvarControllerPartId = New VeltaLiaDxInteger
                Return mvarControllerPartId
            End Get
        End Property

        Private mvarControllerPartNumber As VeltaLiaDxString
        Public ReadOnly Property ControllerPartNumber() As VeltaLiaDxString
            Get
                If mvarControllerPartNumber Is Nothing Then mvarControllerPartNumber = New VeltaLiaDxString
                Return mvarControllerPartNumber
            End Get
        End Property

        Private mvarControllerBomTag As VeltaLiaDxString
        Public ReadOnly Property ControllerBomTag() As VeltaLiaDxString
            Get
                If mvarControllerBomTag Is Nothing Then mvarControllerBomTag = New VeltaLiaDxString
                Return mvarControllerBomTag
            End Get
        End Property

        ''' <summary>
        ''' Written by ControllerDataValue_Changed from the last colon-separated segment of the
        ''' controller data string.
        ''' </summary>
        Private mvarControllerPointName As VeltaLiaDxString
        Public ReadOnly Property ControllerPointName() As VeltaLiaDxString
            Get
                If mvarControllerPointName Is Nothing Then mvarControllerPointName = New VeltaLiaDxString
                Return mvarControllerPointName
            End Get
        End Property

        ''' <summary>
        ''' Created lazily like the others, but it has no change handler and no entry in the
        ''' definition list built above.
        ''' </summary>
        Private mvarControllerDisplayValue As VeltaLiaDxString
        Public ReadOnly Property ControllerDisplayValue() As VeltaLiaDxString
            Get
                If mvarControllerDisplayValue Is Nothing Then mvarControllerDisplayValue = New VeltaLiaDxString
                Return mvarControllerDisplayValue
            End Get
        End Property

        Private mvarControllerDataValue As VeltaLiaDxString
        Public ReadOnly Property ControllerDataValue() As VeltaLiaDxString
            Get
                ' Handler attached on creation, so each change to this string re-derives
                ' ControllerPartId and ControllerPointName.
                If mvarControllerDataValue Is Nothing Then
                    mvarControllerDataValue = New VeltaLiaDxString
                    AddHandler mvarControllerDataValue.ValueChanged, AddressOf ControllerDataValue_Changed
                End If
                Return mvarControllerDataValue
            End Get
        End Property
        ''' <summary>
        ''' Same split as the field device handler, applied to the controller fields. Example:
        ''' "42:AI-1" sets ControllerPartId from "42" and ControllerPointName to "AI-1". Text
        ''' without a colon updates only the part id.
        ''' </summary>
        Private Sub ControllerDataValue_Changed(ByVal sender As Object, ByVal e As Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
            Dim arrData() As String
            ' ToString is called on NewValue directly here, unlike the display handler, which
            ' casts NewValue to a VeltaLiaDxString.
            arrData = e.NewValue.ToString.Split(CChar(":"))
            If arrData.Length > 0 Then ControllerPartId.Value = SwInteger.Parse(arrData(0), 0, "")
            If arrData.Length > 1 Then ControllerPointName.Value = arrData(arrData.Length - 1)
        End Sub

        ''' <summary>
        ''' The three Boolean flags from here on are independent wrappers with no handlers; each is
        ''' created on first read.
        ''' </summary>
        Private mvarIsTrended As VeltaLiaDxBoolean
        Public ReadOnly Property IsTrended() As VeltaLiaDxBoolean
            Get
                If mvarIsTrended Is Nothing Then mvarIsTrended = New VeltaLiaDxBoolean
                Return mvarIsTrended
            End Get
        End Property

        Private mvarIsAlarm As VeltaLiaDxBoolean
        Public ReadOnly Property IsAlarm() As VeltaLiaDxBoolean
            Get
                If mvarIsAlarm Is Nothing Then mvarIsAlarm = New VeltaLiaDxBoolean
                Return mvarIsAlarm
            End Get
        End Property

        Private mvarIsOnGui As VeltaLiaDxBoolean
        Public ReadOnly Property IsOnGui() As VeltaLiaDxBoolean
            Get
                If mvarIsOnGui Is Nothing Then mvarIsOnGui = New VeltaLiaDxBoolean
                Return mvarIsOnGui
            End Get
        End Property

        ''' <summary>
        ''' Integer wrappers with no handlers or range checks; any integer the wrapper accepts is
        ''' kept as given.
        ''' </summary>
        Private mvarUnitsIndex As VeltaLiaDxInteger
        Public ReadOnly Property UnitsIndex() As VeltaLiaDxInteger
            Get
                If mvarUnitsIndex Is Nothing Then mvarUnitsIndex = New VeltaLiaDxInteger
                Return mvarUnitsIndex
            End Get
        End Property

        Private mvarPrecision As VeltaLiaDxInteger
        Public ReadOnly Property Precision() As VeltaLiaDxInteger
            Get
                If mvarPrecision Is Nothing Then mvarPrecision = New VeltaLiaDxInteger
                Return mvarPrecision
            End Get
        End Property

        ''' <summary>
        ''' Independent string wrappers; this class puts no checks on their content and links them
        ''' to no other value.
        ''' </summary>
        Private mvarActiveText As VeltaLiaDxString
        Public ReadOnly Property ActiveText() As VeltaLiaDxString
            Get
                If mvarActiveText Is Nothing Then mvarActiveText = New VeltaLiaDxString
                Return mvarActiveText
            End Get
        End Property

        Private mvarInactiveText As VeltaLiaDxString
        Public ReadOnly Property InactiveText() As VeltaLiaDxString
            Get
                If mvarInactiveText Is Nothing Then mvarInactiveText = New VeltaLiaDxString
                Return mvarInactiveText
            End Get
        End Property
    End Class
End Namespace
