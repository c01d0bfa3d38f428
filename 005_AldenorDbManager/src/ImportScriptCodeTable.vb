' Describes a code table used by an import script: its tag, a format string, a type from
' ImportScriptCodeTableTypes, and, for tables built from a query, the tag of a database and the
' SQL to run there. ParseXml fills every field except QueryDb from the attributes of one XML
' element. QueryDb remains Nothing until some code assigns a SwDbConnection to it.
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.Data

Public Class ImportScriptCodeTable
    Private mvarTag As String
    Private mvarTableFormat As String
    Private mvarCodeTableType As ImportScriptCodeTableTypes
    Private mvarQuerySql As String
    Private mvarQueryDbTag As String
    Private mvarQueryDb As SwDbConnection
    Public Property Tag() As String
        Get
            Return mvarTag
        End Get
        Set(ByVal Value As String)
            mvarTag = Value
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

    Public Property TableFormat() As String
        Get
            Return mvarTableFormat
        End Get
        Set(ByVal Value As String)
            mvarTableFormat = Value
        End Set
    End Property
    Public Property QueryDb() As SwDbConnection
        Get
            Return mvarQueryDb
        End Get
        Set(ByVal Value As SwDbConnection)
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

    'Parse XML data file and return an ImportScriptCodeTable object filled with data
    'from the XmlElement object
    Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As ImportScriptCodeTable
        Dim ict As New ImportScriptCodeTable

        ' A missing attribute yields the given default, so an element without attributes gives
        ' empty strings and type 0.
        ict.Tag = SwXml.getAttributeValue(xmlParent, "tag", "")
        ict.TableFormat = SwXml.getAttributeValue(xmlParent, "format", "")
        ' The integer is cast straight to the enum without a range check, so a number with no
        ' matching member is kept as that number.
        ict.CodeTableType = CType(SwXml.getAttributeInteger(xmlParent, "codetabletype", 0), ImportScriptCodeTableTypes)
        ict.QueryDbTag = SwXml.getAttributeValue(xmlParent, "querydb", "")
        ict.QuerySql = SwXml.getAttributeValue(xmlParent, "querysql", "")
        ' This parser raises no error of its own; strError is only cleared for the caller.
        strError = ""

        Return ict
    End Function


End Class
