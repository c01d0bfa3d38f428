' Loads a class library description from XML validated against an XSD, builds QLibClass objects,
' and links each class to the library and to its base class. Callers can then look properties up
' by name. SaveToDatabase writes the class and property index schema, numbers classes and
' properties, and stores those IDs back on the objects. AddPropertyValue later uses those
' PropertyIDs when it inserts new values into a value table. Linking must finish before the name
' lookups can follow inheritance, and property values can be cached as a DataTable through
' LoadPropertyValueTable.
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Text

Imports System.Xml
Imports Aldenor.Xml


Public Class QLibrary

    Public Property Version() As Integer
        Get
            Return mvarVersion
        End Get
        Set(ByVal Value As Integer)
            mvarVersion = Value
        End Set
    End Property
    Private mvarVersion As Integer  'local copy

    Public Property Classes() As QLibClassCollection
        Get
            Return mvarClasses
        End Get
        Set(ByVal Value As QLibClassCollection)
            mvarClasses = Value
        End Set
    End Property
    Private mvarClasses As QLibClassCollection  'local copy

    ''' <summary>
    ''' Only the two loaders set this and xmlRoot; a library built by calling ParseXml directly
    ''' leaves both Nothing.
    ''' </summary>
    Public Property xmlDoc() As XmlDocument
        Get
            Return mvarxmlDoc
        End Get
        Set(ByVal Value As XmlDocument)
            mvarxmlDoc = Value
        End Set
    End Property
    Private mvarxmlDoc As XmlDocument    'local copy
    Public Property xmlRoot() As XmlElement
        Get
            Return mvarxmlRoot
        End Get
        Set(ByVal Value As XmlElement)
            mvarxmlRoot = Value
        End Set
    End Property
    Private mvarxmlRoot As XmlElement    'local copy

    Public Property LibraryName() As String
        Get
            Return mvarLibraryName
        End Get
        Set(ByVal Value As String)
            mvarLibraryName = Value
        End Set
    End Property
    Private mvarLibraryName As String    'local copy

    Public Property HasFieldIDs() As Boolean
        Get
            Return mvarHasFieldIDs
        End Get
        Set(ByVal Value As Boolean)
            mvarHasFieldIDs = Value
        End Set
    End Property
    Private mvarHasFieldIDs As Boolean  'local copy

    Public Property FieldsByID() As Collection
        Get
            Return mvarFieldsByID
        End Get
        Set(ByVal Value As Collection)
            mvarFieldsByID = Value
        End Set
    End Property
    Private mvarFieldsByID As Collection 'local copy

    ''' <summary>
    ''' Cache filled by LoadPropertyValueTable; it stays Nothing until the first load.
    ''' </summary>
    Public Property PropertyValueTable() As DataTable
        Get
            Return mvarPropertyValueTable
        End Get
        Set(ByVal Value As DataTable)
            mvarPropertyValueTable = Value
        End Set
    End Property
    Private mvarPropertyValueTable As DataTable 'local copy
    Private mvarPropertyValueTableDataView As DataView 'local copy

    Public Shared Function LoadFromXmlFile(ByVal strXmlFileName As String, ByVal strXsdFileName As String, _
        ByRef strError As String) As QLibrary

        Dim sxrQLib As New SwXmlReader
        Dim xmlDoc As XmlDocument
        Dim qlib As QLibrary

        ' A load or validation failure gets a file-name prefix here, while ParseXml errors are
        ' passed back unchanged.
        xmlDoc = sxrQLib.LoadAndValidate(strXmlFileName, strXsdFileName, Reflection.Assembly.GetExecutingAssembly, strError)
        If xmlDoc Is Nothing Then
            strError = "Unable to load " & strXmlFileName & ": " & strError
        Else
            qlib = ParseXml(xmlDoc.DocumentElement, strError)
            If qlib Is Nothing Then
                'strError has already been set
            Else
                qlib.xmlDoc = xmlDoc
                qlib.xmlRoot = xmlDoc.DocumentElement
                Return qlib
            End If
        End If

        Return Nothing

    End Function
    Public Shared Function LoadFromXmlString(ByVal strXml As String, ByVal strXsdFileName As String, _
        ByRef strError As String) As QLibrary

        Dim sxrQLib As New SwXmlReader
        Dim xmlDoc As XmlDocument
        Dim qlib As QLibrary

        ' Same flow as LoadFromXmlFile but for XML held in memory, so the error prefix names no
        ' file.
        xmlDoc = sxrQLib.LoadAndValidateString(strXml, strXsdFileName, strError)
        If xmlDoc Is Nothing Then
            strError = "Unable to load Xml Data: " & strError
        Else
            qlib = ParseXml(xmlDoc.DocumentElement, strError)
            If qlib Is Nothing Then
                'strError has already been set
            Else
                qlib.xmlDoc = xmlDoc
                qlib.xmlRoot = xmlDoc.DocumentElement
                Return qlib
            End If
        End If

        Return Nothing
    End Function

    Public Shared Function ParseXml(ByVal xmlLibrary As System.Xml.XmlElement, ByRef strError As String) As QLibrary
        Dim qlib As New QLibrary
        ' "qlibrary" and 2 are passed as the fallbacks for missing name and version attributes.
        qlib.LibraryName = SwXml.GetAttributeValue(xmlLibrary, "name", "qlibrary")
        qlib.Version = SwXml.GetAttributeInteger(xmlLibrary, "version", 2)

        Dim xmlChild As System.Xml.XmlElement
        Dim strName As String

        ' Only direct element children are scanned; if several "classes" elements appear, the last
        ' one parsed replaces the earlier ones.
        Dim xmlChildren As XmlNodeList = xmlLibrary.SelectNodes("*")
        For Each xmlChild In xmlChildren
            strName = LCase(xmlChild.Name)
            If strName = "classes" Then
                qlib.Classes = QLibClassCollection.ParseXml(xmlChild, strError)
                If Not strError = "" Then
                    Return Nothing
                End If
            End If
        Next xmlChild

        ' Linking runs only after every class has been parsed, so a base class may appear after
        ' the class that inherits it in the XML.
        strError = qlib.LinkClassesToParents()
        If Not strError = "" Then
            Return Nothing
        End If

        Return qlib
    End Function

    ''' <summary>
    ''' Sets each class's back-reference to this library and resolves InheritsClassName through
    ''' Classes. Stops at the first base that cannot be found and returns its message; otherwise
    ''' returns an empty string.
    ''' </summary>
    Private Function LinkClassesToParents() As String
        Dim qlClass As QLibClass
        For Each qlClass In Classes
            qlClass.QLib = Me
            If Not qlClass.InheritsClassName = "" Then
                qlClass.InheritsClass = Classes.Item(qlClass.InheritsClassName)
                If qlClass.InheritsClass Is Nothing Then
                    Return "Unable to find base class '" & qlClass.InheritsClassName & "' for class '" & qlClass.ClassName & "'"
                End If
            End If
        Next qlClass
        Return String.Empty

    End Function

    ''' <summary>
    ''' Creates the index and value tables plus two stored queries, then numbers every class and
    ''' property and inserts them into the index tables. Returns the first error message, or an
    ''' empty string on success.
    ''' </summary>
    Public Function SaveToDatabase(ByVal swConn As SwDbConnection) As String
        Dim strSql As String
        Dim strError As String = String.Empty
        Dim swoconn As SwDbCommand = swConn.Open(strError)

        Dim qlClass As QLibClass
        Dim qlProp As QLibProperty
        Dim intNextClassID, intNextPropertyID As Integer

        ' An Open failure returns before the Try, so Close is not called on that path.
        If Not strError = "" Then
            Return strError
        End If

        Try
        strSql = "CREATE TABLE [_ClassIndex] (ClassID INTEGER, ClassName VARCHAR(100))"
        Call swoconn.ExecuteNonQuery(strSql, strError)
        If Not strError = "" Then
            Return strError
        End If

        strSql = "CREATE TABLE [_PropertyIndex] (PropertyID INTEGER, ClassID INTEGER, PropertyName VARCHAR(32), [Position] INTEGER)"
        Call swoconn.ExecuteNonQuery(strSql, strError)
        If Not strError = "" Then
            Return strError
        End If
        ' qryPropertyValueIndex below selects from this query, so this one has to be created
        ' first.
        strSql = "SELECT [_PropertyIndex].PropertyID, [_ClassIndex].ClassName, [_PropertyIndex].PropertyName, [_ClassIndex].ClassID FROM _PropertyIndex LEFT JOIN _ClassIndex ON [_PropertyIndex].ClassID = [_ClassIndex].ClassID;"
        Call swoconn.CreateProcedure("qryPropertyIndex", strSql, strError)
        If Not strError = "" Then
            Return strError
        End If

        strSql = "CREATE TABLE [_PropertyValues_Integer] (PVID AUTOINCREMENT, PropertyID INTEGER, PropertyValue INTEGER, " & _
                "PropertyDisplayText VARCHAR(60), PropertyDisplayOrder INTEGER, MasterValueInteger INTEGER, MasterValueString VARCHAR(60))"
        Call swoconn.ExecuteNonQuery(strSql, strError)
        If Not strError = "" Then
            Return strError
        End If

        strSql = "CREATE TABLE [_PropertyValues_Enum] (PVID AUTOINCREMENT, PropertyID INTEGER, " & _
                "PropertyValue VARCHAR(32), PropertyDisplayValue VARCHAR(32))"
        Call swoconn.ExecuteNonQuery(strSql, strError)
        If Not strError = "" Then
            Return strError
        End If

        strSql = "CREATE TABLE [_PropertyValues_String32] (PVID AUTOINCREMENT, PropertyID INTEGER, " & _
                "PropertyValue VARCHAR(32))"
        Call swoconn.ExecuteNonQuery(strSql, strError)
        If Not strError = "" Then
            Return strError
        End If

        ' PvTable holds one letter naming the value table, matching the "E", "S" and "I" codes
        ' that AddPropertyValue uses.
        strSql = "CREATE TABLE [_RecordPropertyValues] (RecUID AUTOINCREMENT, PropertyID INTEGER, " & _
                "PvTable VARCHAR(1), PVID INTEGER)"
        Call swoconn.ExecuteNonQuery(strSql, strError)
        If Not strError = "" Then
            Return strError
        End If
        ' PropertyFullName has the form ClassName.PropertyName, the same form
        ' GetPropertyByFullName splits at its last dot.
        strSql = "SELECT ClassID, ClassName, qryPropertyIndex.PropertyID, PropertyName, [ClassName] & '.' & [PropertyName] AS PropertyFullName, PVID, PropertyValue, [ClassName] & '.' & [PropertyName] & '.' & [PropertyDisplayText] AS PropertyValueFullName, PropertyDisplayText, PropertyDisplayOrder, MasterValueInteger, MasterValueString FROM qryPropertyIndex INNER JOIN _PropertyValues_Integer ON qryPropertyIndex.PropertyID = [_PropertyValues_Integer].PropertyID ORDER BY ClassID, qryPropertyIndex.PropertyID, PropertyDisplayOrder;"
        Call swoconn.CreateProcedure("qryPropertyValueIndex", strSql, strError)
        If Not strError = "" Then
            Return strError
        End If

        ' IDs start at 1, and property IDs run across the whole library, not per class. Class A
        ' with two properties and class B with one get ClassIDs 1 and 2 and PropertyIDs 1, 2 and
        ' 3. The IDs are written back onto the objects for later inserts.
        For Each qlClass In Classes
            intNextClassID += 1
            qlClass.ClassID = intNextClassID
            strSql = "INSERT INTO [_ClassIndex] (ClassID, ClassName) VALUES (" & intNextClassID.ToString & ", " & qlClass.ClassName.StrSql & ")"
            Call swoconn.ExecuteNonQuery(strSql, strError)
            If Not strError = "" Then
                Return strError
            End If

            For Each qlProp In qlClass.Properties
                intNextPropertyID += 1
                qlProp.PropertyID = intNextPropertyID
                strSql = "INSERT INTO [_PropertyIndex] (PropertyID, ClassID, PropertyName, [Position]) " & _
                        "VALUES (" & intNextPropertyID.ToString & ", " & intNextClassID.ToString & ", " & qlProp.PropertyName.StrSql & _
                        ", " & qlProp.Position.ToString & ")"
                Call swoconn.ExecuteNonQuery(strSql, strError)
                If Not strError = "" Then
                    Return strError
                End If
            Next qlProp
        Next qlClass
        Finally
            ' Runs after every early Return inside the Try, on normal completion, and when an
            ' exception is thrown.
            swConn.Close()
        End Try

        Return strError

    End Function


    ''' <summary>
    ''' If a value with the same PropertyValue key already exists, returns it without touching the
    ''' database. Otherwise inserts into the table chosen by PvTable, stores the new PVID, and adds
    ''' the value to the property's collection. Returns Nothing when any step fails.
    ''' </summary>
    Public Function AddPropertyValue(ByVal swConn As SwDbConnection, ByVal qlProperty As QLibProperty, _
            ByVal qlPropertyValue As QLibPropertyValue, ByRef strError As String) As QLibPropertyValue

        Dim strSql As String = String.Empty
        Dim strSqlSelect As String = String.Empty
        Dim qlPropValExisting As QLibPropertyValue
        Dim swoconn As SwDbCommand

        ' Lookup uses the lowercased PropertyValue, so "Red" finds an existing "red".
        qlPropValExisting = qlProperty.PropertyValues.Item(qlPropertyValue.PropertyValue)
        If Not qlPropValExisting Is Nothing Then
            Return qlPropValExisting
        End If

        ' Do ... Loop While False runs once, and Exit Do jumps straight to the shared close and
        ' error handling.
        Do
            Select Case qlPropertyValue.PvTable
                ' An empty PvTable is treated as "E" and recorded that way on the value.
                Case "", "E"
                    strSql = "INSERT INTO _PropertyValues_Enum (PropertyID, PropertyValue, PropertyDisplayValue) VALUES (" & _
                            SwString.StrSqlParam(qlProperty.PropertyID, False) & _
                            SwString.StrSqlParam(qlPropertyValue.PropertyValue, False) & _
                            SwString.StrSqlParam(qlPropertyValue.PropertyDisplayValue, True) & ")"
                    qlPropertyValue.PvTable = "E"
                    strSqlSelect = "SELECT MAX(PVID) AS MaxPVID FROM _PropertyValues_Enum"
                Case "S"
                    strSql = "INSERT INTO _PropertyValues_String32 (PropertyID, PropertyValue) VALUES (" & _
                            SwString.StrSqlParam(qlProperty.PropertyID, False) & _
                            SwString.StrSqlParam(qlPropertyValue.PropertyValue, True) & ")"
                    strSqlSelect = "SELECT MAX(PVID) AS MaxPVID FROM _PropertyValues_String32"
                ' For "I" no connection is opened and nothing is written; the value is returned
                ' without a PVID and is not added to the collection.
                Case "I"
                    Exit Do
            End Select

            swoconn = swConn.Open(strError)
            If swoconn Is Nothing Then Exit Do

            swoconn.ExecuteNonQuery(strSql, strError)
            If Not strError = "" Then Exit Do

            ' The new row's ID is taken as the largest PVID in that table after the insert.
            qlPropertyValue.PVID = CInt(swoconn.ExecuteScalar(strSqlSelect, strError))
            If Not strError = "" Then Exit Do

            ' The value joins the collection only after both the insert and the ID read have
            ' succeeded.
            qlPropertyValue.ParentProperty = qlProperty
            qlProperty.PropertyValues.Add(qlPropertyValue)
        Loop While False
        If swoconn IsNot Nothing Then swConn.Close()

        If Not strError = "" Then
            Return Nothing
        End If

        Return qlPropertyValue
    End Function

    'Returns the QLibProperty object for the given name
    Public Function GetPropertyByFullName(ByVal strPropertyFullName As String) As QLibProperty
        ' Splits at the last dot, so class names may contain dots: "Order.Line.Qty" gives class
        ' "Order.Line" and local name "Qty". A name with no dot returns Nothing.
        Dim intDotPos As Integer = InStrRev(strPropertyFullName, ".")
        If intDotPos = 0 Then Return Nothing
        Dim strClassName As String = Left(strPropertyFullName, intDotPos - 1)
        Dim strLocalName As String = Mid(strPropertyFullName, intDotPos + 1)
        Dim qlClass As QLibClass = Classes.Item(strClassName)
        If qlClass Is Nothing Then Return Nothing

        ' Walks up InheritsClass so a derived class finds properties declared on its bases; the
        ' nearest declaration wins.
        Do Until qlClass Is Nothing
            Dim qlProp As QLibProperty = qlClass.Properties.Item(strLocalName)
            If Not qlProp Is Nothing Then Return qlProp
            qlClass = qlClass.InheritsClass
        Loop

        Return Nothing

    End Function
    'Tries to find the property in the specified classes, and returns the first match
    Public Function GetPropertyByFullName(ByVal strClassNames() As String, ByVal strPropertyLocalName As String) As QLibProperty
        ' Class names are tried in array order and the first match wins; an empty array returns
        ' Nothing.
        For Each strClassName As String In strClassNames
            Dim qlProp As QLibProperty = GetPropertyByFullName(strClassName & "." & strPropertyLocalName)
            If Not qlProp Is Nothing Then Return qlProp
        Next strClassName
        Return Nothing
    End Function
    'Returns the first QLibProperty object that matches the local name,
    '  searching the classes whose names start with the given prefix.
    Public Function GetPropertyByLocalName(ByVal strPropertyLocalName As String, ByVal strClassNamePrefix As String) As QLibProperty
        Dim qc As QLibClass
        For Each qc In Classes
            ' StartsWith here is case-sensitive, and an empty prefix matches every class; unlike
            ' GetPropertyByFullName, base classes are not searched.
            If qc.ClassName.StartsWith(strClassNamePrefix) Then
                Dim qp As QLibProperty = qc.Properties.Item(strPropertyLocalName)
                If Not qp Is Nothing Then Return qp
            End If
        Next qc

        Return Nothing
    End Function

    Public Function LoadPropertyValueTable(ByVal swConnDatabase As SwDbConnection, ByVal strCmd As String, Optional ByVal boolForceReload As Boolean = False) As String
        Dim strError As String = String.Empty
        ' Queries only when nothing is cached or a reload is forced; if GetDataTable returns
        ' Nothing, the next call queries again.
        If Me.PropertyValueTable Is Nothing OrElse boolForceReload Then
            Dim dt As DataTable = swConnDatabase.GetDataTable("PropertyValues", strCmd, strError)
            Me.PropertyValueTable = dt
            Return strError
        Else
            Return String.Empty
        End If
    End Function

End Class
