' Turns one import-script XML element into a property object through the shared ParseXml factory.
' ParseXml first copies each known attribute into a matching property, then uses Action to decide
' what nested data to parse: a child "fields" element for "importrecords", or the element's own
' content for "addpropertyvalues". Errors come back through the ByRef strError, while the returned
' object may still be partly filled. SetQueryType turns query text into a QueryTypes value and is
' called by ParseXml while the attributes are read. The remaining members are plain get/set pairs
' for code that runs the step.
Imports Aldenor.Xml
Imports Aldenor.Types

''' <summary>
''' One step of an import script, read from an XML element. Which properties are used depends on
''' Action.
''' </summary>
Public Class ImportScriptAction
    ''' <summary>
    ''' Filled by ParseXml from the "tag" attribute.
    ''' </summary>
    Private mvarTag As String
    ''' <summary>
    ''' ParseXml compares this case-sensitively with "importrecords" and "addpropertyvalues" to
    ''' choose which nested data it reads.
    ''' </summary>
    Private mvarAction As String
    Private mvarMessage As String
    Private mvarFileName As String
    Private mvarFormat As String
    Private mvarType As String
    ''' <summary>
    ''' Filled from the "querysql" attribute; ParseXml does not check or run it.
    ''' </summary>
    Private mvarQuerySql As String
    ''' <summary>
    ''' Filled from the "querydb" attribute. It is kept apart from mvarQueryDb, which ParseXml never
    ''' fills.
    ''' </summary>
    Private mvarQueryDbTag As String
    ''' <summary>
    ''' ParseXml sets only QueryDbTag and DatabaseTag. QueryDb, Database and QLibClass stay Nothing
    ''' until set elsewhere.
    ''' </summary>
    Private mvarQueryDb As Data.SwDbConnection
    ''' <summary>
    ''' Starts at 0, which is not a QueryTypes member, until SetQueryType matches a name.
    ''' </summary>
    Private mvarQueryType As QueryTypes
    ''' <summary>
    ''' Filled from the "database" attribute and kept apart from mvarDatabase.
    ''' </summary>
    Private mvarDatabaseTag As String
    Private mvarDatabase As Data.SwDbConnection
    Private mvarTableDest As String
    ''' <summary>
    ''' A semicolon-separated list of destination field names. ParseXml splits it to set IsKeyField
    ''' on each import field.
    ''' </summary>
    Private mvarKeyFields As String
    Private mvarPathDest As String
    ''' <summary>
    ''' Filled from the "class" attribute, not from an attribute named "classname".
    ''' </summary>
    Private mvarClassName As String
    Private mvarQLibClass As QLibClass
    Private mvarPropertyName As String
    Private mvarVariable As String
    Private mvarValue As String

    ''' <summary>
    ''' Values start at 1, so 0 means no recognised query type.
    ''' </summary>
    Public Enum QueryTypes
        [Select] = 1
        Insert = 2
        Update = 3
        Delete = 4
    End Enum

    ''' <summary>
    ''' ParseXml fills this only for an "importrecords" action that has a "fields" child; otherwise
    ''' it keeps its default.
    ''' </summary>
    Private mvarImportFields As ImportScriptFieldCollection
    ''' <summary>
    ''' ParseXml fills this only for an "addpropertyvalues" action.
    ''' </summary>
    Private mvarPropertyValues As QLibPropertyValueCollection
    ''' <summary>
    ''' ParseXml does not set CodeTableType or CodeTableFormat.
    ''' </summary>
    Private mvarCodeTableType As ImportScriptCodeTableTypes
    Private mvarCodeTableFormat As String

    Public Property Tag() As String
        Get
            Return mvarTag
        End Get
        Set(ByVal Value As String)
            mvarTag = Value
        End Set
    End Property

    Public Property Action() As String
        Get
            Return mvarAction
        End Get
        Set(ByVal Value As String)
            mvarAction = Value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return mvarMessage
        End Get
        Set(ByVal Value As String)
            mvarMessage = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return mvarFileName
        End Get
        Set(ByVal Value As String)
            mvarFileName = Value
        End Set
    End Property
    Public Property Format() As String
        Get
            Return mvarFormat
        End Get
        Set(ByVal Value As String)
            mvarFormat = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the "type" attribute as free text. It is separate from QueryType.
    ''' </summary>
    Public Property Type() As String
        Get
            Return mvarType
        End Get
        Set(ByVal Value As String)
            mvarType = Value
        End Set
    End Property
    Public Property QueryDb() As Data.SwDbConnection
        Get
            Return mvarQueryDb
        End Get
        Set(ByVal Value As Data.SwDbConnection)
            mvarQueryDb = Value
        End Set
    End Property
    Public Property QueryDbTag() As String
        Get
            Return mvarQueryDbTag
        End Get
        Set(ByVal Value As String)
            mvarQueryDbTag = Value
        End Set
    End Property
    Public Property QuerySql() As String
        Get
            Return mvarQuerySql
        End Get
        Set(ByVal Value As String)
            mvarQuerySql = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter does not check the value, so any integer cast to QueryTypes is stored.
    ''' </summary>
    Public Property QueryType() As QueryTypes
        Get
            Return mvarQueryType
        End Get
        Set(ByVal Value As QueryTypes)
            mvarQueryType = Value
        End Set
    End Property
    ''' <summary>
    ''' Matching ignores case. Empty or unknown text leaves QueryType unchanged, so a new action
    ''' keeps 0. Nothing would throw at ToLower.
    ''' </summary>
    Public Function SetQueryType(ByVal strQueryType As String) As QueryTypes
        Dim strLower As String
        ' Example: "UPDATE" becomes "update" and matches the second branch, so QueryType becomes
        ' Update (3).
        strLower = strQueryType.ToLower
        If strLower = "select" Then
            QueryType = QueryTypes.Select
        ElseIf strLower = "update" Then
            QueryType = QueryTypes.Update
        ElseIf strLower = "delete" Then
            QueryType = QueryTypes.Delete
        ElseIf strLower = "insert" Then
            QueryType = QueryTypes.Insert
        End If
        ' The current property is returned rather than a local, so unmatched text returns whatever
        ' value was already set.
        Return QueryType
    End Function
    Public Property Database() As Data.SwDbConnection
        Get
            Return mvarDatabase
        End Get
        Set(ByVal Value As Data.SwDbConnection)
            mvarDatabase = Value
        End Set
    End Property
    Public Property DatabaseTag() As String
        Get
            Return mvarDatabaseTag
        End Get
        Set(ByVal Value As String)
            mvarDatabaseTag = Value
        End Set
    End Property

    Public Property TableDest() As String
        Get
            Return mvarTableDest
        End Get
        Set(ByVal Value As String)
            mvarTableDest = Value
        End Set
    End Property

    Public Property KeyFields() As String
        Get
            Return mvarKeyFields
        End Get
        Set(ByVal Value As String)
            mvarKeyFields = Value
        End Set
    End Property

    Public Property PathDest() As String
        Get
            Return mvarPathDest
        End Get
        Set(ByVal Value As String)
            mvarPathDest = Value
        End Set
    End Property

    Public Property ClassName() As String
        Get
            Return mvarClassName
        End Get
        Set(ByVal Value As String)
            mvarClassName = Value
        End Set
    End Property
    Public Property PropertyName() As String
        Get
            Return mvarPropertyName
        End Get
        Set(ByVal Value As String)
            mvarPropertyName = Value
        End Set
    End Property
    Public Property Variable() As String
        Get
            Return mvarVariable
        End Get
        Set(ByVal Value As String)
            mvarVariable = Value
        End Set
    End Property
    Public Property Value() As String
        Get
            Return mvarValue
        End Get
        Set(ByVal Value As String)
            mvarValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the collection object itself, so changes made through it are seen by every holder of
    ''' the reference.
    ''' </summary>
    Public Property ImportFields() As ImportScriptFieldCollection
        Get
            Return mvarImportFields
        End Get
        Set(ByVal Value As ImportScriptFieldCollection)
            mvarImportFields = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the collection object itself, as ImportFields does.
    ''' </summary>
    Public Property PropertyValues() As QLibPropertyValueCollection
        Get
            Return mvarPropertyValues
        End Get
        Set(ByVal Value As QLibPropertyValueCollection)
            mvarPropertyValues = Value
        End Set
    End Property

    Public Property QLibClass() As QLibClass
        Get
            Return mvarQLibClass
        End Get
        Set(ByVal Value As QLibClass)
            mvarQLibClass = Value
        End Set
    End Property
    Public Property CodeTableFormat() As String
        Get
            Return mvarCodeTableFormat
        End Get
        Set(ByVal Value As String)
            mvarCodeTableFormat = Value
        End Set
    End Property
    Public Property CodeTableType() As ImportScriptCodeTableTypes
        Get
            Return mvarCodeTableType
        End Get
        Set(ByVal Value As ImportScriptCodeTableTypes)
            mvarCodeTableType = Value
        End Set
    End Property

    'Parse XML data file and return an ImportScriptAction object filled with data
    'from the XmlElement object
    Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As ImportScriptAction
        ' Attributes are copied before any nested parsing, so an object returned early with an
        ' error still carries every attribute value.
        Dim isa As New ImportScriptAction
        Dim e As System.Xml.XmlElement
        Dim strFieldNames() As String
        Dim fld As ImportScriptField

        'Get the attributes
        isa.Tag = SwXml.getAttributeValue(xmlParent, "tag", "")
        ' Each read passes "" as the fallback for a missing attribute, so later checks such as
        ' Action = "" compare against empty text.
        isa.Action = SwXml.getAttributeValue(xmlParent, "action", "")
        isa.Message = SwXml.getAttributeValue(xmlParent, "message", "")
        isa.Format = SwXml.getAttributeValue(xmlParent, "format", "")
        isa.Type = SwXml.getAttributeValue(xmlParent, "type", "")
        isa.DatabaseTag = SwXml.getAttributeValue(xmlParent, "database", "")
        isa.QueryDbTag = SwXml.getAttributeValue(xmlParent, "querydb", "")
        isa.QuerySql = SwXml.getAttributeValue(xmlParent, "querysql", "")
        ' Called for its side effect; the returned value is ignored here. An absent attribute
        ' passes "", which matches no branch.
        isa.SetQueryType(SwXml.getAttributeValue(xmlParent, "querytype", ""))
        isa.TableDest = SwXml.getAttributeValue(xmlParent, "tabledest", "")
        isa.KeyFields = SwXml.getAttributeValue(xmlParent, "keyfields", "")
        isa.PathDest = SwXml.getAttributeValue(xmlParent, "pathdest", "")
        isa.ClassName = SwXml.getAttributeValue(xmlParent, "class", "")
        isa.PropertyName = SwXml.getAttributeValue(xmlParent, "propertyname", "")
        isa.FileName = SwXml.getAttributeValue(xmlParent, "filename", "")
        isa.Variable = SwXml.getAttributeValue(xmlParent, "variable", "")
        isa.Value = SwXml.getAttributeValue(xmlParent, "value", "")

        ' With no action attribute the element name is used, so <importrecords> acts like
        ' action="importrecords". The checks below are case-sensitive.
        If isa.Action = "" Then isa.Action = xmlParent.Name

        If isa.Action = "importrecords" Then
            ' Every child named "fields" is parsed in turn. If there are several, each one
            ' replaces ImportFields and its key flags are set again.
            For Each e In GetChildElements(xmlParent)
                If e.Name = "fields" Then
                    ' strError is passed ByRef, so the field parser writes its message straight
                    ' into the caller's variable.
                    isa.ImportFields = ImportScriptFieldCollection.ParseXml(e, strError)
                    ' On a fields parse error, the partly filled action is returned with strError
                    ' set. Callers must check strError, not the return value.
                    If strError <> "" Then Return isa

                    'Set the IsKeyField variable to true if the field name is contained in the KeyFields variable
                    strFieldNames = isa.KeyFields.Split(CType(";", Char()))
                    ' Loops over the collection just parsed, so the flags apply only to fields
                    ' from this "fields" element.
                    For Each fld In isa.ImportFields
                        fld.IsKeyField = SwString.strStringInSet(fld.DestinationFieldName, strFieldNames, True)
                    Next
                End If
            Next
        End If

        ' Property values are read from this element itself, not from a child element.
        If isa.Action = "addpropertyvalues" Then
            ' This parser gets the whole action element rather than a child, and writes any
            ' message into the same ByRef strError.
            isa.PropertyValues = QLibPropertyValueCollection.ParseXml(xmlParent, strError)
            If strError <> "" Then Return isa
        End If

        ' strError is cleared only after every step succeeds.
        strError = ""
        ' After a clean run the returned object is fully filled for its action, but QueryDb,
        ' Database and QLibClass are still unassigned.
        Return isa
    End Function


End Class
