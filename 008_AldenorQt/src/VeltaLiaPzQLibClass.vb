' Models one class of a property library: its name, version, ID, table name, own property list and
' optional parent class. ParseXml builds a class from an XML class element. It flattens one level
' of contained properties into the class's list and points every property back at the class. The
' parent is kept both as a name read from XML (InheritsClassName) and as an object link
' (InheritsClass). ClassFullName, ParentClasses and PropertiesAll walk the object link only.
' SqlCreateTable turns the class's own properties into a CREATE TABLE statement.
Imports Aldenor.Data
Imports Aldenor.Xml
Imports Aldenor.Types
Imports System.Data.OleDb

Public Class VeltaLiaPzQLibClass

    ' The Class that defines a group of properties.

    Private mvarClassName As String
    Private mvarClassID As Integer
    Private mvarProperties As VeltaLiaPzQLibPropertyList
    Private mvarDatabaseTableName As String = String.Empty
    Private mvarQLib As VeltaLiaPzQLibrary
    Private mvarVersion As String = String.Empty
    Private mvarInheritsClassName As String = String.Empty
    ''' <summary>
    ''' Linked parent object; Nothing means this class is a root.
    ''' </summary>
    Private mvarInheritsClass As VeltaLiaPzQLibClass

    ''' <summary>
    ''' Starts with an empty list, so Properties is not Nothing unless it is replaced.
    ''' </summary>
    Public Sub New()
        mvarProperties = New VeltaLiaPzQLibPropertyList
    End Sub

    Public Property QLib() As VeltaLiaPzQLibrary
        Get
            Return mvarQLib
        End Get
        Set(ByVal Value As VeltaLiaPzQLibrary)
            mvarQLib = Value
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

    ''' <summary>
    ''' Joins names from the root down. For C inheriting B inheriting A, it gives "A.B.C". A cycle
    ''' in the chain would recurse without end.
    ''' </summary>
    Public ReadOnly Property ClassFullName() As String
        Get
            If InheritsClass Is Nothing Then
                Return ClassName
            Else
                Return InheritsClass.ClassFullName & "." & ClassName
            End If
        End Get
    End Property

    Public Property ClassID() As Integer
        Get
            Return mvarClassID
        End Get
        Set(ByVal Value As Integer)
            mvarClassID = Value
        End Set
    End Property

    Public Property DatabaseTableName() As String
        Get
            Return mvarDatabaseTableName
        End Get
        Set(ByVal Value As String)
            mvarDatabaseTableName = Value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return mvarVersion
        End Get
        Set(ByVal Value As String)
            mvarVersion = Value
        End Set
    End Property

    Public Property InheritsClassName() As String
        Get
            ' The getter prefers the linked parent's name. The setter writes only the text field,
            ' so once a parent is linked, setting a name here has no visible effect.
            If mvarInheritsClass IsNot Nothing Then
                Return mvarInheritsClass.ClassName
            Else
                Return mvarInheritsClassName
            End If
        End Get
        Set(ByVal Value As String)
            mvarInheritsClassName = Value
        End Set
    End Property

    Public Property InheritsClass() As VeltaLiaPzQLibClass
        Get
            Return mvarInheritsClass
        End Get
        Set(ByVal value As VeltaLiaPzQLibClass)
            mvarInheritsClass = value
        End Set
    End Property

    ''' <summary>
    ''' Each ancestor is pushed going up the chain, then popped so the list runs root first. For
    ''' C→B→A it pushes B and A and returns [A, B]. The result excludes this class, is empty for a
    ''' root, and is a new list on each call.
    ''' </summary>
    Public Function ParentClasses() As VeltaLiaPzQLibClassList
        Dim stackClasses As New Stack
        Dim c As VeltaLiaPzQLibClass = InheritsClass
        While c IsNot Nothing
            stackClasses.Push(c)
            c = c.InheritsClass
        End While
        Dim listClasses As New VeltaLiaPzQLibClassList
        While stackClasses.Count > 0
            listClasses.Add(DirectCast(stackClasses.Pop, VeltaLiaPzQLibClass))
        End While
        Return listClasses
    End Function

    Public Function IsRootClass() As Boolean
        Return InheritsClass Is Nothing
    End Function

    Public Property Properties() As VeltaLiaPzQLibPropertyList
        Get
            Return mvarProperties
        End Get
        Set(ByVal Value As VeltaLiaPzQLibPropertyList)
            mvarProperties = Value
        End Set
    End Property

    ''' <summary>
    ''' Ancestors' properties come first and this class's last. Nothing is de-duplicated, so a
    ''' property name defined in both a parent and a child appears twice.
    ''' </summary>
    Public Function PropertiesAll() As VeltaLiaPzQLibPropertyList
        Dim listInheritsClasses = ParentClasses()
        listInheritsClasses.Add(Me)
        Dim listPropertiesAll As New VeltaLiaPzQLibPropertyList
        For Each theClass In listInheritsClasses
            listPropertiesAll.AddRange(theClass.Properties)
        Next
        Return listPropertiesAll
    End Function

    ''' <summary>
    ''' Uses only this class's own Properties, not inherited ones. Returns an empty string when the
    ''' list is Nothing or empty.
    ''' </summary>
    Public Function SqlCreateTable(Optional ByVal strTableName As String = "") As String
        If Properties Is Nothing OrElse Properties.Count = 0 Then
            Return String.Empty
        End If

        ' Create a Create Table SQL statement based on the property list.
        ' If strTableName = "" then the table name is the class name without dots.

        If strTableName = "" Then
            strTableName = ClassName.Replace(".", "")
        End If
        Dim strSql As String = "CREATE TABLE [" & strTableName & "] ("
        ' Starts False, so no comma goes before the first field written. Properties with
        ' CreateInTable off are skipped without affecting the commas.
        Dim boolFirstField As Boolean
        For Each theProperty In Properties
            If theProperty.CreateInTable Then
                If boolFirstField Then
                    strSql &= ", "
                End If
                ' The SQL column type comes from the property's variant type and size.
                strSql &= "[" & theProperty.PropertyName & "] " & SwType.VariantToSql(theProperty.Type, theProperty.Size)
                ' Bool and Integer columns get DEFAULT 0. Strings and every other type get no
                ' default.
                Select Case theProperty.Type
                    Case SwVariantType.eVariantBool, _
                        SwVariantType.eVariantInteger
                        strSql &= " DEFAULT 0"
                    Case SwVariantType.eVariantString
                End Select
                boolFirstField = True
            End If
        Next
        strSql &= ")"
        Return strSql
    End Function

    ''' <summary>
    ''' Missing attributes take the defaults shown. If a properties element fails to parse, Nothing
    ''' is returned with strError set. On success strError is overwritten with an empty string.
    ''' </summary>
    Shared Function ParseXml(ByVal xmlClass As System.Xml.XmlElement, ByRef strError As String) As VeltaLiaPzQLibClass
        Dim theClass As New VeltaLiaPzQLibClass

        theClass.ClassName = SwXml.GetAttributeValue(xmlClass, "name", "unnamed_class")
        theClass.Version = SwXml.GetAttributeValue(xmlClass, "version", "1.0")
        ' Only the parent's name is stored here; no InheritsClass object is linked by this method.
        theClass.InheritsClassName = SwXml.GetAttributeValue(xmlClass, "inherits", "")
        ' Only element children are visited; comments and other node types are skipped. Names
        ' match case-insensitively and unknown elements are ignored. A later properties element
        ' replaces an earlier one.
        For Each xmlChildNode As System.Xml.XmlElement In xmlClass.SelectNodes("*")
            Select Case LCase(xmlChildNode.Name)
                Case "properties" ' a list of properties
                    Dim propertiesClass As VeltaLiaPzQLibPropertyList
                    propertiesClass = VeltaLiaPzQLibPropertyList.ParseXml(xmlChildNode, strError)
                    If strError <> "" Then
                        theClass = Nothing
                        Return Nothing
                    End If
                    If propertiesClass IsNot Nothing Then
                        Dim containerProperty As VeltaLiaPzQLibProperty
                        ' The loop goes over an array snapshot because contained properties are
                        ' appended to the same list inside it. Appended properties are not
                        ' revisited, so only one level is flattened. For example, P containing Q
                        ' and R gives [P, Q, R].
                        For Each containerProperty In propertiesClass.ToArray()
                            containerProperty.ParentClass = theClass
                            If containerProperty.ContainedProperties IsNot Nothing Then
                                Dim containedProperty As VeltaLiaPzQLibProperty
                                For Each containedProperty In containerProperty.ContainedProperties
                                    propertiesClass.Add(containedProperty)
                                    containedProperty.ParentClass = theClass
                                Next
                            End If
                        Next
                    End If
                    ' Assigned even when the parse returned Nothing. Properties then becomes
                    ' Nothing, and SqlCreateTable returns an empty string.
                    theClass.Properties = propertiesClass

                Case Else
            End Select
        Next

        strError = ""
        Return theClass
    End Function


End Class
