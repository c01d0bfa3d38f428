' Loads a class-and-property library from XML, checking it against an XSD, links each class to its
' base class, and can write the library's class and property indexes into an OleDb database.
' ParseXml builds the object tree and LinkClassesToParents then resolves inheritance, so lookups
' that walk base classes work only after parsing succeeds. SaveToDatabase numbers the classes and
' properties and stores those IDs on the objects, and AddPropertyValue later puts them into its
' inserts. Property values added at run time are written to the database and also kept in each
' property's in-memory list, which serves as a cache to prevent duplicates.
Imports System.Xml
Imports Aldenor.Xml

Public Class VeltaLiaPzQLibrary
    Private mvarLibraryName As String
    Private mvarxmlDoc As XmlDocument
    Private mvarxmlRoot As XmlElement
    Private mvarClasses As VeltaLiaPzQLibClassList
    Private mvarVersion As Integer
    Private mvarHasFieldIDs As Boolean
    Private mvarFieldsByID As Collection
    ''' <summary>
    ''' Filled by LoadPropertyValueTable and kept until a forced reload replaces it.
    ''' </summary>
    Private mvarPropertyValueTable As DataTable
    Private mvarPropertyValueTableDataView As DataView

    Public Property Version() As Integer
        Get
            Return mvarVersion
        End Get
        Set(ByVal value As Integer)
            mvarVersion = value
        End Set
    End Property

    Public Property Classes() As VeltaLiaPzQLibClassList
        Get
            Return mvarClasses
        End Get
        Set(ByVal value As VeltaLiaPzQLibClassList)
            mvarClasses = value
        End Set
    End Property


    Public Property xmlDoc() As XmlDocument
        Get
            Return mvarxmlDoc
        End Get
        Set(ByVal value As XmlDocument)
            mvarxmlDoc = value
        End Set
    End Property

    Public Property xmlRoot() As XmlElement
        Get
            Return mvarxmlRoot
        End Get
        Set(ByVal value As XmlElement)
            mvarxmlRoot = value
        End Set
    End Property

    Public Property LibraryName() As String
        Get
            Return mvarLibraryName
        End Get
        Set(ByVal value As String)
            mvarLibraryName = value
        End Set
    End Property

    Public Property HasFieldIDs() As Boolean
        Get
            Return mvarHasFieldIDs
        End Get
        Set(ByVal value As Boolean)
            mvarHasFieldIDs = value
        End Set
    End Property

    Public Property FieldsByID() As Collection
        Get
            Return mvarFieldsByID
        End Get
        Set(ByVal value As Collection)
            mvarFieldsByID = value
        End Set
    End Property

    Public Property PropertyValueTable() As DataTable
        Get
            Return mvarPropertyValueTable
        End Get
        Set(ByVal value As DataTable)
            mvarPropertyValueTable = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the file and validates it against the XSD, passing the executing assembly to the
    ''' reader. If loading fails, the file name is put in front of the reader's message; if parsing
    ''' fails, strError keeps the message ParseXml set. In both cases the function returns Nothing.
    ''' xmlDoc and xmlRoot are set only here and in LoadFromXmlString, so a library built by calling
    ''' ParseXml directly has both as Nothing.
    ''' </summary>
    Public Shared Function LoadFromXmlFile(ByVal strXmlFileName As String, ByVal strXsdFileName As String, ByRef strError As String) As VeltaLiaPzQLibrary
        Dim swXmlReader As New Aldenor.Xml.SwXmlReader
        Dim xmlDoc As XmlDocument = swXmlReader.LoadAndValidate(strXmlFileName, strXsdFileName, _
            System.Reflection.Assembly.GetExecutingAssembly(), strError)
        If xmlDoc Is Nothing Then
            strError = "Unable to load " + strXmlFileName + ": " + strError
            Return Nothing
        End If

        Dim qlLibrary As VeltaLiaPzQLibrary = ParseXml(xmlDoc.DocumentElement, strError)
        If qlLibrary Is Nothing Then Return Nothing
        qlLibrary.xmlDoc = xmlDoc
        qlLibrary.xmlRoot = xmlDoc.DocumentElement
        Return qlLibrary
    End Function

    ''' <summary>
    ''' Does the same as LoadFromXmlFile but takes the XML text itself, so the error prefix cannot
    ''' name a file and no assembly is passed for validation.
    ''' </summary>
    Public Shared Function LoadFromXmlString(ByVal strXml As String, ByVal strXsdFileName As String, ByRef strError As String) As VeltaLiaPzQLibrary
        Dim swXmlLib As New Aldenor.Xml.SwXmlReader
        Dim xmlDoc As XmlDocument = swXmlLib.LoadAndValidateString(strXml, strXsdFileName, strError)
        If xmlDoc Is Nothing Then
            strError = "Unable to load Xml Data: " + strError
            Return Nothing
        End If

        Dim qlLibrary As VeltaLiaPzQLibrary = ParseXml(xmlDoc.DocumentElement, strError)
        If qlLibrary Is Nothing Then Return Nothing
        qlLibrary.xmlDoc = xmlDoc
        qlLibrary.xmlRoot = xmlDoc.DocumentElement
        Return qlLibrary
    End Function

    ''' <summary>
    ''' Builds the library from its root element. Child names are compared in lower case, so
    ''' "Classes" and "CLASSES" also match; any other child element is ignored. If there is more
    ''' than one classes element, each one replaces the list parsed before it. After the children
    ''' are parsed, inheritance links are resolved. strError is used as the failure signal at each
    ''' step, and the function returns Nothing as soon as it is non-empty.
    ''' </summary>
    Public Shared Function ParseXml(ByVal xmlLibrary As XmlElement, ByRef strError As String) As VeltaLiaPzQLibrary
        Dim qlLibrary As New VeltaLiaPzQLibrary
        qlLibrary.LibraryName = SwXml.GetAttributeValue(xmlLibrary, "name", "qlibrary")
        qlLibrary.Version = SwXml.GetAttributeInteger(xmlLibrary, "version", 2)

        ' Only element children are visited; comments and other node types are skipped.
        For Each xmlNode As XmlElement In xmlLibrary.SelectNodes("*")
            Select Case LCase(xmlNode.Name)

                Case "classes"
                    qlLibrary.Classes = VeltaLiaPzQLibClassList.ParseXml(xmlNode, strError)
                    If strError <> "" Then Return Nothing
            End Select
        Next

        ' Replaces strError with the linking result, which is an empty string on success.
        strError = qlLibrary.LinkClassesToParents()
        If strError <> "" Then Return Nothing
        Return qlLibrary
    End Function

    ''' <summary>
    ''' Gives each class a back-reference to this library and resolves its base class by name
    ''' against the whole list, so a base class may come before or after the class that inherits
    ''' from it. It stops at the first base name it cannot find, and classes later in the list are
    ''' then left without their QLib reference.
    ''' </summary>
    Private Function LinkClassesToParents() As String
        For Each qlClass As VeltaLiaPzQLibClass In Classes
            qlClass.QLib = Me
            If qlClass.InheritsClassName <> "" Then
                qlClass.InheritsClass = Classes.FindByClassName(qlClass.InheritsClassName)
                If qlClass.InheritsClass Is Nothing Then
                    Return "Unable to find base class '" + qlClass.InheritsClassName + "' for class '" + qlClass.ClassName + "'"
                End If
            End If
        Next

        Return String.Empty
    End Function

    ''' <summary>
    ''' Creates the index tables, value tables and stored queries, then inserts one row per class
    ''' and one per property. Any step that fails ends the method with that error, and a table that
    ''' already exists fails its CREATE. The Finally block closes the connection on every exit path,
    ''' including the early error returns.
    ''' </summary>
    Public Function SaveToDatabase(ByVal swConn As Data.SwDbConnection) As String
        Dim intClassID As Integer
        Dim intPropertyID As Integer
        Dim oleCmd As OleDb.OleDbCommand
        Dim strCmd As String
        Dim strError As String = String.Empty
        Dim boolOpenWasNeeded As Boolean
        oleCmd = swConn.OleDbOpen(strError, boolOpenWasNeeded)
        If strError <> "" Then Return strError

        Try
        'create index files
        strCmd = "CREATE TABLE [_ClassIndex] (ClassID INTEGER, ClassName VARCHAR(100))"
        Aldenor.Data.SwOleDb.ExecuteNonQuery(oleCmd, strCmd, strError)
        If strError <> "" Then Return strError

        strCmd = "CREATE TABLE [_PropertyIndex] (PropertyID INTEGER, ClassID INTEGER, PropertyName VARCHAR(32), [Position] INTEGER)"
        Aldenor.Data.SwOleDb.ExecuteNonQuery(oleCmd, strCmd, strError)
        If strError <> "" Then Return strError

        ' The LEFT JOIN keeps a property in qryPropertyIndex even when it has no matching class
        ' row.
        strCmd = "SELECT [_PropertyIndex].PropertyID, [_ClassIndex].ClassName, [_PropertyIndex].PropertyName, " + _
            "[_ClassIndex].ClassID FROM _PropertyIndex LEFT JOIN _ClassIndex ON [_PropertyIndex].ClassID = [_ClassIndex].ClassID;"
        Aldenor.Data.SwOleDb.CreateProcedure(oleCmd, "qryPropertyIndex", strCmd, strError)
        If strError <> "" Then Return strError

        'create values files
        strCmd = "CREATE TABLE [_PropertyValues_Integer] (PVID AUTOINCREMENT, PropertyID INTEGER, PropertyValue INTEGER, PropertyDisplayText VARCHAR(60), " + _
            "PropertyDisplayOrder INTEGER, MasterValueInteger INTEGER, MasterValueString VARCHAR(60))"
        Aldenor.Data.SwOleDb.ExecuteNonQuery(oleCmd, strCmd, strError)
        If strError <> "" Then Return strError

        strCmd = "CREATE TABLE [_PropertyValues_Enum] (PVID AUTOINCREMENT, PropertyID INTEGER, PropertyValue VARCHAR(32), PropertyDisplayValue VARCHAR(32))"
        Aldenor.Data.SwOleDb.ExecuteNonQuery(oleCmd, strCmd, strError)
        If strError <> "" Then Return strError

        strCmd = "CREATE TABLE [_PropertyValues_String32] (PVID AUTOINCREMENT, PropertyID INTEGER, PropertyValue VARCHAR(32))"
        Aldenor.Data.SwOleDb.ExecuteNonQuery(oleCmd, strCmd, strError)
        If strError <> "" Then Return strError

        ' PvTable holds a one-character table code, the same "E", "S" and "I" codes that
        ' AddPropertyValue uses.
        strCmd = "CREATE TABLE [_RecordPropertyValues] (RecUID AUTOINCREMENT, PropertyID INTEGER, PvTable VARCHAR(1), PVID INTEGER)"
        Aldenor.Data.SwOleDb.ExecuteNonQuery(oleCmd, strCmd, strError)
        If strError <> "" Then Return strError

        ' Builds dotted names. For example, class "Door", property "Color" and display text "Red"
        ' give PropertyFullName "Door.Color" and PropertyValueFullName "Door.Color.Red". The INNER
        ' JOIN limits the rows to properties that have integer values. This query reads
        ' qryPropertyIndex, so it must be created after that query.
        strCmd = "SELECT ClassID, ClassName, qryPropertyIndex.PropertyID, PropertyName, [ClassName] & '.' & [PropertyName] AS PropertyFullName, " + _
            "PVID, PropertyValue, [ClassName] & '.' & [PropertyName] & '.' & [PropertyDisplayText] AS PropertyValueFullName, " + _
            "PropertyDisplayText, PropertyDisplayOrder, MasterValueInteger, MasterValueString " + _
            "FROM qryPropertyIndex INNER JOIN _PropertyValues_Integer " + _
            "ON qryPropertyIndex.PropertyID = [_PropertyValues_Integer].PropertyID " + _
            "ORDER BY ClassID, qryPropertyIndex.PropertyID, PropertyDisplayOrder;"
        Aldenor.Data.SwOleDb.CreateProcedure(oleCmd, "qryPropertyValueIndex", strCmd, strError)
        If strError <> "" Then Return strError

        ' IDs start at 1 and follow list order. Property IDs run on across all classes instead of
        ' restarting for each class: a first class with two properties gets 1 and 2, and the next
        ' class's first property gets 3. The IDs are written back onto the objects for later
        ' inserts.
        For Each qlClass As VeltaLiaPzQLibClass In Classes
            intClassID += 1
            qlClass.ClassID = intClassID
            strCmd = "INSERT INTO [_ClassIndex] (ClassID, ClassName) VALUES (" + intClassID.ToString + _
                ", " + Aldenor.Types.SwString.StrSql(qlClass.ClassName) + ")"
            Aldenor.Data.SwOleDb.ExecuteNonQuery(oleCmd, strCmd, strError)
            If strError <> "" Then Return strError
            For Each qlProperty As VeltaLiaPzQLibProperty In qlClass.Properties
                intPropertyID += 1
                qlProperty.PropertyID = intPropertyID
                strCmd = "INSERT INTO [_PropertyIndex] (PropertyID, ClassID, PropertyName, [Position]) VALUES (" + intPropertyID.ToString + _
                    ", " + intClassID.ToString + ", " + Aldenor.Types.SwString.StrSql(qlProperty.PropertyName) + _
                    ", " + qlProperty.Position.ToString + ")"
                Aldenor.Data.SwOleDb.ExecuteNonQuery(oleCmd, strCmd, strError)
                If strError <> "" Then Return strError
            Next
        Next
        Finally
            swConn.OleDbClose()
        End Try

        Return strError
    End Function

    ''' <summary>
    ''' Returns the existing entry, without touching the database, when the property already holds a
    ''' value equal to the new one. An empty code or "E" goes to the enum table, and an empty code
    ''' is changed to "E". "S" goes to the String32 table. "I" inserts nothing and returns the value
    ''' as given, or Nothing if strError was already set when the method was called.
    ''' </summary>
    Public Function AddPropertyValue(ByVal swConn As Data.SwDbConnection, ByVal qlProperty As VeltaLiaPzQLibProperty, _
            ByVal qlPropertyValue As VeltaLiaPzQLibPropertyValue, ByRef strError As String) As VeltaLiaPzQLibPropertyValue
        Dim strCmd As String = String.Empty
        Dim strCmdGetPVID As String = String.Empty
        Dim oleCmd As OleDb.OleDbCommand
        Dim boolOpenWasNeeded As Boolean

        Dim existingPropertyValue As VeltaLiaPzQLibPropertyValue = qlProperty.PropertyValues.FindByPropertyValue(qlPropertyValue.PropertyValue)
        If existingPropertyValue IsNot Nothing Then Return existingPropertyValue

        Select Case qlPropertyValue.PvTable
            Case "", "E"
                strCmd = "INSERT INTO _PropertyValues_Enum (PropertyID, PropertyValue, PropertyDisplayValue) " + _
                    Aldenor.Types.SwString.StrSqlParam(qlProperty.PropertyID) + _
                    Aldenor.Types.SwString.StrSqlParam(qlPropertyValue.PropertyValue) + _
                    Aldenor.Types.SwString.StrSqlParam(qlPropertyValue.PropertyDisplayValue, True) + _
                    ")"
                qlPropertyValue.PvTable = "E"
                strCmdGetPVID = "SELECT MAX(PVID) AS MaxPVID FROM _PropertyValues_Enum"

            Case "S"
                strCmd = "INSERT INTO _PropertyValues_String32 (PropertyID, PropertyValue) " + _
                    Aldenor.Types.SwString.StrSqlParam(qlProperty.PropertyID) + _
                    Aldenor.Types.SwString.StrSqlParam(qlPropertyValue.PropertyValue, True) + _
                    ")"
                strCmdGetPVID = "SELECT MAX(PVID) AS MaxPVID FROM _PropertyValues_String32"

            Case "I"
                If strError <> "" Then Return Nothing
                Return qlPropertyValue
        End Select
        ' If no command is returned, nothing is inserted and the open error reaches the caller
        ' through the final check.
        oleCmd = swConn.OleDbOpen(strError, boolOpenWasNeeded)
        If oleCmd IsNot Nothing Then
            Try
            Aldenor.Data.SwOleDb.ExecuteNonQuery(oleCmd, strCmd, strError)
            If strError <> "" Then Return Nothing

            ' The new row's ID is taken as the largest PVID in the table. This is correct only
            ' when no other row is inserted between the two commands.
            qlPropertyValue.PVID = CInt(Aldenor.Data.SwOleDb.ExecuteScalar(oleCmd, strCmdGetPVID, strError))
            If strError <> "" Then Return Nothing

            ' The value is linked and cached only after the insert and the ID read both succeed,
            ' so a failed insert is never found later by FindByPropertyValue.
            qlPropertyValue.ParentProperty = qlProperty
            qlProperty.PropertyValues.Add(qlPropertyValue)
            Finally
                ' The connection is closed only if this call opened it, so a caller's connection
                ' that is already open stays open.
                If boolOpenWasNeeded Then swConn.OleDbClose()
            End Try
        End If

        If strError <> "" Then Return Nothing
        Return qlPropertyValue
    End Function

    ''' <summary>
    ''' Splits at the last dot, so "A.B.Color" gives class "A.B" and property "Color". A name
    ''' without a dot returns Nothing. The named class is searched first, then its base classes, so
    ''' a property declared in a derived class hides one with the same name in a base class.
    ''' </summary>
    Public Function GetPropertyByFullName(ByVal strPropertyFullName As String) As VeltaLiaPzQLibProperty
        Dim intPos As Integer = InStrRev(strPropertyFullName, ".")
        If intPos = 0 Then Return Nothing

        Dim strClassName As String = Left(strPropertyFullName, intPos - 1)
        Dim strPropertyName As String = Mid(strPropertyFullName, intPos + 1)
        Dim qlClass As VeltaLiaPzQLibClass = Classes.FindByClassName(strClassName)
        If qlClass Is Nothing Then Return Nothing

        ' search the class, then each of its base classes
        Do While qlClass IsNot Nothing
            Dim qlProperty As VeltaLiaPzQLibProperty = qlClass.Properties.FindByPropertyName(strPropertyName)
            If qlProperty IsNot Nothing Then Return qlProperty
            qlClass = qlClass.InheritsClass
        Loop

        Return Nothing
    End Function

    ' this version checks each of the given class names in order
    Public Function GetPropertyByFullName(ByVal strClassNames() As String, ByVal strPropertyLocalName As String) As VeltaLiaPzQLibProperty
        Dim qlProperty As VeltaLiaPzQLibProperty

        For Each strClassName As String In strClassNames
            qlProperty = GetPropertyByFullName(strClassName + "." + strPropertyLocalName)
            If qlProperty IsNot Nothing Then Return qlProperty
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Checks the classes in list order whose names start with the prefix, using a case-sensitive
    ''' comparison. Only each class's own properties are searched, not its base classes. An empty
    ''' prefix matches every class.
    ''' </summary>
    Public Function GetPropertyByLocalName(ByVal strPropertyLocalName As String, ByVal strClassNamePrefix As String) As VeltaLiaPzQLibProperty
        For Each qlClass As VeltaLiaPzQLibClass In Classes
            If qlClass.ClassName.StartsWith(strClassNamePrefix) Then
                Dim foundProperty As VeltaLiaPzQLibProperty = qlClass.Properties.FindByPropertyName(strPropertyLocalName)
                If foundProperty IsNot Nothing Then Return foundProperty
            End If
        Next
        Return Nothing
    End Function

    Public Function LoadPropertyValueTable(ByVal swConnDatabase As Data.SwDbConnection, ByVal strCmd As String, Optional ByVal boolForceReload As Boolean = False) As String
        Dim strError As String = String.Empty
        ' A table that is already loaded is returned at once unless boolForceReload is set, and in
        ' that case strCmd is not used.
        If (PropertyValueTable IsNot Nothing) AndAlso (boolForceReload = False) Then Return String.Empty

        Dim dtb As DataTable = swConnDatabase.GetDataTable("PropertyValues", strCmd, strError)
        ' On a reload the cached table is replaced by whatever GetDataTable returned, even when it
        ' also reported an error.
        PropertyValueTable = dtb
        Return strError
    End Function

End Class
