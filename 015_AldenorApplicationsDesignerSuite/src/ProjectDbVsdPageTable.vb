' Specialises the page table with the owning project record and the database file name, and adds a
' listing of all loaded pages sorted by page number. Every constructor ends up in the base
' constructor that takes a connection, and ProjectDbFileName records which database file was used.
Imports System.Collections
Imports sw = Aldenor

Public Class ProjectDbVsdPageTable
    Inherits ProjectDbVsdPageTableGeneratedBase

    Private mvarProjectDb As ProjectDb
    Public Property ProjectDb() As ProjectDb
        Get
            Return mvarProjectDb
        End Get
        Set(ByVal Value As ProjectDb)
            mvarProjectDb = Value
        End Set
    End Property

    Private mvarProjectDbFileName As String
    Public Property ProjectDbFileName() As String
        Get
            Return mvarProjectDbFileName
        End Get
        Set(ByVal Value As String)
            mvarProjectDbFileName = Value
        End Set
    End Property

    Private mvarProjectRootPath As String

    Public Sub New(ByVal dsGlobals As DsGlobals)
        ' Opens the project's database by its full path through the string constructor.
        MyClass.New(dsGlobals.Project.ProjectDbFullPath())
    End Sub

    Public Sub New(ByVal swProjectDbConnection As sw.Data.SwDbConnection)
        MyBase.New(swProjectDbConnection)
        ProjectDbFileName = swProjectDbConnection.FileName
    End Sub

    Public Sub New(ByVal strProjectDbFileName As String)
        MyBase.New(strProjectDbFileName)
        ProjectDbFileName = strProjectDbFileName
    End Sub

    Public Function GetPageListByPageNumber() As ArrayList
        ' Reads LookupTable, so LoadFromDatabase must have succeeded first; it builds fresh page
        ' objects from the rows, separate from those cached by GetCollection.
        Dim alPages As New ArrayList
        For Each dr As DataRow In LookupTable.DataTable.Rows
            Dim objItem As ProjectDbVsdPage = ProjectDbVsdPage.LoadFromDatabase(dr)
            alPages.Add(objItem)
        Next
        alPages.Sort(New ProjectDbVsdFilePageNumberComparer)
        Return alPages
    End Function
End Class
