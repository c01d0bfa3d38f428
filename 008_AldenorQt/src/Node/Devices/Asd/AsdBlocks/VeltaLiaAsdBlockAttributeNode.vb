' Holds one named attribute of an ASD block (name, value and type text, plus LON network-variable
' index, element and display text) and reads that value in the light of its parent block. The
' parent block's BlockFormat decides how most methods behave. Gcm and Toc blocks refer to other
' blocks by type and name, while GcmList and TocList blocks use type and a numeric type index. The
' instance methods that read Me.ParentBlock.BlockFormat therefore need ParentBlock set before they
' are called. A value such as "TYPE:X:ATTR" is parsed as a pointer and resolved against a block
' list to reach another attribute. The PmGen fields carry link and report results, which are reset
' together and tested by PmGenAttributeHasException.
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Devices.Lon
Imports Aldenor.Qt.Node.Devices.Lon.Snvt
Imports Aldenor.Qt.Compiler


Namespace Node.Devices.Asd.AsdBlocks
Public Class VeltaLiaAsdBlockAttributeNode
    Inherits Node.Base.VeltaLiaNode


#Region " Public Enums "
    ''' <summary>
    ''' Type of the PmGenLinkLonLinkType field; ClearPmGenFields resets that field to None.
    ''' </summary>
    Public Enum LonLinkType
        None
        Direct
        MuxDemux
        [Enum]
        FlexAnalog
        ToEnumFromEnum
        AI
        BsToFs
        FsToBs
        AptOverride
    End Enum


    ''' <summary>
    ''' Used as bit flags: FormatGcmAndNiagara is 3, that is 1 Or 2, so a test of (value And
    ''' FormatGcm) &gt; 0 matches both FormatGcm and FormatGcmAndNiagara.
    ''' </summary>
    Public Enum ToStringOptions
        None = 0
        FormatGcm = 1
        FormatNiagara = 2
        FormatGcmAndNiagara = 3
    End Enum
#End Region


#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Storing the parent here lets the format-dependent methods work at once, without a separate
    ''' ParentBlock assignment.
    ''' </summary>
    Public Sub New(ByVal blockParent As VeltaLiaAsdBlockNode)
        MyBase.New()
        Me.ParentBlock = blockParent
    End Sub

    ''' <summary>
    ''' Writes through the lazily created Dx wrappers. ParentBlock stays Nothing, so
    ''' AttributeFullName returns only the bare name until a parent is assigned.
    ''' </summary>
    Public Sub New(ByVal strAttributeName As String, ByVal strAttributeValue As String, _
                   ByVal strAttributeType As String)
        MyBase.New()
        Me.AttributeName.Value = strAttributeName
        Me.AttributeValue.Value = strAttributeValue
        Me.AttributeType.Value = strAttributeType
    End Sub
#End Region


#Region " Load Methods "
    ''' <summary>
    ''' The base load runs first, and any non-empty string it returns is treated as an error message
    ''' and passed back unchanged. String.Empty means success.
    ''' </summary>
    Public Overloads Function LoadFromDataRow(ByVal drAttr As DataRow, ByVal boolLoadPmGenFields As Boolean) As String
        Dim strResult As String = MyBase.LoadFromDataRow(drAttr)
        If strResult <> String.Empty Then Return strResult

        Me.BlockAttributeID = SwDataRow.GetIntegerValue(drAttr, "BlockAttributeID", 0, 0)

        ' The PmGen report fields are read only when asked for; otherwise they keep whatever
        ' values they already had.
        If boolLoadPmGenFields Then
            Me.PmGenAttributeReportNote = SwDataRow.GetStringValue(drAttr, "PmGenAttributeReportNote", "", "")
            Me.PmGenAttributeReportNote = SwDataRow.GetStringValue(drAttr, "PmGenAttributeReportNote", "", "")
            Me.PmGenAttributeReportCode = SwDataRow.GetIntegerValue(drAttr, "PmGenAttributeReportCode", 0, 0)
        End If

        Return String.Empty
    End Function
#End Region


#Region " Node Property Definitions "
    ''' <summary>
    ''' Shared cache that every instance of this class reads, built on first access through
    ''' NodePropertyDefinitions.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
        Get
            If mvarNodePropertyDefinitions Is Nothing Then
                mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
                InitializePropertyDefinitions(mvarNodePropertyDefinitions)
            End If
            Return mvarNodePropertyDefinitions
        End Get
    End Property


    ''' <summary>
    ''' Base definitions are added before the six attribute-specific ones, all flagged InDatabase.
    ''' Each name matches a property of this class.
    ''' </summary>
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
        MyBase.InitializePropertyDefinitions(listDefinitions)
        listDefinitions.AddPropertyDefinition("AttributeName", "Attribute Name", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
        listDefinitions.AddPropertyDefinition("AttributeValue", "Attribute Value", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
        listDefinitions.AddPropertyDefinition("AttributeType", "Attribute Type", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
        listDefinitions.AddPropertyDefinition("LonNvIndex", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
        listDefinitions.AddPropertyDefinition("LonNvElement", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
        listDefinitions.AddPropertyDefinition("LonNvDisplayText", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    End Sub
#End Region


#Region " Properties "
    ''' <summary>
    ''' Lazy creation means this property never returns Nothing, so the constructor and callers can
    ''' assign .Value directly.
    ''' </summary>
    Public ReadOnly Property AttributeName() As VeltaLiaDxString
        Get
            If (mvarAttributeName Is Nothing) Then mvarAttributeName = New VeltaLiaDxString
            Return mvarAttributeName
        End Get
    End Property
    Private mvarAttributeName As VeltaLiaDxString

    Public ReadOnly Property AttributeValue() As VeltaLiaDxString
        Get
            If (mvarAttributeValue Is Nothing) Then mvarAttributeValue = New VeltaLiaDxString
            Return mvarAttributeValue
        End Get
    End Property
    Private mvarAttributeValue As VeltaLiaDxString

    Public ReadOnly Property AttributeType() As VeltaLiaDxString
        Get
            If (mvarAttributeType Is Nothing) Then mvarAttributeType = New VeltaLiaDxString
            Return mvarAttributeType
        End Get
    End Property
    Private mvarAttributeType As VeltaLiaDxString

    ''' <summary>
    ''' Same lazy pattern as the string properties, so .Value can be read or set even before any
    ''' load.
    ''' </summary>
    Public ReadOnly Property LonNvIndex() As VeltaLiaDxInteger
        Get
            If (mvarLonNvIndex Is Nothing) Then mvarLonNvIndex = New VeltaLiaDxInteger
            Return mvarLonNvIndex
        End Get
    End Property
    Private mvarLonNvIndex As VeltaLiaDxInteger

    Public ReadOnly Property LonNvElement() As VeltaLiaDxInteger
        Get
            If (mvarLonNvElement Is Nothing) Then mvarLonNvElement = New VeltaLiaDxInteger
            Return mvarLonNvElement
        End Get
    End Property
    Private mvarLonNvElement As VeltaLiaDxInteger

    Public ReadOnly Property LonNvDisplayText() As VeltaLiaDxString
        Get
            If (mvarLonNvDisplayText Is Nothing) Then mvarLonNvDisplayText = New VeltaLiaDxString
            Return mvarLonNvDisplayText
        End Get
    End Property
    Private mvarLonNvDisplayText As VeltaLiaDxString

    Private mvarParentBlockQt As VeltaLiaAsdBlockNode

    ''' <summary>
    ''' A plain holder with no lazy creation, so it is Nothing until something assigns it.
    ''' </summary>
    Public Property LonNv() As VeltaLiaLonNv
        Get
            Return mvarLonNv
        End Get
        Set(ByVal Value As VeltaLiaLonNv)
            mvarLonNv = Value
        End Set
    End Property
    Private mvarLonNv As VeltaLiaLonNv

    'Migration Transition
    Public Overridable Property ParentBlock() As VeltaLiaAsdBlockNode
        Get
            Return mvarParentBlock
        End Get
        Set(ByVal Value As VeltaLiaAsdBlockNode)
            mvarParentBlock = Value
        End Set
    End Property
    Private mvarParentBlock As VeltaLiaAsdBlockNode

    Public Overridable Property VisShape() As Microsoft.Office.Interop.Visio.Shape
        Get
            Return mvarVisShape
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Visio.Shape)
            mvarVisShape = Value
        End Set
    End Property
    Private mvarVisShape As Microsoft.Office.Interop.Visio.Shape


    'Migration Hack!
    Public Overridable Property ExternalPointerListShape() As Microsoft.Office.Interop.Visio.Shape
        Get
            Return mvarExternalPointerListShape
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Visio.Shape)
            mvarExternalPointerListShape = Value
        End Set
    End Property
    Private mvarExternalPointerListShape As Microsoft.Office.Interop.Visio.Shape

    ''' <summary>
    ''' Filled from the "BlockAttributeID" column by LoadFromDataRow.
    ''' </summary>
    Public Property BlockAttributeID() As Integer
        Get
            Return mvarBlockAttributeID
        End Get
        Set(ByVal Value As Integer)
            mvarBlockAttributeID = Value
        End Set
    End Property
    Private mvarBlockAttributeID As Integer
#End Region


#Region " PmGen Properties and Methods "
    ''' <summary>
    ''' The link SWID and property are joined by PmGenLinkSwidEx and AttributePmGenSwidEx. The
    ''' shadow pair is joined by PmGenLinkLonShadowSwidEx.
    ''' </summary>
    Public PmGenLinkSwid As String = String.Empty
    Public PmGenLinkProperty As String = String.Empty
    Public PmGenLinkLonLinkType As LonLinkType
    Public PmGenLinkLonShadowSwid As String = String.Empty
    Public PmGenLinkLonShadowProperty As String = String.Empty
    Public PmGenIsInputLinkedToSetpoint As Boolean


    ''' <summary>
    ''' Resets every link and report field to empty, None or False. After this,
    ''' PmGenAttributeHasException depends only on how the None report code compares with its range
    ''' test.
    ''' </summary>
    Public Sub ClearPmGenFields()
        Me.PmGenLinkSwid = String.Empty
        Me.PmGenLinkProperty = String.Empty
        Me.PmGenLinkLonLinkType = LonLinkType.None
        Me.PmGenLinkLonShadowSwid = String.Empty
        Me.PmGenLinkLonShadowProperty = String.Empty
        Me.PmGenIsInputLinkedToSetpoint = False

        Me.PmGenAttributeReportNote = String.Empty
        Me.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.None
    End Sub

    ''' <summary>
    ''' Keys on the SWID alone. Swid "AB1" with property "OUT" gives "AB1.OUT", while an empty
    ''' property still gives "AB1.".
    ''' </summary>
    Public Function PmGenLinkSwidEx() As String
        If Me.PmGenLinkSwid = String.Empty Then Return String.Empty
        Return Me.PmGenLinkSwid & "." & Me.PmGenLinkProperty
    End Function

    Public Function PmGenLinkLonShadowSwidEx() As String
        If Me.PmGenLinkLonShadowSwid = String.Empty Then Return String.Empty
        Return Me.PmGenLinkLonShadowSwid & "." & Me.PmGenLinkLonShadowProperty
    End Function


    Public Function PmGenAttributeHasException() As Boolean
        ' True when there is a note but the code is None, or when the code lies outside 1000 to
        ' 7999. For example, code 8000 gives True whatever the note, and code 1200 gives False.
        Return (Me.PmGenAttributeReportNote <> String.Empty AndAlso Me.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.None) OrElse Not (Me.PmGenAttributeReportCode < 8000 AndAlso Me.PmGenAttributeReportCode >= 1000)
    End Function


    Public Property PmGenAttributeReportNote() As String
        Get
            Return mvarPmGenAttributeReportNote
        End Get
        Set(ByVal Value As String)
            mvarPmGenAttributeReportNote = Value
        End Set
    End Property
    ''' <summary>
    ''' Starts as String.Empty, so the note comparisons in PmGenAttributeHasException work before
    ''' any load.
    ''' </summary>
    Private mvarPmGenAttributeReportNote As String = String.Empty

    'The Code about this attribute in this block
    Public Property PmGenAttributeReportCode() As VeltaLiaCompilerReportCodes.AsdAttributeReportCode
        Get
            Return mvarPmGenAttributeReportCode
        End Get
        Set(ByVal Value As VeltaLiaCompilerReportCodes.AsdAttributeReportCode)
            mvarPmGenAttributeReportCode = Value
        End Set
    End Property
    Private mvarPmGenAttributeReportCode As VeltaLiaCompilerReportCodes.AsdAttributeReportCode
#End Region


#Region " ToString-Like Methods "
    ''' <summary>
    ''' Produces only the GCM-style name. None is treated like FormatGcm, but FormatNiagara alone (2
    ''' And 1 = 0) returns String.Empty.
    ''' </summary>
    Public Function ToString(Optional ByVal intFormat As ToStringOptions = ToStringOptions.FormatGcm) As String
        Dim strResult As String = String.Empty

        If (intFormat = ToStringOptions.None) OrElse ((intFormat And ToStringOptions.FormatGcm) > 0) Then
            strResult = Me.AttributeFullName(False)
        End If

        Return strResult
    End Function


    ''' <summary>
    ''' Unlike PmGenLinkSwidEx, this checks the property rather than the SWID and returns
    ''' placeholder text instead of an empty string.
    ''' </summary>
    Public Function AttributePmGenSwidEx() As String

        If PmGenLinkProperty = String.Empty Then
            Return "<Niagara Attribute Undefined>"
        Else
            Return Me.PmGenLinkSwid & "." & Me.PmGenLinkProperty
        End If
    End Function


    ''' <summary>
    ''' With no parent the bare name is returned. Gcm and Toc give "TypeAndName:Attr", optionally
    ''' prefixed by the parent GCM name. The list formats give "TypeAndTypeIndex:Attr" and ignore
    ''' boolIncludeDeviceName. Any other format returns String.Empty.
    ''' </summary>
    Public Function AttributeFullName(Optional ByVal boolIncludeDeviceName As Boolean = False) As String
        Dim strResult As String = String.Empty

        If Me.ParentBlock Is Nothing Then Return Me.AttributeName.Value

        Select Case Me.ParentBlock.BlockFormat
            Case VeltaLiaAsdBlockFormat.Gcm, VeltaLiaAsdBlockFormat.Toc
                strResult = Me.ParentBlock.BlockTypeAndName() & ":" & Me.AttributeName.Value
                If boolIncludeDeviceName Then
                    strResult = Me.ParentBlock.BlockManager.ParentGcm.GcmName & ":" & strResult
                End If

            Case VeltaLiaAsdBlockFormat.GcmList, VeltaLiaAsdBlockFormat.TocList
                strResult = Me.ParentBlock.BlockTypeAndTypeIndex() & ":" & Me.AttributeName.Value
        End Select

        Return strResult
    End Function
#End Region


#Region " Here's where we handle the Pointers to Blocks "
    ''' <summary>
    ''' Parses the value as a three-part pointer and hands back the parts through ByRef arguments.
    ''' For example, "PID:LOOP1:OUT" in Gcm format gives type PID, name LOOP1 and attribute OUT.
    ''' boolIsInverted is only ever set to True here, so callers must start it at False.
    ''' </summary>
    Public Shared Function ValueIsPointer(ByVal strAttributeValue As String, _
                                          ByVal intBlockFormat As VeltaLiaAsdBlockFormat, _
                                          ByRef strBlockType As String, _
                                          ByRef intBlockTypeIndex As Integer, _
                                          ByRef strBlockName As String, _
                                          ByRef strAttributeName As String, _
                                          ByRef boolIsInverted As Boolean) As Boolean

        strAttributeValue = strAttributeValue.Trim()
        Dim arrAttributeValue() As String = strAttributeValue.Split(":"c)
        ' Requires exactly three colon-separated parts; "A:B" or "A:B:C:D" is not a pointer.
        If arrAttributeValue.Length <> 3 Then Return False

        'This is because the Value for every type of attribute is accessible in both compact and long format NsdAttributes.
        If IsNumeric(arrAttributeValue(0)) Then Return False

        'Must not have any spaces in the Block Type or Name
        For Each element As String In arrAttributeValue
            If InStr(element, " ") > 0 Then Return False
        Next

        'A block type beginning with NET or NW is not a pointer
        If arrAttributeValue(0).StartsWith("NET") OrElse arrAttributeValue(0).StartsWith("NW") Then Return False

        Select Case intBlockFormat
            Case VeltaLiaAsdBlockFormat.None
                ' For None, no parts are copied out, yet the function still goes on to return
                ' True.
                Debugger.Break()

            Case VeltaLiaAsdBlockFormat.Gcm, VeltaLiaAsdBlockFormat.Toc
                strBlockType = arrAttributeValue(0)
                strBlockName = arrAttributeValue(1)
                strAttributeName = arrAttributeValue(2)

            Case VeltaLiaAsdBlockFormat.GcmList, VeltaLiaAsdBlockFormat.TocList
                strBlockType = arrAttributeValue(0)

                'Detect an iNET-convention inverted pointer to a block type (convert to internal convention)
                If strBlockType.StartsWith("-") Then
                    ' Example: "-SCHED:3:OUT" gives type "SCHED", index 3, attribute "OUT", with
                    ' boolIsInverted set.
                    strBlockType = Mid(strBlockType, 2)
                    boolIsInverted = True
                End If

                intBlockTypeIndex = SwInteger.Parse(arrAttributeValue(1), 0, "")
                strAttributeName = arrAttributeValue(2)
        End Select

        Return True
    End Function


    ''' <summary>
    ''' The literal arguments are passed ByRef to temporaries, so the parsed parts are discarded and
    ''' only the Boolean result is kept.
    ''' </summary>
    Public Shared Function ValueIsPointer(ByVal strAttributeValue As String, _
                                          ByVal intBlockFormat As VeltaLiaAsdBlockFormat _
                                          ) As Boolean

        Return ValueIsPointer(strAttributeValue, intBlockFormat, "", 0, "", "", False)
    End Function


    Public Function ValueIsPointer(ByRef strBlockType As String, _
                                   ByRef intBlockTypeIndex As Integer, _
                                   ByRef strBlockName As String, _
                                   ByRef strAttributeName As String, _
                                   ByRef boolIsInverted As Boolean) As Boolean

        ' Parses this attribute's own value using the parent's format, so ParentBlock must be set.
        Return ValueIsPointer(AttributeValue.Value, Me.ParentBlock.BlockFormat, strBlockType, intBlockTypeIndex, strBlockName, strAttributeName, boolIsInverted)
    End Function

    Public Function ValueIsPointer() As Boolean
        Return ValueIsPointer(AttributeValue.Value, Me.ParentBlock.BlockFormat)
    End Function


    ''' <summary>
    ''' Parsing uses the parent block's format, but the lookup branch follows
    ''' listBlocks.BlockFormat, so the two should agree. strAttributeName receives the target
    ''' attribute's name for ValueAsPointedToAttribute.
    ''' </summary>
    Public Function ValueAsPointedToBlock(ByVal listBlocks As VeltaLiaAsdBlockList, _
                                          Optional ByRef strAttributeName As String = "" _
                                          ) As VeltaLiaAsdBlockNode

        Dim boolIsInverted As Boolean
        Dim intBlockTypeIndex As Integer
        Dim strBlockType As String = String.Empty
        Dim strBlockName As String = ""

        If Not ValueIsPointer(strBlockType, intBlockTypeIndex, strBlockName, strAttributeName, boolIsInverted) Then Return Nothing

        Select Case listBlocks.BlockFormat
            Case VeltaLiaAsdBlockFormat.None
                Debugger.Break()

            Case VeltaLiaAsdBlockFormat.Gcm, VeltaLiaAsdBlockFormat.Toc
                Return listBlocks.FindByBlockTypeAndName(strBlockType, strBlockName)

            Case VeltaLiaAsdBlockFormat.GcmList, VeltaLiaAsdBlockFormat.TocList
                Return listBlocks.FindByTypeAndTypeIndex(strBlockType, intBlockTypeIndex)
        End Select
        Return Nothing
    End Function


    ''' <summary>
    ''' Resolves the pointed-to block first, then indexes its Attributes with the attribute name
    ''' parsed from the pointer.
    ''' </summary>
    Public Function ValueAsPointedToAttribute(ByVal listBlocks As VeltaLiaAsdBlockList, _
                                              Optional ByRef strAttributeName As String = "" _
                                              ) As VeltaLiaAsdBlockAttributeNode

        Dim tmpBlock As VeltaLiaAsdBlockNode = ValueAsPointedToBlock(listBlocks, strAttributeName)
        If tmpBlock Is Nothing Then Return Nothing
        Return tmpBlock.Attributes(strAttributeName)
    End Function
#End Region


#Region " Empty, Constant Value, and Null Results "

    ''' <summary>
    ''' Exactly these three sentinel strings count as "no value"; anything else, including an empty
    ''' string, does not.
    ''' </summary>
    Public Shared Function ValueIsEmpty(ByVal strAttributeValue As String) As Boolean
        Return (strAttributeValue = "EMPTY" OrElse strAttributeValue = "NOT ACTIVE" OrElse strAttributeValue = "INPUT VALUE ERROR")
    End Function

    Public Function ValueIsEmpty() As Boolean
        Return ValueIsEmpty(Me.AttributeValue.Value)
    End Function

    ''' <summary>
    ''' Constant means neither a sentinel nor a pointer. Because it calls ValueIsPointer, it also
    ''' needs ParentBlock set.
    ''' </summary>
    Public Function ValueIsConstant() As Boolean
        Return (Not ValueIsEmpty() AndAlso Not ValueIsPointer())
    End Function
#End Region


#Region " AttributeValueForNiagara Methods "
    Public Function AttributeValueBooleanForNiagara() As String
        ' Lowercases the text form of the parsed Boolean, so a True result becomes "true".
        Return SwBoolean.Parse(Me.AttributeValue.Value).ToString.ToLower
    End Function


    ''' <summary>
    ''' Sentinel values become "0". Otherwise the text before the first space is kept, and the whole
    ''' value is passed as the fallback. For example, "72.5 DEG F" gives "72.5", and "OFF" gives
    ''' "0".
    ''' </summary>
    Public Function AttributeValueFloatForNiagara() As String
        If ValueIsEmpty() Then Return "0"

        Dim strResult As String = SwString.StrLeftBeforeString(Me.AttributeValue.Value, " ", Me.AttributeValue.Value)
        If strResult = "OFF" Then Return "0"

        Return strResult
    End Function
#End Region


#Region " Identify Different Classes of Parameters "

    Public Function AttributeIsMinimizable() As Boolean
        Select Case Me.ParentBlock.BlockFormat

            Case VeltaLiaAsdBlockFormat.None
                Debugger.Break()

            Case VeltaLiaAsdBlockFormat.Gcm, VeltaLiaAsdBlockFormat.Toc
                'We are enabling all UNUI, UAV.n, and TYUI.n param for minimization.
                Static strMinimizablePrefixes() As String = {"TYUI", "UAV", "UNUI"}

                'Every attrib with one of these prefixes, which is otherwise NOT userprotected, is minimizable.
                Dim strParamname As String = Me.AttributeName.Value
                ' These two names are minimizable outright, before the prefix test is applied.
                If strParamname = "UPTIM" OrElse strParamname = "UNITS" Then Return True

                For Each strAttribName As String In strMinimizablePrefixes
                    ' A prefix must be followed by a number only. "UAV3" qualifies, while "UAVX"
                    ' fails, and so does a bare "UAV" because IsNumeric of an empty remainder is
                    ' False.
                    If strParamname.StartsWith(strAttribName) AndAlso IsNumeric(Mid(strParamname, strAttribName.Length + 1)) Then
                        Return True
                    End If
                Next

                Return False

            Case VeltaLiaAsdBlockFormat.GcmList, VeltaLiaAsdBlockFormat.TocList
                ' Only SCHED and HOLI list blocks can have minimizable attributes.
                Select Case Me.ParentBlock.BlockType.Value
                    Case "SCHED"
                        Dim intHolAnalogIndex As Integer = 0
                        Dim strParamname As String = Me.AttributeName.Value

                        'Is it tied into a Holiday Calendar?
                        If strParamname.EndsWith("OFTM") OrElse strParamname.EndsWith("ONTM") Then
                            ' The leading digit picks the holiday analog. For example, "2ONTM"
                            ' checks attribute "2AOUT". A non-digit gives 0 and leads to False.
                            intHolAnalogIndex = Val(strParamname.Chars(0))
                        ElseIf strParamname.StartsWith("ACTD") OrElse strParamname.StartsWith("ACTH") Then
                            ' For ACTD or ACTH names the holiday digit is the fifth character. For
                            ' example, "ACTD1..." checks "1AOUT".
                            intHolAnalogIndex = Val(strParamname.Chars(4))
                        Else
                            Return False
                        End If

                        If intHolAnalogIndex > 0 Then
                            Dim attrHolUsedNotUsed As VeltaLiaAsdBlockAttributeNode = Me.ParentBlock.Attributes(intHolAnalogIndex.ToString & "AOUT")

                            'If any Params are tied into a Holiday Calendar, then this block is hol-minimal.
                            If Not (attrHolUsedNotUsed Is Nothing) Then
                                ' The attribute is minimizable exactly when the matching AOUT
                                ' attribute reads "NOT USED"; if that attribute is absent, the
                                ' result is False.
                                Return attrHolUsedNotUsed.AttributeValue.Value = "NOT USED"
                            End If
                        End If
                        Return False

                    Case "HOLI"
                        Dim intHolAnalogIndex As Integer = 0
                        ' Matches on the last four characters and takes the holiday index from the
                        ' first character, as in the SCHED branch.
                        Dim strParamname As String = Right(Me.AttributeName.Value, 4)

                        If strParamname = "OFDA" OrElse strParamname = "OFTM" OrElse strParamname = "ONDA" OrElse strParamname = "ONTM" Then
                            intHolAnalogIndex = Val(Me.AttributeName.Value.Chars(0))
                        Else
                            Return False
                        End If

                        If intHolAnalogIndex > 0 Then
                            Dim attrHolUsedNotUsed As VeltaLiaAsdBlockAttributeNode = Me.ParentBlock.Attributes(intHolAnalogIndex.ToString & "AOUT")

                            'If any Params are tied into a Holiday Calendar, then this block is hol-minimal.
                            If Not (attrHolUsedNotUsed Is Nothing) Then
                                Return attrHolUsedNotUsed.AttributeValue.Value = "NOT USED"
                            End If
                        End If
                        Return False

                    Case Else
                        'Never minimizable.
                        Return False
                End Select
        End Select

        Return False
    End Function


    ''' <summary>
    ''' Maps two-letter day codes to 0 (Sunday) through 6, and "HO" to 7, so destination arrays need
    ''' at least eight slots. Unknown codes give -1.
    ''' </summary>
    Private Function DayOfWeekFromAbbreviation(ByVal strDayOfWeekTwoChar As String) As Integer
        'Sunday= 0, to Saturday = 6
        Select Case strDayOfWeekTwoChar
            Case "SU" : Return 0
            Case "MO" : Return 1
            Case "TU" : Return 2
            Case "WE" : Return 3
            Case "TH" : Return 4
            Case "FR" : Return 5
            Case "SA" : Return 6
            Case "HO" : Return 7
        End Select
        Return -1
    End Function


    ''' <summary>
    ''' Picks the shortest pattern that still shows the value. For example, 7:30:00 uses "h:mmA/P".
    ''' When minutes are zero only the hour pattern is used, even if seconds are not zero.
    ''' </summary>
    Private Function TimeAbbreviation(ByVal strTimeValue As String) As String

        'Try converting the current attribute value to a time value.
        Try
            Dim dt As Date = CDate(strTimeValue)

            If dt.Minute = 0 Then
                Return SwDate.Format(dt, "hA/P")
            ElseIf dt.Second = 0 Then
                Return SwDate.Format(dt, "h:mmA/P")
            Else
                Return SwDate.Format(dt, "h:mm:ssA/P")
            End If

        Catch ex As Exception

            'Do nothing here.  Bogus time values will be handled
            'by returning String.Empty.
        End Try

        ' Reached when CDate throws, so text that is not a time yields String.Empty.
        Return String.Empty
    End Function


    ''' <summary>
    ''' Only OSS blocks in Gcm or Toc format take part. For example, "OCCMO" with value "07:30"
    ''' writes the abbreviated time into strParamOcc(1).
    ''' </summary>
    Public Function MergeOssParameters(ByRef strParamOcc() As String, _
                                       ByRef strParamVac() As String) As Boolean


        If Me.ParentBlock.BlockType.Value <> "OSS" Then Return False

        Select Case Me.ParentBlock.BlockFormat

            Case VeltaLiaAsdBlockFormat.None
                Debugger.Break()

            Case VeltaLiaAsdBlockFormat.Gcm, VeltaLiaAsdBlockFormat.Toc
                If AttributeName.Value.StartsWith("OCC") Then
                    Dim intDayOfWeek As Integer = DayOfWeekFromAbbreviation(Mid(AttributeName.Value, 4, 2))
                    If intDayOfWeek <> -1 Then
                        strParamOcc(intDayOfWeek) = TimeAbbreviation(AttributeValue.Value)
                    End If
                    ' Returns True for any OCC-prefixed name, even when the day code is
                    ' unrecognized and nothing is written, so the caller treats the attribute as
                    ' consumed.
                    Return True
                End If

                If AttributeName.Value.StartsWith("VAC") Then
                    Dim intDayOfWeek As Integer = DayOfWeekFromAbbreviation(Mid(AttributeName.Value, 4, 2))
                    If intDayOfWeek <> -1 Then
                        strParamVac(intDayOfWeek) = TimeAbbreviation(AttributeValue.Value)
                    End If
                    Return True
                End If

                Return False

            Case VeltaLiaAsdBlockFormat.GcmList, VeltaLiaAsdBlockFormat.TocList
                Return False
        End Select

        Return False
    End Function
#End Region
End Class
End Namespace
