' Defines a base node whose data values are typed Dx objects, registered by name in a property
' set, and which keeps a display string built from a pattern of brace field codes. On
' construction, an overridable method builds the property definitions, and reflection on the
' runtime type pairs each definition with the same-named property object. The constructor then
' applies the format "{N}", which hooks value-change handlers so the display text is recomputed
' whenever a referenced property changes. The same property set drives cloning, DataRow load and
' fill, XML save and load with fallback to earlier property names, tab page population, and
' Windows Forms binding that matches controls by a three-letter prefix plus a property name.
' Events let owners react to deletion, duplication, display-text changes and XML persistence.
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Interface
Imports Aldenor.Data
Imports Aldenor.Types
Imports System.Reflection
Imports Aldenor.Types.Strings
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Windows.Forms
Imports Aldenor.Xml

Namespace Node.Base
    Public Class VeltaLiaNode

        ''' <summary>
        ''' Pairs a field code exactly as written inside the braces with the property name it
        ''' resolves to. FieldCode rebuilds the "{...}" token to replace, and PropertyName is the
        ''' key looked up in NodeProperties.
        ''' </summary>
        Private Class DtfFieldCode
            Public FieldCode As String = String.Empty
            Public PropertyName As String = String.Empty

            Public Sub New(ByVal strFieldCode As String, ByVal strPropertyName As String)
                FieldCode = strFieldCode
                PropertyName = strPropertyName
            End Sub
        End Class

        Private Class DtfFieldCodeList
            Inherits List(Of DtfFieldCode)

            ''' <summary>
            ''' Linear search over the parsed fields comparing property names case-insensitively
            ''' through ToLower, so "name" and "Name" count as the same property when deciding which
            ''' handlers to add or remove.
            ''' </summary>
            Public Function ContainsProperty(ByVal strPropertyName As String) As Boolean

                For Each dtf As DtfFieldCode In Me

                    If dtf.PropertyName.ToLower = strPropertyName.ToLower Then
                        Return True
                    End If

                Next

                Return False

            End Function

        End Class

        ''' <summary>
        ''' Raised only from OnDisplayTextChanged, which is wired to the Name value in the
        ''' constructor, so listeners hear about renames rather than every rewrite of DisplayText.
        ''' </summary>
        Public Event DisplayTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Event NodeDeleted(ByVal sender As Object, ByVal e As System.EventArgs)
        ''' <summary>
        ''' SaveNodeToXml and LoadNodeFromXml fire after the base properties are processed, handing
        ''' over both the node element and its "Properties" child so handlers can read or write
        ''' extra data there.
        ''' </summary>
        Public Event SaveNodeToXml(ByVal sender As Object, ByVal e As VeltaLiaNodeXmlEventArgs)
        Public Event LoadNodeFromXml(ByVal sender As Object, ByVal e As VeltaLiaNodeXmlEventArgs)
        ''' <summary>
        ''' Raised by both Clone overloads after the copy is filled, and by RaiseNodeDuplicatedEvent
        ''' for callers outside this class, since a VB event can only be raised from inside its
        ''' declaring class.
        ''' </summary>
        Public Event NodeDuplicated(ByVal sender As Object, ByVal e As VeltaLiaNodeDuplicatedEventArgs)

        Private WithEvents mvarName As New VeltaLiaDxString
        Private WithEvents mvarDescription As New VeltaLiaDxString
        Private WithEvents mvarLastUpdated As New VeltaLiaDxDate
        ''' <summary>
        ''' Left without an initializer and created on the first read of DisplayText, which happens
        ''' during LoadPropertySet when reflection fetches the "DisplayText" property.
        ''' </summary>
        Private WithEvents mvarDisplayText As VeltaLiaDxString
        Private WithEvents mvarFormatString As VeltaLiaDxString

        Private mvarDisplayFormat As String
        Private mvarListIndex As Integer     ' stores the actual position in the data file list. 
        ''' <summary>
        ''' Held per instance, so each node's list is filled on the first read of
        ''' NodePropertyDefinitions through its own InitializePropertyDefinitions override, unless
        ''' a subclass overrides NodePropertyDefinitions.
        ''' </summary>
        Private mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList
        Private mvarNodeProperties As New VeltaLiaNodePropertySet
        Private mvarSubNodes As New VeltaLiaNodeSubNodeList
        Private mvarInterfaces As New VeltaLiaNodeInterfaceList
        ''' <summary>
        ''' Collects one semicolon-terminated message per definition that LoadPropertySet could not
        ''' attach, either because no property of that name exists or because its getter returned
        ''' Nothing. It is reset at the start of each LoadPropertySet run.
        ''' </summary>
        Private mvarInstantiationMessage As String
        Private mvarDataRow As DataRow
        Private mvarActiveTab As String

        Private Const WinDataForm_LabelSpacing As Integer = 4
        ''' <summary>
        ''' Set to True by any hooked form control's change event. Nothing in this class sets it
        ''' back to False, so callers clear it after saving.
        ''' </summary>
        Private mvarWinDataFormIsDirty As Boolean

        'Default Constructor 	
        Public Sub New()
            ' LoadPropertySet must run after Owner is set, because it fills this set. The subclass
            ' overrides it calls run before a subclass's own field initializers and constructor
            ' body.
            mvarNodeProperties = New VeltaLiaNodePropertySet
            mvarNodeProperties.Owner = Me
            LoadPropertySet()
            ' Goes through the overridable CreateSubNodeList, so a subclass can supply its own
            ' list type in place of the field-initialized one. The False argument asks for no
            ' template nodes.
            SubNodes = CreateSubNodeList(False)
            ' Within this class, only a change to Name raises DisplayTextChanged. Changes to other
            ' properties used in the format only rewrite DisplayText.Value.
            ' Set after LoadPropertySet, so the Name property exists in NodeProperties when its
            ' handler is wired. mvarDisplayFormat is still Nothing here, so the whole new format
            ' counts as added.
            DisplayTextFormat = "{N}"
            AddHandler Name.ValueChanged, AddressOf OnDisplayTextChanged
        End Sub

        ''' <summary>
        ''' Always builds a plain VeltaLiaNode, even when called on a subclass, unless the subclass
        ''' overrides this. The generic overload creates the requested type instead.
        ''' </summary>
        Public Overridable Function Clone() As VeltaLiaNode
            Dim qtn As New VeltaLiaNode
            CopyInto(qtn)

            RaiseEvent NodeDuplicated(Me, New VeltaLiaNodeDuplicatedEventArgs(Me, qtn))
            Return qtn
        End Function

        Public Overridable Function Clone(Of T As {New, VeltaLiaNode})() As T

            ' The New constraint guarantees a public parameterless constructor, so the whole
            ' constructor chain, including LoadPropertySet, runs before CopyInto sees the target's
            ' property set.
            Dim t1 As T = System.Activator.CreateInstance(Of T)()
            Me.CopyInto(t1)
            RaiseEvent NodeDuplicated(Me, New VeltaLiaNodeDuplicatedEventArgs(Me, t1))
            Return t1

        End Function

        ''' <summary>
        ''' Only values in NodeProperties are copied. SubNodes, Interfaces, DataRow, ListIndex and
        ''' DisplayTextFormat keep the copy's constructor defaults. Properties the target type does
        ''' not define are skipped, so Clone() into a plain VeltaLiaNode keeps only the base properties.
        ''' </summary>
        Protected Overridable Sub CopyInto(ByVal qtnCopy As VeltaLiaNode)
            ' Copy all data properties

            For Each prop As VeltaLiaNodeProperty In NodeProperties.Values
                ' Skips properties the target's set lacks, rather than failing, so copying into a
                ' type with fewer definitions is allowed.
                If Not qtnCopy.NodeProperties.ContainsKey(prop.PropertyDefintion.PropertyName) Then Continue For
                ' CopyFrom writes into the target's existing Dx object instead of replacing it, so
                ' handlers wired on the target, such as display-text updates, stay attached and
                ' fire.
                qtnCopy.NodeProperties(prop.PropertyDefintion.PropertyName).PropertyValue.CopyFrom(prop.PropertyValue)
            Next

        End Sub
        ''' <summary>
        ''' Only announces the deletion. Removing the node from lists, files or the database is left
        ''' to the NodeDeleted listeners.
        ''' </summary>
        Public Sub DeleteNode()

            RaiseEvent NodeDeleted(Me, New EventArgs)
        End Sub

        ''' <summary>
        ''' Parses a display format into field entries. "N" and "PN" map to "Name" and "PartNumber"
        ''' in any letter case, and any other code is used verbatim as a property name. For example,
        ''' "{N} - {Description}" yields (N, Name) and (Description, Description). Nothing or an
        ''' empty string yields an empty list.
        ''' </summary>
        Private Function GetFormatFieldCodes(ByVal strFormatString As String) As DtfFieldCodeList

            Dim fields As New DtfFieldCodeList
            If strFormatString Is Nothing OrElse strFormatString = String.Empty Then Return fields

            ' The pattern needs at least one character between the braces, so "{}" is not treated
            ' as a field. A repeated field such as "{N}{N}" produces two entries.
            Dim matches As System.Text.RegularExpressions.MatchCollection = System.Text.RegularExpressions.Regex.Matches(strFormatString, "\{[^\}]+\}")
            Dim strPropertyName As String = String.Empty

            For Each match As System.Text.RegularExpressions.Match In matches
                ' The field code is taken from the matched token via SwString.StrSubStringBetween
                ' with the brace delimiters.
                Dim strField As String = SwString.StrSubStringBetween(match.Value, "{", "}")
                Select Case strField.ToUpper
                    Case "N"
                        strPropertyName = "Name"
                    Case "PN"
                        strPropertyName = "PartNumber"
                    Case Else
                        strPropertyName = strField
                End Select
                fields.Add(New DtfFieldCode(strField, strPropertyName))
            Next

            Return fields

        End Function

        ''' <summary>
        ''' Must run while DisplayTextFormat still returns the old format, because the difference
        ''' between the old and new field lists decides which handlers change.
        ''' </summary>
        Protected Overridable Sub UpdateDisplayTextFormatEventHandlers(ByVal strNewFormatString As String)

            ' For example, going from "{N}" to "{N} {PN}" leaves the Name handler alone and only
            ' adds one on PartNumber. Going back removes only the PartNumber handler.
            Dim fieldsCurrent As DtfFieldCodeList = GetFormatFieldCodes(DisplayTextFormat)
            Dim fieldsNew As DtfFieldCodeList = GetFormatFieldCodes(strNewFormatString)

            ' Wire up event handlers to detect changes in the properties defined in the formatting string

            Dim eh As New VeltaLiaDxBase.ValueChangedDelegate(AddressOf DtfPropertyChanged)

            ' First, unwire event handlers from fields in the existing format. 
            ' This prevents the formatting string from changing too many times.

            For Each dtf As DtfFieldCode In fieldsCurrent
                ' Properties present in both formats are never unhooked and rehooked, which keeps
                ' each property from carrying a duplicate handler.
                If fieldsNew.ContainsProperty(dtf.PropertyName) = False Then
                    ChangeDtfPropertyEventHandler(dtf.PropertyName, True, eh)
                End If
            Next

            For Each dtf As DtfFieldCode In fieldsNew
                If fieldsCurrent.ContainsProperty(dtf.PropertyName) = False Then
                    ChangeDtfPropertyEventHandler(dtf.PropertyName, False, eh)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Quietly does nothing when the set has no property of that name. For example, "{PN}" on a
        ''' node without PartNumber gets no handler, and UpdateDisplayText simply blanks that field.
        ''' </summary>
        Protected Sub ChangeDtfPropertyEventHandler(ByVal strPropertyName As String, ByVal boolRemoveHandler As Boolean, _
            ByVal eh As VeltaLiaDxBase.ValueChangedDelegate)

            If NodeProperties.ContainsKey(strPropertyName) = True Then
                If boolRemoveHandler = True Then
                    NodeProperties(strPropertyName).PropertyValue.RemoveValueChangedHandler(eh)

                Else
                    NodeProperties(strPropertyName).PropertyValue.AddValueChangedHandler(eh)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Acts only when strDisplayTextFormat contains strAbbrev as a plain substring, so an
        ''' abbreviation "N" is also found inside "{PN}".
        ''' </summary>
        Protected Sub ChangeDtfPropertyEventHandler(ByVal strDisplayTextFormat As String, ByVal strAbbrev As String, _
            ByVal strPropertyName As String, ByVal boolRemoveHandler As Boolean, _
            ByVal eh As VeltaLiaDxBase.ValueChangedDelegate)

            If strDisplayTextFormat.Contains(strAbbrev) Then
                If NodeProperties.ContainsKey(strPropertyName) = True Then
                    If boolRemoveHandler = True Then
                        NodeProperties(strPropertyName).PropertyValue.RemoveValueChangedHandler(eh)

                    Else
                        NodeProperties(strPropertyName).PropertyValue.AddValueChangedHandler(eh)
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Rebuilds the text from the current format on every call rather than patching the old
        ''' text. For example, "{N} ({PN})" with Name "Bolt" and no PartNumber property gives "Bolt
        ''' ()".
        ''' </summary>
        Public Overridable Sub UpdateDisplayText()

            Dim fields As DtfFieldCodeList = GetFormatFieldCodes(DisplayTextFormat)
            Dim strNew As String = DisplayTextFormat

            For Each dtf As DtfFieldCode In fields
                If NodeProperties.ContainsKey(dtf.PropertyName) = True Then
                    ' The token is rebuilt from the field code as written, so "{n}" is replaced by
                    ' the Name value even though the lookup used the mapped name. The value comes
                    ' from the Dx object's ToString.
                    strNew = strNew.Replace("{" & dtf.FieldCode & "}", NodeProperties(dtf.PropertyName).PropertyValue.ToString)
                Else
                    Dim strValue As String = String.Empty
                    strNew = strNew.Replace("{" & dtf.FieldCode & "}", strValue)
                End If
            Next

            ' Assigns the Value of the existing DisplayText object instead of creating a new one,
            ' so anything holding that object or its handlers keeps seeing updates.
            DisplayText.Value = strNew

        End Sub

        ''' <summary>
        ''' The handler hooked onto every property named in the format. It ignores which property
        ''' changed and recomputes the whole string.
        ''' </summary>
        Protected Overridable Sub DtfPropertyChanged(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)

            UpdateDisplayText()

        End Sub

        ''' <summary>
        ''' Despite its name, this is hooked to Name.ValueChanged. It forwards the Dx event args
        ''' unchanged, with this node as the sender.
        ''' </summary>
        Protected Overridable Sub OnDisplayTextChanged(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)

            RaiseEvent DisplayTextChanged(Me, e)

        End Sub

        Public Property DisplayTextFormat As String
            Get
                Return mvarDisplayFormat
            End Get
            Set(ByVal strValue As String)
                ' In VB, Nothing compares equal to String.Empty, so both Nothing and "" become
                ' "{Name}". That resolves through the default mapping to the Name property, giving
                ' the same display as "{N}".
                If strValue = String.Empty Then strValue = "{Name}"
                ' Setting the current format again returns before any rewiring or recomputation.
                If strValue = mvarDisplayFormat Then Exit Property

                ' If wiring up/de-wiring up event handlers fails, do not change the format string

                UpdateDisplayTextFormatEventHandlers(strValue)
                ' Stored only after rewiring, so an exception from the handler changes leaves the
                ' old format in place.
                mvarDisplayFormat = strValue

                UpdateDisplayText()
            End Set
        End Property
        Public Overridable ReadOnly Property DisplayText As VeltaLiaDxString
            Get
                ' Created on demand so reflection in LoadPropertySet always finds a non-null value
                ' for "DisplayText". Without this, that definition would be recorded as null and
                ' left out of NodeProperties.
                If mvarDisplayText Is Nothing Then mvarDisplayText = New VeltaLiaDxString
                Return mvarDisplayText
            End Get
        End Property
        ''' <summary>
        ''' Links each definition to the Dx object returned by the same-named public property on the
        ''' runtime type, then applies the definition's default value if it has one. Definitions
        ''' that cannot be linked are only recorded in the instantiation message, so later indexer
        ''' lookups by those names will not find them.
        ''' </summary>
        Public Overridable Sub LoadPropertySet()

            mvarInstantiationMessage = String.Empty
            Dim objClass As Type = Me.GetType

            For Each def As VeltaLiaNodePropertyDefinition In NodePropertyDefinitions

                ' Reflection uses Me.GetType, so properties declared on a subclass are found even
                ' though this code sits in the base class.
                Dim info As PropertyInfo = objClass.GetProperty(def.PropertyName)
                If info Is Nothing = False Then
                    Dim obj As Object = info.GetValue(Me, Nothing)
                    If obj Is Nothing = False Then
                        ' If it has a definition, it must be a VeltaLiaDx

                        Dim dx As VeltaLiaDxBase = CType(obj, VeltaLiaDxBase)
                        NodeProperties.AddProperty(def, dx)
                        ' The default is copied into the node's own Dx object, so the definition's
                        ' DefaultValue instance is not shared with the node.
                        If def.DefaultValue Is Nothing = False Then dx.CopyFrom(def.DefaultValue)
                    Else
                        mvarInstantiationMessage &= "Propery is null " & def.PropertyName & ";"
                    End If
                Else
                    mvarInstantiationMessage &= "Unable to find property " & def.PropertyName & ";"
                End If

            Next

        End Sub
        ''' <summary>
        ''' Subclasses extend this list, usually after calling the base. Each name must match a
        ''' public property that returns a Dx object, or LoadPropertySet cannot attach it. Of the
        ''' four base entries, only Name and Description carry the InXml flag.
        ''' </summary>
        Public Overridable Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)

            listDefinitions.AddPropertyDefinition("Name", "Name", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("Description", "Description", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("DisplayText", "Display Text", VeltaLiaNodePropertyFlags.DontAllowUserEdit, "", "", "")
            listDefinitions.AddPropertyDefinition("LastUpdated", "Last Updated", VeltaLiaNodePropertyFlags.DontAllowUserEdit + VeltaLiaNodePropertyFlags.DontShowInUI, "", "", "")
        End Sub

        ''' <summary>
        ''' Relies on LoadPropertySet having registered Name, Description and LastUpdated, because
        ''' the indexer is read by name.
        ''' </summary>
        Public Overridable Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)

            ' Merely set the properties that you want to display in the UI. Aldenor.QtClasses is responsible for 
            ' creating the controls and assigning the text format string.

            tabAutoGenerate.AddProperty(NodeProperties("Name"), "Details")
            tabAutoGenerate.AddProperty(NodeProperties("Description"), "Details")
            tabAutoGenerate.AddProperty(NodeProperties("LastUpdated"), "System")

        End Sub

        Public Overridable Function GetPropertyTabPages(ByVal mgr As VeltaLiaPropertyTabManager) As VeltaLiaPropertyTabPageList

            Dim list As New VeltaLiaPropertyTabPageList()

            ' Create, fill, and return a list of tabs to use with a property view

            Dim strCacheKey As String = Me.GetType.FullName & ".Properties"     ' e.g. Aldenor.QtClass.SwProjects.Node.VeltaLiaProject

            Dim page As VeltaLiaPropertyTabPageAutoGenerated
            If mgr.TabPageCache.ContainsKey(strCacheKey) Then
                page = mgr.TabPageCache(strCacheKey)
            Else
                page = New VeltaLiaPropertyTabPageAutoGenerated()
                mgr.TabPageCache.Add(strCacheKey, page)
            End If

            ' The page may still hold controls for another node of the same type from an earlier
            ' call, so it is cleared before refilling.
            page.ClearProperties()      ' Remove controls from the auto-generated tab page
            PopulateAutoGenerateTab(page)
            page.TabName = "Properties"
            page.PreferredLocation = VeltaLiaPropertyTabPageLocation.Top
            page.CacheKey = strCacheKey     ' enables caching of the auto-generated tab page so it can be reused

            list.Add(page)

            Return list
        End Function

        Public Overridable ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
            Get
                If mvarNodePropertyDefinitions Is Nothing Then
                    mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
                    InitializePropertyDefinitions(mvarNodePropertyDefinitions)
                End If

                Return mvarNodePropertyDefinitions
            End Get
        End Property
        Public ReadOnly Property NodeProperties() As VeltaLiaNodePropertySet
            Get
                ' Returns VeltaLiaNodePropertySet 

                Return mvarNodeProperties
            End Get
        End Property
        ''' <summary>
        ''' Base version shows the plain Name value, not the formatted DisplayText.
        ''' </summary>
        Public Overridable ReadOnly Property TitleBarText() As String
            Get
                ' ** Must be a String **

                Return Name.Value
            End Get
        End Property
        Public Overridable ReadOnly Property Name As VeltaLiaDxString
            Get
                Return mvarName
            End Get
        End Property
        Public Overridable ReadOnly Property Description As VeltaLiaDxString
            Get
                Return mvarDescription
            End Get
        End Property
        Public Overridable ReadOnly Property LastUpdated As VeltaLiaDxDate
            Get
                Return mvarLastUpdated
            End Get
        End Property
        Public Overridable Property DataRow() As DataRow
            Get
                Return mvarDataRow
            End Get
            Set(ByVal dr As DataRow)
                mvarDataRow = dr
            End Set
        End Property
        Public Overridable Property ActiveTab() As String
            Get
                Return mvarActiveTab
            End Get
            Set(ByVal value As String)
                mvarActiveTab = value
            End Set
        End Property
        Public Property ListIndex() As Integer
            Get
                Return mvarListIndex
            End Get
            Set(ByVal tmpListIndex As Integer)
                mvarListIndex = tmpListIndex
            End Set
        End Property
        Public Overridable Property SubNodes() As VeltaLiaNodeSubNodeList
            Get
                Return mvarSubNodes
            End Get
            Set(ByVal tmpSubNodes As VeltaLiaNodeSubNodeList)
                mvarSubNodes = tmpSubNodes
            End Set
        End Property
        ''' <summary>
        ''' Base version ignores the flag and returns an empty list. Subclasses can override it to
        ''' prefill template nodes when asked.
        ''' </summary>
        Public Overridable Function CreateSubNodeList(ByVal boolCreateTemplateNodes As Boolean) As VeltaLiaNodeSubNodeList
            Return New VeltaLiaNodeSubNodeList
        End Function

        Public Overridable Property Interfaces() As VeltaLiaNodeInterfaceList
            Get
                Return mvarInterfaces
            End Get
            Set(ByVal value As VeltaLiaNodeInterfaceList)
                mvarInterfaces = value
            End Set
        End Property
        ''' <summary>
        ''' Sets the interface's ParentNode back-reference to this node as it is added, so the
        ''' interface can reach its owner.
        ''' </summary>
        Public Overridable Sub RegisterInterface(ByVal i As VeltaLiaNodeInterface)
            Interfaces.Add(i)
            i.ParentNode = Me
        End Sub
        Public Overridable Function ImplementsInterface(ByVal strInterfaceName As String) As Boolean
            Return Interfaces.HasInterface(strInterfaceName)
        End Function
        ''' <summary>
        ''' Matches by InterfaceName through HasInterface. An empty list returns True.
        ''' </summary>
        Public Overridable Function ImplementsAllInterfaces(ByVal listInterfaces As VeltaLiaNodeInterfaceList) As Boolean
            For Each i As VeltaLiaNodeInterface In listInterfaces
                If Not ImplementsInterface(i.InterfaceName) Then Return False
            Next

            Return True
        End Function

        ''' <summary>
        ''' An empty list returns False, since no interface can match.
        ''' </summary>
        Public Overridable Function ImplementsAnyInterface(ByVal listInterfaces As VeltaLiaNodeInterfaceList) As Boolean
            For Each i As VeltaLiaNodeInterface In listInterfaces
                If ImplementsInterface(i.InterfaceName) Then Return True
            Next

            Return False
        End Function
        ''' <summary>
        ''' Keeps the row for later FillDataRow calls before delegating. The returned string comes
        ''' from the property set's loader, and a null row returns an explanatory message instead.
        ''' </summary>
        Public Overridable Function LoadFromDataRow(ByVal dr As DataRow) As String

            ' Initializes object from a DataRow object (e.g. as returned by Sql.FindOneRow)

            If dr Is Nothing = False Then
                DataRow = dr        ' Store the DataRow in case it is needed later

                Return NodeProperties.LoadFromDataRow(dr)
            Else
                Return "Unable to load properties from DataRow.  The DataRow property was not specified."
            End If
        End Function

        ''' <summary>
        ''' With no argument, fills the row stored by LoadFromDataRow or the DataRow property.
        ''' Returns an empty string on success, or a message when neither row is available.
        ''' </summary>
        Public Function FillDataRow(Optional ByVal dr As DataRow = Nothing) As String

            If dr Is Nothing Then dr = DataRow
            If dr Is Nothing = False Then
                NodeProperties.FillDataRow(dr, "")
                Return String.Empty
            Else
                Return "Unable to store properties in DataRow.  The DataRow property was not specified."
            End If

        End Function

        Public Function GetDatabaseUpdateFields() As String
            Return NodeProperties.GetDatabaseUpdateFields()
        End Function

        ''' <summary>
        ''' Writes each XML-enabled, non-key property whose value differs from its default into a
        ''' new "Properties" child element. It returns at the first property that reports an error,
        ''' and in that case SaveNodeToXml is not raised.
        ''' </summary>
        Public Function SaveToXml(ByVal xmlNode As System.Xml.XmlElement) As String

            ' When overriding, call base method first, then store any subclass properties or individual nodes

            Dim strError As String = String.Empty
            Dim xmlNodeProperties As System.Xml.XmlElement = SwXml.CreateChildElementNode(xmlNode, "Properties")

            For Each prop As VeltaLiaNodePropertyDefinition In NodePropertyDefinitions
                If prop.SaveToXml = True AndAlso prop.IsPrimaryKey = False Then
                    ' Not bothering to store primary key because that will be inferred by the parent's name
                    ' for most node objects.  Parent nodes will need to overrride this to save the actual primary key fields

                    Dim dxValue As VeltaLiaDxBase = NodeProperties(prop.PropertyName).PropertyValue
                    ' Properties still at their default are left out of the XML. When loading with
                    ' boolUseEmptyValueIfNotFoundInXml set, such properties fall back to the
                    ' definition default or the empty value.
                    If dxValue.IsDefaultValue = False Then

                        strError = dxValue.SaveToXml(xmlNodeProperties)
                        If strError <> String.Empty Then Return strError

                    Else

                        ' Not saving because the value is an empty value

                    End If

                End If
            Next

            Dim e As New VeltaLiaNodeXmlEventArgs(xmlNode, xmlNodeProperties)
            RaiseEvent SaveNodeToXml(Me, e)     ' Raise an event to save extraneous info at the subclass level

            Return strError

        End Function

        ''' <summary>
        ''' Loads each XML-enabled, non-key property, retrying under each of the definition's
        ''' PreviousNames until one succeeds. With boolUseEmptyValueIfNotFoundInXml set, a property
        ''' that still fails is reset to its definition default, or to the empty value when there is
        ''' none.
        ''' </summary>
        Public Function LoadFromXml(ByVal xmlNode As System.Xml.XmlElement, ByVal boolUseEmptyValueIfNotFoundInXml As Boolean) As String

            Dim strError As String = String.Empty

            Try
                For Each prop As VeltaLiaNodePropertyDefinition In NodePropertyDefinitions
                    If prop.SaveToXml = True AndAlso prop.IsPrimaryKey = False Then
                        ' Not bothering to store primary key because that will be inferred by the parent's name for most node objects

                        Dim dxValue As VeltaLiaDxBase = NodeProperties(prop.PropertyName).PropertyValue
                        ' The empty name argument stands for the property's current name, as the
                        ' inline comment says, while the retries below pass each earlier name
                        ' explicitly.
                        strError = dxValue.LoadFromXml(xmlNode, "")       ' attempt to load with the current name

                        If strError <> String.Empty Then

                            ' On failure, loop through any previous names in the hopes they might save the day

                            For Each strPreviousName As String In prop.PreviousNames
                                strError = dxValue.LoadFromXml(xmlNode, strPreviousName)
                                If strError = String.Empty Then Exit For
                            Next

                        End If

                        ' If list is empty because the property name was renamed, use the empty value as the default
                        If boolUseEmptyValueIfNotFoundInXml AndAlso strError <> String.Empty Then
                            If prop.DefaultValue Is Nothing = False Then
                                dxValue.CopyFrom(prop.DefaultValue)
                            Else
                                dxValue.SetToEmptyValue()
                            End If
                        End If

                    End If
                Next
            Catch ex As Exception
                ' Any exception ends the load with its message, and LoadNodeFromXml is not raised.
                ' Properties loaded before the failure keep their new values.
                strError = ex.Message
                Return strError
            End Try

            ' The "Properties" child is looked up only to hand it to LoadNodeFromXml handlers. The
            ' base property loading above is passed xmlNode itself.
            Dim xmlNodeProperties As System.Xml.XmlElement = SwXml.FindChildElementByName(xmlNode, "Properties", False)
            Dim e As New VeltaLiaNodeXmlEventArgs(xmlNode, xmlNodeProperties)
            RaiseEvent LoadNodeFromXml(Me, e)      ' Raise an event to store extraneous info at the subclass level

            Return strError

        End Function
        ''' <summary>
        ''' Override point for writing values edited on the property tabs back to the node. The base
        ''' returns an empty string, meaning no error.
        ''' </summary>
        Public Overridable Function SaveAutoGeneratedProperties() As String

            ' Save data from the property tabs here.
            Return String.Empty

        End Function

        Public Function IsGraphNode() As Boolean

            ' Checks that the runtime type is VeltaLiaGraphNode or derives from it. Call this
            ' before CastToGraphNode.
            Return SwType.IsSameClassOrSubclass(Me, GetType(Graph.VeltaLiaGraphNode))

        End Function

        Public Function CastToGraphNode() As Graph.VeltaLiaGraphNode

            ' CType on a reference type throws InvalidCastException when this node is not a graph
            ' node.
            Return CType(Me, Graph.VeltaLiaGraphNode)

        End Function

        Public Property WinDataFormIsDirty As Boolean
            Get
                Return mvarWinDataFormIsDirty
            End Get
            Set(ByVal value As Boolean)
                mvarWinDataFormIsDirty = value
            End Set
        End Property

        Private Sub WinDataForm_OnControlValueChanged(ByVal sender As Object, ByVal e As EventArgs)

            WinDataFormIsDirty = True

        End Sub

        ''' <summary>
        ''' Walks the control tree and matches controls to properties by name. "txtDescription"
        ''' splits into the prefix "txt" and the property "Description", and labels named "lbl" plus
        ''' the property are placed beside their control. Change handlers are added for txt, dtp,
        ''' chk and cbx controls. Calling this again on the same form adds a second handler to each
        ''' control, which only sets the same dirty flag.
        ''' </summary>
        Public Sub WinDataFormConfigureFormControls(ByVal ctrlContainer As System.Windows.Forms.Control)

            ' Recursively loop through all the form controls and tag each as either a 
            ' required (bold_ or optional (normal) field. Add handlers to capture when
            ' the data on the form has changed.

            For Each ctrl As System.Windows.Forms.Control In ctrlContainer.Controls
                Dim strPrefix As String = SwString.StrLeft(ctrl.Name, 3)
                If strPrefix <> "lbl" Then

                    ' Mid is 1-based, so starting at position 4 drops exactly the three-letter
                    ' prefix.
                    Dim strPropName As String = Mid(ctrl.Name, 4)
                    Dim prop As VeltaLiaNodeProperty = NodeProperties.FindPropertyByName(strPropName)
                    If prop Is Nothing = False Then

                        Dim lbl As System.Windows.Forms.Label = CType(SwForm.FindControlByName(ctrlContainer, "lbl" & strPropName), System.Windows.Forms.Label)
                        If lbl Is Nothing = False Then
                            lbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
                            ' The label's right edge is placed WinDataForm_LabelSpacing pixels
                            ' left of the control. For example, a control at Left 120 with an
                            ' 80-wide label puts the label at Left 36.
                            lbl.Left = ctrl.Left - lbl.Width - WinDataForm_LabelSpacing
                            ' Centres the label vertically on the control. Top 40, control height
                            ' 23 and label height 16 give 40 + CInt(3.5), and VB rounds 3.5 to
                            ' even, so the label's Top is 44.
                            lbl.Top = ctrl.Top + CInt((ctrl.Height - lbl.Height) / 2)

                        End If

                        If strPrefix = "cbx" Then WinDataFormPopulateCombobox(CType(ctrl, System.Windows.Forms.ComboBox), prop)

                        Select Case strPrefix
                            Case "txt"
                                Dim win As System.Windows.Forms.TextBox = CType(ctrl, System.Windows.Forms.TextBox)
                                Select Case prop.PropertyValue.PrimitiveTypeName
                                    Case "String"
                                        ' The length limit applies only when the value's primitive
                                        ' type is String and the definition gives a positive
                                        ' maximum. Otherwise the TextBox keeps its own MaxLength.
                                        If prop.PropertyDefintion.FormatInfo.MaximumTextLength > 0 Then
                                            win.MaxLength = prop.PropertyDefintion.FormatInfo.MaximumTextLength
                                        End If
                                End Select
                                AddHandler win.TextChanged, AddressOf WinDataForm_OnControlValueChanged
                            Case "dtp"
                                AddHandler CType(ctrl, System.Windows.Forms.DateTimePicker).ValueChanged, AddressOf WinDataForm_OnControlValueChanged
                            Case "chk"
                                AddHandler CType(ctrl, System.Windows.Forms.CheckBox).CheckedChanged, AddressOf WinDataForm_OnControlValueChanged
                            Case "cbx"
                                AddHandler CType(ctrl, System.Windows.Forms.ComboBox).SelectedIndexChanged, AddressOf WinDataForm_OnControlValueChanged
                        End Select

                    End If
                End If

                ' Recurses into every control with children, matched or not, so fields inside
                ' panels and group boxes are reached. The label lookup then runs against that
                ' inner container.
                If ctrl.Controls.Count > 0 Then
                    WinDataFormConfigureFormControls(ctrl)
                End If

            Next

        End Sub

        Private Sub WinDataFormPopulateCombobox(ByVal cbx As System.Windows.Forms.ComboBox, ByVal prop As VeltaLiaNodeProperty)

        End Sub

        ''' <summary>
        ''' Copies property values into controls using the same prefix naming as
        ''' WinDataFormConfigureFormControls, recursing into child containers.
        ''' </summary>
        Public Sub WinDataFormPopulateFormControls(ByVal ctrlContainer As System.Windows.Forms.Control, ByVal boolIsReadOnly As Boolean)

            Dim strProperty As String = String.Empty

            For Each ctrl As System.Windows.Forms.Control In ctrlContainer.Controls

                Dim strPrefix As String = SwString.StrLeft(ctrl.Name, 3)
                If strPrefix <> "lbl" Then

                    Dim strPropName As String = Mid(ctrl.Name, 4)
                    Dim prop As VeltaLiaNodeProperty = NodeProperties.FindPropertyByName(strPropName)
                    If prop Is Nothing = False Then

                        ' Only disables controls. Passing False leaves Enabled as it already was,
                        ' so controls disabled by an earlier read-only pass stay disabled.
                        If boolIsReadOnly Then ctrl.Enabled = False

                        Select Case strPrefix
                            Case "txt"
                                ctrl.Text = prop.PropertyValue.ToString
                            Case "dtp"        ' For VeltaLiaDxDate

                                Dim dtp As System.Windows.Forms.DateTimePicker = CType(ctrl, System.Windows.Forms.DateTimePicker)
                                ' Throws InvalidCastException if a "dtp" control is bound to a
                                ' property whose value is not a VeltaLiaDxDate.
                                Dim dt As Date = CType(prop.PropertyValue, VeltaLiaDxDate).Value
                                ' An empty date unchecks the picker instead of showing a value.
                                ' WinDataFormSaveFormControls reads an unchecked picker back as
                                ' the empty value.
                                If SwDate.IsEmptyDate(dt) = False Then
                                    dtp.Checked = True
                                    dtp.Value = dt
                                Else
                                    dtp.Checked = False
                                End If
                            Case "cbx"
                                Dim cbx As System.Windows.Forms.ComboBox = CType(ctrl, System.Windows.Forms.ComboBox)
                            Case "chk"
                                Dim chk As System.Windows.Forms.CheckBox = CType(ctrl, System.Windows.Forms.CheckBox)
                                ' Throws InvalidCastException unless the property value is a
                                ' VeltaLiaDxBoolean.
                                chk.Checked = CType(prop.PropertyValue, VeltaLiaDxBoolean).Value
                        End Select

                    End If
                End If

                If ctrl.Controls.Count > 0 Then
                    WinDataFormPopulateFormControls(ctrl, boolIsReadOnly)
                End If

            Next

        End Sub

        ''' <summary>
        ''' Reverse of WinDataFormPopulateFormControls. Each matched control's content is pushed
        ''' into its property through LoadFromObject, which does the type conversion. Controls are
        ''' saved whether or not they were disabled.
        ''' </summary>
        Public Sub WinDataFormSaveFormControls(ByVal ctrlContainer As System.Windows.Forms.Control)

            Dim strProperty As String = String.Empty

            For Each ctrl As System.Windows.Forms.Control In ctrlContainer.Controls

                Dim strPrefix As String = SwString.StrLeft(ctrl.Name, 3)
                If strPrefix <> "lbl" Then

                    Dim strPropName As String = Mid(ctrl.Name, 4)
                    Dim prop As VeltaLiaNodeProperty = NodeProperties.FindPropertyByName(strPropName)
                    If prop Is Nothing = False Then

                        Select Case strPrefix
                            Case "txt"
                                ' Text is handed over as a string, so a numeric or date property
                                ' relies on the Dx type's LoadFromObject to parse it.
                                prop.PropertyValue.LoadFromObject(ctrl.Text)
                            Case "dtp"
                                Dim dtp As System.Windows.Forms.DateTimePicker = CType(ctrl, System.Windows.Forms.DateTimePicker)
                                If dtp.Checked Then
                                    prop.PropertyValue.LoadFromObject(dtp.Value)
                                Else
                                    ' An unchecked picker stores the property's empty value rather
                                    ' than the date the picker still holds.
                                    prop.PropertyValue.SetToEmptyValue()
                                End If
                            Case "cbx"
                                Dim cbx As System.Windows.Forms.ComboBox = CType(ctrl, System.Windows.Forms.ComboBox)
                            Case "chk"
                                Dim chk As System.Windows.Forms.CheckBox = CType(ctrl, System.Windows.Forms.CheckBox)
                                prop.PropertyValue.LoadFromObject(chk.Checked)
                        End Select

                    End If
                End If

                If ctrl.Controls.Count > 0 Then
                    WinDataFormSaveFormControls(ctrl)
                End If

            Next

        End Sub
        ''' <summary>
        ''' Lets code outside this class, such as a subclass Clone override that builds its copy
        ''' differently, raise NodeDuplicated with arguments it prepared.
        ''' </summary>
        Public Sub RaiseNodeDuplicatedEvent(ByVal e As VeltaLiaNodeDuplicatedEventArgs)
            RaiseEvent NodeDuplicated(Me, e)
        End Sub

    End Class

End Namespace
