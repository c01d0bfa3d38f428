' Writes the constant default input values of one ASD block into its generated Niagara XML and
' records a report code and note on each attribute it handles. SetDeviceDefaultInputValues picks,
' by block type, which ASD attributes map to which Niagara default properties and which named
' child object holds them, then calls one of three private writers. Each writer reads the
' attribute, converts its constant text through the GCM block attribute table, and writes the
' result under the target element's properties. It reads blockDevice.PmGenXmlElement and searches
' it for the named child objects, so that XML must already hold them when this runs.
Imports System.Xml
Imports Aldenor.Qt.Compiler.VeltaLiaCompilerReportCodes
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile

Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices

Imports Aldenor.Xml.SwXml

Namespace Compiler
    Partial Public Class VeltaLiaCompilerAsdGcmToUnc


#Region " Attribute Shared Function Helpers "

        ''' <summary>
        ''' Each branch pairs an ASD attribute name with a Niagara property name and the child
        ''' object that holds it, where the child is matched by its "name" attribute. An empty child
        ''' name makes the writer use the device element itself. Attributes that are missing or not
        ''' constant are skipped by the writers, so a block with every input linked gets no defaults
        ''' written.
        ''' </summary>
        Public Shared Sub SetDeviceDefaultInputValues(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal blockDevice As VeltaLiaAsdBlockNode, _
                                                      ByVal gcm As VeltaLiaGcmDeviceNode)

            Dim strError As String = String.Empty

            ' Every writer looks up its attribute's entry in this table by block type and
            ' attribute name, and that entry does the text conversion.
            Dim tblAttributes As PmCompilerAsdBlockAttributeTable = pmcParams.GcmBlockAttributeTable
            Dim xmlDevice As XmlElement = blockDevice.PmGenXmlElement

            ' Block type matching is by exact string, so a type outside these branches reaches the
            ' Else branch.
            Dim strBlockType As String = blockDevice.BlockType.Value

            If (strBlockType = "ZONE2") Then

                Dim ai As Integer
                ' String.Concat with the loop counter builds the paired names, e.g. ai = 3 gives
                ' "AIN3" and "emsAvDefaultValue3", both written on the MZ2EmsAi child.
                For ai = 1 To 8
                    SetDeviceDefaultInputValueFloat(blockDevice, String.Concat("AIN", ai), String.Concat("emsAvDefaultValue", ai), _
                                               xmlDevice, "MZ2EmsAi", tblAttributes)
                Next

                ' DIN1 to DIN8 are packed into one emsDefault flags structure of size 8 instead of
                ' eight separate properties.
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "DIN#", 8, "emsDefault", xmlDevice, "MZ2EmsDi", tblAttributes)
                ' EMSCO has no "#" and a size of 1, so it becomes a one-bit flags structure on the
                ' device element itself.
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "EMSCO", 1, "emsControlDefault", xmlDevice, String.Empty, tblAttributes)

            ElseIf (strBlockType = "PEM1") Then

                Dim ai As Integer
                ' PEM1 has 16 analog defaults but, below, only 4 digital bits.
                For ai = 1 To 16
                    SetDeviceDefaultInputValueFloat(blockDevice, String.Concat("AIN", ai), String.Concat("emsAvDefaultValue", ai), _
                                               xmlDevice, "PemEmsAi", tblAttributes)
                Next
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "DIN#", 4, "emsDInDefault", xmlDevice, "PemEmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "EMSCO", 1, "emsControlDefault", xmlDevice, String.Empty, tblAttributes)

            ElseIf (strBlockType = "LIM") Then

                Dim ai As Integer
                ' LIM carries 24 analog defaults on the LimEmsAi child.
                For ai = 1 To 24
                    SetDeviceDefaultInputValueFloat(blockDevice, String.Concat("AIN", ai), String.Concat("emsAvDefaultValue", ai), _
                                               xmlDevice, "LimEmsAi", tblAttributes)
                Next

                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "DIN#", 8, "emsDefault", xmlDevice, "LimEmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "EMSCO", 1, "emsControlDefault", xmlDevice, String.Empty, tblAttributes)

            ElseIf (strBlockType = "MN") Then

                Dim ai As Integer
                For ai = 1 To 8
                    SetDeviceDefaultInputValueFloat(blockDevice, String.Concat("AIN", ai), String.Concat("emsAvDefaultValue", ai), _
                                               xmlDevice, "MN2kEmsAi", tblAttributes)
                Next
                ' MN is the reverse of PEM1: 8 analog inputs but a 16-bit digital flags structure.
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "DIN#", 16, "emsDefault", xmlDevice, "MN2kEmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "EMSCO", 1, "emsControlDefault", xmlDevice, String.Empty, tblAttributes)

            ElseIf (strBlockType = "FLO2") Then

                ' FLO2 uses named analog attributes instead of numbered ones, and all of them go
                ' on the MF2EmsAi child.
                SetDeviceDefaultInputValueFloat(blockDevice, "EAO1", "emsAnalogOut1Default", xmlDevice, "MF2EmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "ECLSP", "emsCoolSetpointDefault", xmlDevice, "MF2EmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "EHTSP", "emsHeatSetpointDefault", xmlDevice, "MF2EmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "EFNSP", "emsFanSetpointDefault", xmlDevice, "MF2EmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "EFLMX", "emsMaxFlowDefault", xmlDevice, "MF2EmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "EFLMN", "emsMinFlowDefault", xmlDevice, "MF2EmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "EUCSP", "emsUnoccCoolSetpointDefault", xmlDevice, "MF2EmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "EUHSP", "emsUnoccHeatSetpointDefault", xmlDevice, "MF2EmsAi", tblAttributes)

                ' Each single digital input here becomes its own one-bit flags structure, not a
                ' plain boolean property.
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "WRMST", 1, "warmStartDefault", xmlDevice, "MF2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FOPN", 1, "forceDamperOpenDefault", xmlDevice, "MF2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FCLS", 1, "forceDamperCloseDefault", xmlDevice, "MF2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FMX", 1, "forceDamperMaxDefault", xmlDevice, "MF2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FMN", 1, "forceDamperMinDefault", xmlDevice, "MF2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "HTDIS", 1, "heatDisableDefault", xmlDevice, "MF2EmsDi", tblAttributes)

                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "EOCCM", 1, "emsOccupiedDefault", xmlDevice, "MF2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "EREVA", 1, "emsReverseDefault", xmlDevice, "MF2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "EMWAM", 1, "emsMornWarmUpDefault", xmlDevice, "MF2EmsDi", tblAttributes)
                ' DO1CD to DO4CD are packed into a 4-bit DOSatCommandDefault structure.
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "DO#CD", 4, "DOSatCommandDefault", xmlDevice, "MF2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "EMSCO", 1, "emsControlDefault", xmlDevice, String.Empty, tblAttributes)

            ElseIf (strBlockType = "MNFLO") Then

                SetDeviceDefaultInputValueFloat(blockDevice, "ECLSP", "emsCoolSetpointDefault", xmlDevice, "MnFloEmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "EHTSP", "emsHeatSetpointDefault", xmlDevice, "MnFloEmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "EUHSP", "emsUnoccHeatSetpointDefault", xmlDevice, "MnFloEmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "EFLMX", "emsMaxFlowDefault", xmlDevice, "MnFloEmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "EFLMN", "emsMinFlowDefault", xmlDevice, "MnFloEmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "ERHMN", "emsReheatMinFlowDefault", xmlDevice, "MnFloEmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "EUCMF", "emsUnoccMinFlowDefault", xmlDevice, "MnFloEmsAi", tblAttributes)

                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FOPN", 1, "forceDamperOpenDefault", xmlDevice, "MnFloEmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FCLS", 1, "forceDamperCloseDefault", xmlDevice, "MnFloEmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FMX", 1, "forceDamperMaxDefault", xmlDevice, "MnFloEmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FMN", 1, "forceDamperMinDefault", xmlDevice, "MnFloEmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FRHMN", 1, "forceReheatMinDefault", xmlDevice, "MnFloEmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "CLOVR", 1, "clearOverridesDefault", xmlDevice, "MnFloEmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "HTDIS", 1, "heatDisableDefault", xmlDevice, "MnFloEmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "EMWAM", 1, "emsMornWarmUpDefault", xmlDevice, "MnFloEmsDi", tblAttributes)

                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "EOCCM", 1, "emsOccupiedDefault", xmlDevice, "MnFloEmsDi", tblAttributes)
                ' MNFLO packs DO1CD to DO3CD, giving a 3-bit structure instead of FLO2's 4 bits.
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "DO#CD", 3, "DOSatCommandDefault", xmlDevice, "MnFloEmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "EMSCO", 1, "emsControlDefault", xmlDevice, String.Empty, tblAttributes)


            ElseIf (strBlockType = "SGRP2") Then

                ' HIPRI is the only input written through the plain boolean writer, so it lands as
                ' a single property text on the device element. SGRP2 is also the one branch with
                ' no EMSCO call.
                SetDeviceDefaultInputValueBoolean(blockDevice, "HIPRI", "highPriorityDefault", xmlDevice, String.Empty, tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "AIN1", "emsAvDefaultValue1", xmlDevice, "SGRP2EmsAi", tblAttributes)
                SetDeviceDefaultInputValueFloat(blockDevice, "AIN2", "emsAvDefaultValue2", xmlDevice, "SGRP2EmsAi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "DIN#", 8, "emsDefault", xmlDevice, "SGRP2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "BCENA", 1, "broadcastEnableDefault", xmlDevice, "SGRP2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FOPN", 1, "forceDamperOpenDefault", xmlDevice, "SGRP2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FCLS", 1, "forceDamperCloseDefault", xmlDevice, "SGRP2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FMX", 1, "forceDamperToMaxDefault", xmlDevice, "SGRP2EmsDi", tblAttributes)
                SetDeviceDefaultInputValueBooleanFlags(blockDevice, "FMN", 1, "forceDamperToMinDefault", xmlDevice, "SGRP2EmsDi", tblAttributes)

            Else
                ' An unrecognised block type writes nothing and leaves its attributes' report
                ' codes untouched.
                System.Diagnostics.Debugger.Break()
            End If

        End Sub


        ''' <summary>
        ''' Nothing is written, and no report code is set, when the attribute is absent or its value
        ''' is not constant. A missing table entry or a conversion error sets ErrorDataNotFound and
        ''' returns before any XML is changed. Only a successful conversion reaches the write and
        ''' the success report.
        ''' </summary>
        Private Shared Sub SetDeviceDefaultInputValueFloat(ByVal blockDevice As VeltaLiaAsdBlockNode, ByVal strAttributeName As String, _
                                                           ByVal strDefaultProperyName As String, _
                                                           ByVal xmlDevice As XmlElement, ByVal strChildObjectName As String, _
                                                           ByVal tblAttributes As PmCompilerAsdBlockAttributeTable)

            Dim strError As String = String.Empty
            ' The Attributes lookup gives Nothing for a name the block does not carry, which is
            ' handled by the first branch below.
            Dim atr As VeltaLiaAsdBlockAttributeNode = blockDevice.Attributes(strAttributeName)

            If atr Is Nothing Then
                'attribute not found in ASD block. This can happen if attribute is only partially linked to another attribute.
            ElseIf (atr.ValueIsConstant()) Then
                ' The lookup key uses the attribute's own parent block type together with the
                ' attribute name.
                Dim aec As PmCompilerAsdBlockAttributeTableEntry = tblAttributes.GetEntry(atr.ParentBlock.BlockType.Value, atr.AttributeName.Value, strError)
                ' Both a Nothing entry and a non-empty error text are treated as failure, so the
                ' reported note is fixed text rather than the lookup's error.
                If aec Is Nothing OrElse strError <> String.Empty Then
                    atr.PmGenAttributeReportCode = AsdAttributeReportCode.ErrorDataNotFound
                    atr.PmGenAttributeReportNote = "Unable to find Attribute Table Entry"
                    Return
                End If

                Dim strAttributeValueASD As String = atr.AttributeValue.Value
                ' strError is known to be empty on entry here, because the previous check returns
                ' otherwise. Any text it holds afterwards therefore comes from this conversion.
                Dim strAttributeValueNiagara As String = aec.AttributeValueTextToNiagaraXmlValue(atr.AttributeValue.Value, strError)

                If strError <> String.Empty Then
                    atr.PmGenAttributeReportCode = AsdAttributeReportCode.ErrorDataNotFound
                    atr.PmGenAttributeReportNote = strError
                    Return
                End If

                ' The property goes on the device element unless a child object name was given, in
                ' which case the child whose "name" attribute matches is used.
                Dim xmlChildObject As XmlElement = xmlDevice
                If (strChildObjectName <> String.Empty) Then
                    xmlChildObject = FindChildElementByAttributeValue(xmlDevice, "name", strChildObjectName)
                End If
                ' The default value is written under the properties container of the chosen
                ' element, not directly on the element.
                Dim xmlProperties As XmlElement = VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlChildObject)

                SetChildNodeText(xmlProperties, strDefaultProperyName, strAttributeValueNiagara, True)

                ' The note repeats the converted Niagara text, so the report shows exactly what
                ' was written.
                atr.PmGenAttributeReportCode = AsdAttributeReportCode.NormalConstantInputSetAsDefaultInBlock
                atr.PmGenAttributeReportNote = String.Concat("Constant input value set as Default Input Value '", strAttributeValueNiagara, "' as property in generated block")

            End If
        End Sub


        ''' <summary>
        ''' Follows the same steps as SetDeviceDefaultInputValueFloat, including conversion through
        ''' AttributeValueTextToNiagaraXmlValue. A boolean sent through here is therefore written as
        ''' one property text, not as a bit in a flags structure.
        ''' </summary>
        Private Shared Sub SetDeviceDefaultInputValueBoolean(ByVal blockDevice As VeltaLiaAsdBlockNode, ByVal strAttributeName As String, _
                                                           ByVal strDefaultProperyName As String, _
                                                           ByVal xmlDevice As XmlElement, ByVal strChildObjectName As String, _
                                                           ByVal tblAttributes As PmCompilerAsdBlockAttributeTable)

            Dim strError As String = String.Empty
            Dim atr As VeltaLiaAsdBlockAttributeNode = blockDevice.Attributes(strAttributeName)

            If atr Is Nothing Then
                'attribute not found in ASD block. This can happen if attribute is only partially linked to another attribute.
            ElseIf (atr.ValueIsConstant()) Then
                Dim aec As PmCompilerAsdBlockAttributeTableEntry = tblAttributes.GetEntry(atr.ParentBlock.BlockType.Value, atr.AttributeName.Value, strError)
                If aec Is Nothing OrElse strError <> String.Empty Then
                    atr.PmGenAttributeReportCode = AsdAttributeReportCode.ErrorDataNotFound
                    atr.PmGenAttributeReportNote = "Unable to find Attribute Table Entry"
                    Return
                End If

                ' The note below uses the converted text, not this raw ASD value.
                Dim strAttributeValueASD As String = atr.AttributeValue.Value
                Dim strAttributeValueNiagara As String = aec.AttributeValueTextToNiagaraXmlValue(atr.AttributeValue.Value, strError)

                If strError <> String.Empty Then
                    atr.PmGenAttributeReportCode = AsdAttributeReportCode.ErrorDataNotFound
                    atr.PmGenAttributeReportNote = strError
                    Return
                End If

                Dim xmlChildObject As XmlElement = xmlDevice
                If (strChildObjectName <> String.Empty) Then
                    xmlChildObject = FindChildElementByAttributeValue(xmlDevice, "name", strChildObjectName)
                End If
                Dim xmlProperties As XmlElement = VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlChildObject)

                SetChildNodeText(xmlProperties, strDefaultProperyName, strAttributeValueNiagara, True)

                atr.PmGenAttributeReportCode = AsdAttributeReportCode.NormalConstantInputSetAsDefaultInBlock
                atr.PmGenAttributeReportNote = String.Concat("Constant input value set as Default Input Value '", strAttributeValueNiagara, "' as property in generated block")

            End If
        End Sub


        ''' <summary>
        ''' Gathers a group of digital inputs into one flags structure. Bit i-1 belongs to the
        ''' attribute whose template has "#" replaced by i. For example, with size 4, DO1CD constant
        ''' true, DO3CD constant false and the other two linked: defaultState = 1 (0001), and
        ''' notActiveMap starts at 15 (1111) and has bits 0 and 2 cleared, giving 10 (1010). The
        ''' written values are then size 4, defaultState 1 and notActiveMap 10.
        ''' </summary>
        Private Shared Sub SetDeviceDefaultInputValueBooleanFlags(ByVal blockDevice As VeltaLiaAsdBlockNode, ByVal strAttributeNameTemplate As String, ByVal intSize As Integer, _
                                                           ByVal strDefaultProperyName As String, _
                                                           ByVal xmlDevice As XmlElement, ByVal strChildObjectName As String, _
                                                           ByVal tblAttributes As PmCompilerAsdBlockAttributeTable)

            Dim strError As String = String.Empty

            Dim intDefaultState As Integer = 0
            ' All bits start marked not active, and each constant that converts clears its own
            ' bit. The callers in this code pass sizes from 1 to 16, so the shift stays well
            ' inside Integer range.
            Dim intcoverMap As Integer = (1 << intSize) - 1
            Dim blnHasAttributes As Boolean = False

            For intBitIndex As Integer = 1 To intSize
                ' The replacement turns "DIN#" with index 3 into "DIN3". A template without "#",
                ' such as "EMSCO", is used unchanged, which is why those calls pass a size of 1.
                Dim atr As VeltaLiaAsdBlockAttributeNode = blockDevice.Attributes(strAttributeNameTemplate.Replace("#", intBitIndex.ToString))

                If atr Is Nothing Then
                    'attribute not found in ASD block. This can happen if attribute is only partially linked to another attribute.
                ElseIf (atr.ValueIsConstant()) Then
                    Dim aec As PmCompilerAsdBlockAttributeTableEntry = tblAttributes.GetEntry(atr.ParentBlock.BlockType.Value, atr.AttributeName.Value, strError)
                    If aec Is Nothing OrElse strError <> String.Empty Then
                        atr.PmGenAttributeReportCode = AsdAttributeReportCode.ErrorDataNotFound
                        atr.PmGenAttributeReportNote = "Unable to find Attribute Table Entry"
                        ' A bit that fails lookup stays 0 in defaultState and stays set in
                        ' notActiveMap. It also does not count toward blnHasAttributes.
                        Continue For
                    End If

                    ' Unlike the single-value writers, the value here is converted to a Boolean so
                    ' it can be packed into the mask.
                    Dim blnvalue As Boolean = aec.AttributeValueTextToBoolean(atr.AttributeValue.Value, strError)

                    If strError <> String.Empty Then
                        atr.PmGenAttributeReportCode = AsdAttributeReportCode.ErrorDataNotFound
                        atr.PmGenAttributeReportNote = strError
                        Continue For
                    End If

                    If (blnvalue) Then
                        ' Only constants that convert to True set their bit. A constant False
                        ' leaves the bit 0 but still clears it from the not-active map below.
                        intDefaultState = intDefaultState Or (1 << (intBitIndex - 1))
                    End If

                    ' XOR clears the bit because each index is visited once and its bit started
                    ' set. This works only while indexes are not repeated.
                    intcoverMap = intcoverMap Xor (1 << (intBitIndex - 1))

                    atr.PmGenAttributeReportCode = AsdAttributeReportCode.NormalConstantInputSetAsDefaultInBlock
                    ' The note gives the 1-based bit index, which is one more than the shift
                    ' position used in the masks.
                    atr.PmGenAttributeReportNote = "Constant input value set as Default Input Value '" & blnvalue.ToString() & " (bit " & intBitIndex & ")' as property in generated block"

                    blnHasAttributes = True
                End If
            Next

            ' The flags element is created only when at least one bit had a converted constant.
            ' Otherwise the generated XML is left with no structure for this group.
            If (blnHasAttributes) Then
                Dim xmlChildObject As XmlElement = xmlDevice
                If (strChildObjectName <> String.Empty) Then
                    xmlChildObject = FindChildElementByAttributeValue(xmlDevice, "name", strChildObjectName)
                End If
                Dim xmlProperties As XmlElement = VeltaLiaNiagaraXmlFile.Node.GetProperties(xmlChildObject)

                ' The new element is named after the default property and holds the size, the
                ' default state bits and the not-active mask as child texts.
                Dim xmlChild As XmlElement = CreateChildElementNode(xmlProperties, strDefaultProperyName)
                SetChildNodeText(xmlChild, "size", intSize.ToString(), True)
                SetChildNodeText(xmlChild, "defaultState", intDefaultState.ToString, True)
                ' notActiveMap marks the bits whose inputs had no usable constant, so only the
                ' bits cleared in it carry a default.
                SetChildNodeText(xmlChild, "notActiveMap", intcoverMap.ToString(), True)
            End If
        End Sub



#End Region

    End Class

End Namespace
