' A list of library classes that supports finding a class by name, parsing the class elements of
' an XML parent, and writing one index row per class through an OleDb command. Saving gives each
' class a new sequential ClassID and stores it back on the class object.
Imports System
Imports System.Data.OleDb
Imports Aldenor.Data.SwOleDb
Imports Aldenor.Types

Public Class VeltaLiaPzQLibClassList
    Inherits Generic.List(Of VeltaLiaPzQLibClass)

    ''' <summary>
    ''' Returns the first class whose name equals the argument, or Nothing if none does.
    ''' </summary>
    Public Function FindByClassName(ByVal strClassName As String) As VeltaLiaPzQLibClass
        For Each theClass As VeltaLiaPzQLibClass In Me
            If theClass.ClassName = strClassName Then Return theClass
        Next
        Return Nothing
    End Function

    ' Shared static method used to parse an XML package into a list of user-defined classes

    Shared Function ParseXml(ByVal xmlParent As System.Xml.XmlElement, ByRef strError As String) As VeltaLiaPzQLibClassList
        Dim listClasses As New VeltaLiaPzQLibClassList
        ' Only element children are visited; comments and other node types are skipped. Only
        ' class elements are read.
        For Each xmlChildNode As System.Xml.XmlElement In xmlParent.SelectNodes("*")
            Select Case LCase(xmlChildNode.Name)
                Case "class"
                    Dim theClass As VeltaLiaPzQLibClass
                    ' One failing class discards the whole list, and strError keeps its message.
                    ' Duplicate class names are not checked.
                    theClass = VeltaLiaPzQLibClass.ParseXml(xmlChildNode, strError)
                    If strError <> "" Then
                        listClasses = Nothing
                        Return Nothing
                    End If
                    listClasses.Add(theClass)

                Case Else
            End Select
        Next
        Return listClasses
    End Function

    ''' <summary>
    ''' When creating the tables, IDs start at 1. Otherwise they continue after the current
    ''' Max(ClassID), so with a maximum of 7, three classes get 8, 9 and 10. The property index
    ''' table is only created here, never filled. The method returns at the first failed statement,
    ''' and rows already inserted are left in place.
    ''' </summary>
    Public Function SaveToDatabase( _
        ByVal cmd As System.Data.OleDb.OleDbCommand, _
        ByVal strClassIndexTableName As String, _
        ByVal strPropertyIndexTableName As String, _
        ByVal boolCreateTables As Boolean _
        ) As String
        Dim strError As String = String.Empty

        Dim strSql As String
        Dim intNewClassID As Integer
        If boolCreateTables Then
            strSql = "CREATE TABLE [" & strClassIndexTableName & "] (ClassID INTEGER, ClassName VARCHAR(100))"
            ExecuteNonQuery(cmd, strSql, strError)
            If strError <> "" Then
                Return strError
            End If
            intNewClassID = 0
            strSql = "CREATE TABLE [" & strPropertyIndexTableName & "] (PropertyID INTEGER, ClassID INTEGER, PropertyName VARCHAR(32), [Position] INTEGER)"
            ExecuteNonQuery(cmd, strSql, strError)
            If strError <> "" Then
                Return strError
            End If
        Else
            strSql = "SELECT Max(ClassID) FROM [" & strClassIndexTableName & "]"
            intNewClassID = CInt(ExecuteScalar(cmd, strSql, strError))
            If strError <> "" Then
                Return strError
            End If
        End If

        For Each theClass As VeltaLiaPzQLibClass In Me
            intNewClassID += 1
            theClass.ClassID = intNewClassID
            ' The class name is quoted through SwString.StrSql, and the ID goes in as plain number
            ' text.
            strSql = "INSERT INTO [" & strClassIndexTableName & "] (ClassID, ClassName) VALUES (" & theClass.ClassID.ToString & ", " & SwString.StrSql(theClass.ClassName) & ")"
            ExecuteNonQuery(cmd, strSql, strError)
            If strError <> "" Then
                Return strError
            End If
        Next
        Return String.Empty
    End Function

End Class
