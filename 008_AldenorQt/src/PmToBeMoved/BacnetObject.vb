' Describes one BACnet object for Niagara export: its object type, instance number, units,
' position, and poll and in/out classification. An object is built from a data row, from explicit
' values, or from a Niagara BACnet XML element. From there it yields Niagara class names,
' object-type strings, the input slot to link to, and the poll folder name. Two shared functions
' translate object types to and from Niagara type strings, and a Priority flag taken from the XML
' class attribute restores the value-priority variants. DataType and IsCommandable are worked out
' from the text of the ObjectType enum name, and ParentDevice supplies the name prefix.
Imports System.Data
Imports System.Xml
Imports Aldenor.Data
Imports Aldenor.Qt.Node.Devices.Bacnet
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Types
Imports Aldenor.Types
Imports Aldenor.Xml

Namespace PmToBeMoved
Public Class BacnetObject
    Inherits SwPhysicalNetworkDevicePoint

    Public ObjectType As BacnetObjectType
    Public InstanceNumber As Integer
    Public IncludeInUnc As Boolean
    ''' <summary>
    ''' Defaults to True, but LoadFromDataRow overwrites it from the "UseLiteVersion" column.
    ''' NiagaraClassName() without an argument uses this value.
    ''' </summary>
    Public UseLiteVersion As Boolean = True
    Public PositionX As Integer
    Public PositionY As Integer
    ''' <summary>
    ''' PollType and InOutType together choose the folder in NiagaraPollInOutFolder. With the
    ''' Unknown or None defaults, that folder is empty.
    ''' </summary>
    Public PollType As BacnetObjectPollType = BacnetObjectPollType.Unknown
    Public InOutType As BacnetObjectInOutType = BacnetObjectInOutType.None
    Public CompareA As BacnetObject
    Public CompareB As BacnetObject

    Public ParentDevice As VeltaLiaBacnetDeviceNode

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal strName As String)
        MyBase.New(strName)
    End Sub

    Public Sub New(ByVal dr As DataRow, ByVal strWarning As String)
        MyBase.New()
        LoadFromDataRow(dr, strWarning)
    End Sub

    ''' <summary>
    ''' Enum columns that fail to parse fall back to Unknown, or to None for the "InOut" column,
    ''' through the default argument given to SwEnum.
    ''' </summary>
    Overrides Sub LoadFromDataRow(ByVal dr As DataRow, ByRef strWarning As String)
        MyBase.LoadFromDataRow(dr, strWarning)
        ObjectType = SwEnum(Of BacnetObjectType).Parse(SwDataRow.GetStringValue(dr, "ObjectType"), BacnetObjectType.Unknown)
        InstanceNumber = SwDataRow.GetIntegerValue(dr, "InstanceNumber")
        UseLiteVersion = SwBoolean.Parse(SwDataRow.GetStringValue(dr, "UseLiteVersion"))
        PositionX = SwDataRow.GetIntegerValue(dr, "PositionX")
        PositionY = SwDataRow.GetIntegerValue(dr, "PositionY")
        PollType = SwEnum(Of BacnetObjectPollType).Parse(SwDataRow.GetStringValue(dr, "PollType"), BacnetObjectPollType.Unknown)
        InOutType = SwEnum(Of BacnetObjectInOutType).Parse(SwDataRow.GetStringValue(dr, "InOut"), BacnetObjectInOutType.None)
        IncludeInUnc = SwBoolean.Parse(SwDataRow.GetStringValue(dr, "IncludeInUnc"))
    End Sub

    ''' <summary>
    ''' Copies the base fields and the load-time fields. ParentDevice is a shared reference, not a
    ''' copy.
    ''' </summary>
    Public Function Clone() As BacnetObject
        Dim pt As New BacnetObject(Name)
        CloneFields(pt)
        pt.ObjectType = ObjectType
        pt.InstanceNumber = InstanceNumber
        pt.UseLiteVersion = UseLiteVersion
        pt.PositionX = PositionX
        pt.PositionY = PositionY
        pt.PollType = PollType
        pt.InOutType = InOutType
        pt.IncludeInUnc = IncludeInUnc

        pt.ParentDevice = ParentDevice

        Return pt
    End Function

    ''' <summary>
    ''' This constructor leaves PollType at Unknown, so NiagaraPollInOutFolder returns empty for
    ''' such an object until PollType is set. UnitsIndex is a base-class field.
    ''' </summary>
    Public Sub New(ByVal strName As String, ByVal intObjectType As BacnetObjectType, ByVal intInstanceNumber As Integer, Optional ByVal intInOutType As BacnetObjectInOutType = BacnetObjectInOutType.None, Optional ByVal intUnitsIndex As Integer = 0, Optional ByVal intPositionX As Integer = 0, Optional ByVal intPositionY As Integer = 0)
        MyBase.New()
        Name = strName
        ObjectType = intObjectType
        InstanceNumber = intInstanceNumber
        InOutType = intInOutType
        UnitsIndex = intUnitsIndex
        PositionX = intPositionX
        PositionY = intPositionY
    End Sub

    ''' <summary>
    ''' Can stop part way through. Only a missing &lt;properties&gt; element sets strError. An empty
    ''' objectName, or a missing objectIdentifier, leaves the remaining fields at their defaults
    ''' without any error.
    ''' </summary>
    Public Sub New(ByVal xmlNiagaraBacnetObject As XmlElement, ByVal tableUnits As VeltaLiaEngineeringUnitsTable, ByRef strError As String)
        MyBase.New()
        ' xmlBacnetObject is: <bacnetGenerateObject name="AI2_SCRPAB1_SCRPA-B" type="Double" nodeType="slot" baseType="slot" baseTypeSlot="generateObject" value="&gt;value 71.08778824&lt;" isSlottedBacnetPoint="true" baseTypeBacnetPoint="NetPoint" baseTypeBacnetPointSlot="generateObject" path="iso.3.115.b3.0:3">
        '   <properties nodeType="slot" baseType="slot" baseTypeSlot="generateObject">
        '       <objectName>AI2_SCRPAB1_SCRPA-B</objectName>
        '       <objectIdentifier>
        '           <objectType>analog_input</objectType>
        '           <instanceNumber>3</instanceNumber>
        '           </objectIdentifier>
        '       <costType>Alarm</costType>
        '       <numIntrinsic>0</numIntrinsic>
        '       <numAlgorithmic>0</numAlgorithmic>
        '       <numManagement>0</numManagement>
        '       <numOther>0</numOther>
        '       <displayName>generateObject</displayName>
        '       <objectContext>network-segment</objectContext>
        '       <description></description>
        '       <flags>4</flags>
        '       <deadband>0.000000</deadband>
        '       <digitalInputState>false</digitalInputState>
        '       <units>electricPotential_millivolt</units>
        '       <minPresentValue>000000.000000</minPresentValue>
        '       <maxPresentValue>999999.000000</maxPresentValue>
        '       <resolution>0.000001</resolution>

        Dim xmlBacnetObjectProperties As XmlElement = SwXml.FindChildElementByName(xmlNiagaraBacnetObject, "properties", False)

        If xmlBacnetObjectProperties Is Nothing Then
            strError = "Unable to find <properties> node"
            Exit Sub
        End If

        Name = SwXml.GetChildNodeText(xmlBacnetObjectProperties, "objectName", "")
        Description = SwXml.GetChildNodeText(xmlBacnetObjectProperties, "description", "")
        If Name = String.Empty Then
            Exit Sub
        End If

        ' Units are mapped from the Niagara units text, such as "electricPotential_millivolt",
        ' through the table. With no table or no match, UnitsIndex keeps its default.
        If Not tableUnits Is Nothing Then
            Dim strNiagaraEngUnits As String = SwXml.GetChildNodeText(xmlBacnetObjectProperties, "units", "")
            If strNiagaraEngUnits <> String.Empty Then
                Dim rowUnits As VeltaLiaEngineeringUnitsTableEntry = tableUnits.FindByNiagaraEngUnitsEnum(strNiagaraEngUnits)
                If Not rowUnits Is Nothing Then
                    UnitsIndex = rowUnits.UnitsIndex
                End If
            End If
        End If

        Dim xmlBacnetObjectIdentifier As XmlElement = SwXml.FindChildElementByName(xmlBacnetObjectProperties, "objectIdentifier", False)
        If xmlBacnetObjectIdentifier Is Nothing Then
            Exit Sub
        End If

        Dim strNiagaraObjectClass As String = SwXml.GetAttributeString(xmlNiagaraBacnetObject, "class")
        ' Example: the class "tridiumx.bacnet.objects.BACnetAnalogValuePriority" together with
        ' objectType "analog_value" gives AnalogValuePriority, whereas "BACnetAnalogValue" gives
        ' AnalogValue.
        Dim boolPriority As Boolean = strNiagaraObjectClass.Contains("Priority")

        Dim strNiagaraObjectType As String = SwXml.GetChildNodeText(xmlBacnetObjectIdentifier, "objectType")
        ObjectType = NiagaraObjectTypeStringToBacnetObjectType(strNiagaraObjectType, boolPriority)

        InstanceNumber = SwInteger.Parse(SwXml.GetChildNodeText(xmlBacnetObjectIdentifier, "instanceNumber"))

        VeltaLiaNiagaraXmlFile.Node.GetPosition(xmlBacnetObjectProperties, PositionX, PositionY)
    End Sub

    Public Function NiagaraClassName() As String
        Return NiagaraClassName(UseLiteVersion)
    End Function

    ''' <summary>
    ''' Inserts the enum name as it stands. Example: AnalogValue with the lite flag on gives
    ''' "tridiumx.bacnet.objects.lite.BACnetAnalogValueLite", and with it off gives
    ''' "tridiumx.bacnet.objects.BACnetAnalogValue".
    ''' </summary>
    Public Function NiagaraClassName(ByVal boolUseLiteVersion As Boolean) As String
        '   Contains Parenthetical: Output is: <gv1 class="tridiumx.bacnet.objects.BACnetAnalogOutputPriority" path="iso.3.115.b3.0:1" writeLevel="16" writeValue="22.7862262725830102539062500">
        '   Priority is: <hsa class="tridiumx.bacnet.objects.BACnetValuePriority" path="iso.3.115.b3.0:1" writeValue="22.7862262725830102539062500">

        'Report: value is <atv class="tridiumx.bacnet.objects.BACnetAnalogValuePriority" speed="0.0" maxRampRate="0.0" outFaultActive="false" writeValue="68.4889449300037475244818814098835">
        'Outside Air: value is <ati class="tridiumx.bacnet.objects.BACnetAnalogInput" outFaultActive="true">
        'Supply Air: value is <ati class="tridiumx.bacnet.objects.BACnetAnalogInput" outFaultActive="true">

        '   UseLiteVersion Example: Input is:  <lite class="tridiumx.bacnet.objects.lite.BACnetAnalogValue" operator="" value="" oper="setValue" mode="modeSet">

        Return "tridiumx.bacnet.objects." & SwString.IIf(boolUseLiteVersion, "lite.", "") & "BACnet" & ObjectType.ToString & SwString.IIf(boolUseLiteVersion, "Lite", "")
    End Function

    Public Function NiagaraObjectTypeString() As String
        Return BacnetObjectTypeToNiagaraObjectTypeString(ObjectType)
    End Function

    ''' <summary>
    ''' strError is cleared first, so a successful call also returns an empty error.
    ''' </summary>
    Public Function NiagaraInputProperty(ByRef strError As String) As String
        strError = String.Empty

        Select Case ObjectType
            ' Outputs and the Priority value types link through the priority array slot. These are
            ' the same types for which IsCommandable returns True.
            Case BacnetObjectType.AnalogOutput,
                    BacnetObjectType.AnalogValuePriority,
                    BacnetObjectType.BinaryOutput,
                    BacnetObjectType.BinaryValuePriority,
                    BacnetObjectType.MultistateOutput,
                    BacnetObjectType.MultistateValuePriority
                Return "intPriorityArray"
            Case BacnetObjectType.AnalogInputLite,
                    BacnetObjectType.AnalogValue,
                    BacnetObjectType.BinaryInputLite,
                    BacnetObjectType.BinaryValue,
                    BacnetObjectType.MultistateInputLite,
                    BacnetObjectType.MultistateValue
                Return "statusInput"
            ' Plain inputs have no slot to link to, so the caller gets an error naming the type.
            Case BacnetObjectType.AnalogInput,
                    BacnetObjectType.BinaryInput,
                    BacnetObjectType.MultistateInput
                strError = "Unable to link input of BACnet object type " & ObjectType.ToString
                Return String.Empty
            ' Reached by Unknown and by any other type the cases above do not list.
            Case Else
                strError = "Unknown BACnet Object type"
                Return String.Empty
        End Select
    End Function

    Public Overrides Property DataType() As VeltaLiaEngineeringPointDataType
        Get
            ' Taken from the enum name prefix. Example: BinaryValuePriority becomes
            ' "BINARYVALUEPRIORITY", which gives Digital. Unknown matches no prefix, stays
            ' Unknown, and is worked out again on every read.
            If MyBase.DataType = Types.VeltaLiaEngineeringPointDataType.Unknown Then
                Dim strType As String = ObjectType.ToString.ToUpper
                If strType.StartsWith("ANALOG") Then
                    MyBase.DataType = Types.VeltaLiaEngineeringPointDataType.Analog
                ElseIf strType.StartsWith("BINARY") Then
                    MyBase.DataType = Types.VeltaLiaEngineeringPointDataType.Digital
                ElseIf strType.StartsWith("MULTISTATE") Then
                    MyBase.DataType = Types.VeltaLiaEngineeringPointDataType.Multistate
                End If
            End If

            Return MyBase.DataType
        End Get
        Set(ByVal value As VeltaLiaEngineeringPointDataType)
            MyBase.DataType = value
        End Set
    End Property

    Public Function FullName() As String
        If ParentDevice IsNot Nothing Then
            ' Uses the device's DeviceName, so with device "AHU1" and Name "AI2" the result is
            ' "AHU1.AI2".
            Return ParentDevice.DeviceName & "." & Name
        Else
            Return Name
        End If
    End Function

    Public Function NiagaraCleanFullName() As String
        Return VeltaLiaNiagaraXmlFile.Node.CleanNodeName(FullName, "X_")
    End Function

    ''' <summary>
    ''' Goes by the enum name suffix: AnalogOutput and MultistateValuePriority give True, while
    ''' AnalogInputLite and BinaryValue give False.
    ''' </summary>
    Public Function IsCommandable() As Boolean
        Dim str As String = ObjectType.ToString.ToUpper
        If str = String.Empty Then
            Return False
        ElseIf str.EndsWith("OUTPUT") Then
            Return True
        ElseIf str.EndsWith("PRIORITY") Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function NiagaraPollInOutFolder() As String
        ' The folder depends on both the poll type and the in/out type. For example, Always
        ' with In gives "PA_Ins". Every other combination gives an empty string.
        Select Case PollType
            Case BacnetObjectPollType.Unknown
                Return String.Empty
            Case BacnetObjectPollType.Always
                Select Case InOutType
                    Case BacnetObjectInOutType.None
                        Return String.Empty
                    Case BacnetObjectInOutType.In
                        Return "PA_Ins"
                    Case BacnetObjectInOutType.Out
                        Return "PA_Outs"
                End Select
            Case BacnetObjectPollType.OnDemand
                Select Case InOutType
                    Case BacnetObjectInOutType.None
                        Return String.Empty
                    Case BacnetObjectInOutType.In
                        Return "POD_Ins"
                    Case BacnetObjectInOutType.Out
                        Return "POD_Outs"
                End Select
        End Select

        Return String.Empty
    End Function

    ''' <summary>
    ''' The Priority variants collapse onto the plain value strings, so going back with
    ''' NiagaraObjectTypeStringToBacnetObjectType needs the Priority flag to restore them. Unknown,
    ''' the Lite types and any other type call Debugger.Break and fall through to return an empty
    ''' string.
    ''' </summary>
    Shared Function BacnetObjectTypeToNiagaraObjectTypeString(ByVal intObjectType As BacnetObjectType) As String
        Select Case intObjectType
            Case BacnetObjectType.Unknown
                Debugger.Break()
            Case BacnetObjectType.AnalogInput
                Return "analog_input"
            Case BacnetObjectType.AnalogInputLite
                Debugger.Break()
            Case BacnetObjectType.AnalogOutput
                Return "analog_output"
            Case BacnetObjectType.AnalogValue
                Return "analog_value"
            Case BacnetObjectType.AnalogValuePriority
                Return "analog_value"
            Case BacnetObjectType.BinaryInput
                Return "binary_input"
            Case BacnetObjectType.BinaryInputLite
                Debugger.Break()
            Case BacnetObjectType.BinaryOutput
                Return "binary_output"
            Case BacnetObjectType.BinaryValue
                Return "binary_value"
            Case BacnetObjectType.BinaryValuePriority
                Return "binary_value"
            Case BacnetObjectType.MultistateInput
                Return "multi_state_input"
            Case BacnetObjectType.MultistateInputLite
                Debugger.Break()
            Case BacnetObjectType.MultistateOutput
                Return "multi_state_output"
            Case BacnetObjectType.MultistateValue
                Return "multi_state_value"
            Case BacnetObjectType.MultistateValuePriority
                Return "multi_state_value"
            Case Else
                Debugger.Break()
        End Select

        Return String.Empty
    End Function

    Shared Function NiagaraObjectTypeStringToBacnetObjectType(ByVal strNiagaraObjectType As String, ByVal boolPriority As Boolean) As BacnetObjectType
        ' Unrecognised text breaks into the debugger when one is attached and returns
        ' BacnetObjectType.Unknown.
        Select Case strNiagaraObjectType
            Case "analog_input"
                Return BacnetObjectType.AnalogInput
            Case "analog_output"
                Return BacnetObjectType.AnalogOutput
            Case "analog_value"
                ' The Priority flag matters only for the three value types, and the input and
                ' output strings ignore it.
                If boolPriority Then Return BacnetObjectType.AnalogValuePriority Else Return BacnetObjectType.AnalogValue
            Case "binary_input"
                Return BacnetObjectType.BinaryInput
            Case "binary_output"
                Return BacnetObjectType.BinaryOutput
            Case "binary_value"
                If boolPriority Then Return BacnetObjectType.BinaryValuePriority Else Return BacnetObjectType.BinaryValue
            Case "multi_state_input"
                Return BacnetObjectType.MultistateInput
            Case "multi_state_output"
                Return BacnetObjectType.MultistateOutput
            Case "multi_state_value"
                If boolPriority Then Return BacnetObjectType.MultistateValuePriority Else Return BacnetObjectType.MultistateValue
            Case Else
                If Debugger.IsAttached Then Debugger.Break()
                Return BacnetObjectType.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Orders objects by Name with String.Compare, which is culture-sensitive and case-sensitive,
    ''' for use with List.Sort or similar.
    ''' </summary>
    Class NameComparer
        Implements IComparer(Of BacnetObject)

        Function Compare(ByVal x As BacnetObject, ByVal y As BacnetObject) As Integer Implements System.Collections.Generic.IComparer(Of BacnetObject).Compare
            Return String.Compare(x.Name, y.Name)
        End Function
    End Class
End Class
End Namespace
