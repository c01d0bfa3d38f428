' Holds parsed class definitions in a one-based Visual Basic Collection keyed by class name, and
' writes them to a class index table. ParseXml builds the collection from the "class" children of
' an XML element, calling QLibClass.ParseXml for each and keying each entry by its ClassName.
' SaveToDatabase then numbers the classes in enumeration order and inserts one row per class. Add
' and Remove report failure through a returned message or Boolean rather than an exception, so
' callers must check what comes back.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.FileIO
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.Data
Imports Aldenor.Data.VariantHandling
Imports Microsoft.Office.Interop


Public Class QLibClassCollection
    Implements System.Collections.IEnumerable

    '*****************************************************************************************
    'local collection
    Private mcoll As New Collection

    '*****************************************************************************************
    'get count
    Public ReadOnly Property Count() As Integer
        Get
            Count = mcoll.Count
        End Get
    End Property

    '*****************************************************************************************
    'add key
    Public Function Add(ByVal objItem As QLibClass) As String
        '----------------------------------------------------------------------------------------------------
        'note:
        'you must set the objItem keys before this
        'Add is called, or you will not be able
        'to access it using its key
        '----------------------------------------------------------------------------------------------------
        Add = String.Empty

        ' A null item is rejected before it reaches the collection, and a message is returned
        ' instead of storing Nothing.
        If objItem Is Nothing Then
            Return "Item cannot be null"
        End If

        Try
            mcoll.Add(objItem)
        Catch ex As Exception
            ' Any exception from the collection comes back as its message; an empty return means
            ' the add succeeded.
            Add = ex.Message
        End Try
    End Function

    '*****************************************************************************************
    'add
    Public Function Add(ByVal objItem As QLibClass, ByVal strKey As String) As String
        Add = String.Empty

        If objItem Is Nothing Then
            Return "Item cannot be null"
        End If

        Try
            ' Throws when strKey is already in use, for example a second class with the same name,
            ' and that message is returned instead.
            mcoll.Add(objItem, strKey)
        Catch ex As Exception
            Add = ex.Message
        End Try
    End Function

    '*****************************************************************************************
    'remove item from collection
    Public Function Remove(ByVal objItem As QLibClass) As Boolean
        Dim intIndex As Integer

        ' Searches by reference identity, not by name. Only the first match is removed, and the
        ' method returns at once, so the shrinking count never affects the loop.
        For intIndex = 1 To mcoll.Count
            If CType(mcoll.Item(intIndex), QLibClass) Is objItem Then
                mcoll.Remove(intIndex)
                Return True
            End If
        Next
        Return False

    End Function

    '*****************************************************************************************
    'remove item from collection by key
    Public Function Remove(ByVal strKey As String) As Boolean
        Try
            ' A missing key makes Collection.Remove throw, which is mapped to False.
            mcoll.Remove(strKey)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    '*****************************************************************************************
    'name property
    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As QLibClass
        Get
            ' The index is one-based; 0, negative numbers and values past Count give Nothing
            ' instead of an exception.
            If intIndex <= 0 Or intIndex > mcoll.Count Then
                Return Nothing
            Else
                Return CType(mcoll.Item(intIndex), QLibClass)
            End If
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal strKey As String) As QLibClass
        Get
            Try
                ' An unknown key throws inside the collection and is reported as Nothing.
                Return CType(mcoll.Item(strKey), QLibClass)
            Catch ex As Exception
                Return Nothing
            End Try

        End Get
    End Property
    '*****************************************************************************************
    'new enumeration that uses
    'a private variable to hold
    'the original enumeration
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Hands out the inner collection's enumerator, so For Each over this object yields
        ' QLibClass items in insertion order.
        GetEnumerator = mcoll.GetEnumerator
    End Function

    '*****************************************************************************************
    'populate class collection from XML
    Public Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As QLibClassCollection
        Dim collClasses As New QLibClassCollection
        Dim objClass As QLibClass
        Dim xmlElement As System.Xml.XmlElement
        Dim strName As String

        ' Only child elements named class, in any letter case, are read; every other child is
        ' skipped.
        For Each xmlElement In GetChildElements(xmlParent)
            strName = LCase(xmlElement.Name)
            If strName = "class" Then
                objClass = QLibClass.ParseXml(xmlElement, strError)
                ' Stops at the first class that fails to parse. strError keeps the message, and no
                ' partial collection is returned.
                If strError <> "" Then GoTo ExitSub
                ' Keying by ClassName lets Item(strKey) find the class later. A repeated name ends
                ' the parse with the collection's error message.
                strError = collClasses.Add(objClass, objClass.ClassName)
                If strError <> "" Then GoTo ExitSub
            Else
            End If
        Next xmlElement

        Return collClasses

' Shared failure exit for both error checks above; the caller gets Nothing with strError set.
ExitSub:
        collClasses = Nothing
        Return Nothing
    End Function
    '**********************************************************************************
    'create class table
    Public Function SaveToDatabase(ByVal cmd As SwDbCommand, _
                                   ByVal strClassIndexTableName As String, _
                                   ByVal strPropertyIndexTableName As String, _
                                   ByVal boolCreateTables As Boolean) _
    As String
        Dim strError As String = String.Empty
        Dim strSql As String
        Dim objClass As QLibClass
        Dim intID As Integer

        ' With boolCreateTables, both index tables are created and numbering starts from zero.
        ' Otherwise numbering continues after the largest ClassID already stored.
        If boolCreateTables Then
            'create class index
            strSql = "CREATE TABLE [" & strClassIndexTableName & "] (ClassID INTEGER, ClassName VARCHAR(100))"
            cmd.ExecuteNonQuery(strSql, strError)
            If strError <> "" Then Return strError


            intID = 0
            ' The property index table is only created here; this method inserts no rows into it.
            strSql = "CREATE TABLE [" & strPropertyIndexTableName & "] (PropertyID INTEGER, ClassID INTEGER, PropertyName VARCHAR(32), [Position] INTEGER)"
            cmd.ExecuteNonQuery(strSql, strError)
            If strError <> "" Then Return strError
        Else
            'find last ID used
            strSql = "SELECT Max(ClassID) FROM [" & strClassIndexTableName & "]"
            ' The maximum ID seeds the counter: if the table already holds ClassID 7, the next
            ' classes get 8, 9 and so on.
            intID = CType(cmd.ExecuteScalar(strSql, strError), Integer)
            If strError <> "" Then Return strError
        End If

        'save class definitions to class index
        For Each objClass In Me

            ' IDs are assigned in enumeration order and written back to each class, so ClassID is
            ' already set on every class handled before a failure.
            intID += 1
            objClass.ClassID = intID
            ' Table names are wrapped in brackets, and the class name goes through SwString.StrSql
            ' before it is placed in the VALUES list.
            strSql = "INSERT INTO [" & strClassIndexTableName _
                   & "] (ClassID, ClassName) VALUES (" _
                   & objClass.ClassID.ToString _
                   & ", " & Aldenor.Types.SwString.StrSql(objClass.ClassName) & ")"

            cmd.ExecuteNonQuery(strSql, strError)
            ' Returns at the first failed insert; rows already inserted stay in the table.
            If strError <> "" Then Return strError

        Next

        'success
        Return String.Empty

    End Function

End Class
