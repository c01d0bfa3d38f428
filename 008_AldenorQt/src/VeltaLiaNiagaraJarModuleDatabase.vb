' Reads Niagara class and device information from an .mdb database file through SwDbConnection.
' The Classes and Devices tables are each read whole on first use and cached as lookup tables that
' are searched by ClassFullName. Assigning DatabaseFileName opens a new connection and drops both
' caches so they reload from the new file. Lookups return a class's icon short name, or a
' DeviceTableEntry that exposes a device row's columns as typed properties.
Option Strict On
Option Explicit On

Imports System.Data.OleDb

Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.HTML
Imports Aldenor.Strings
Imports Aldenor.Types
Imports Aldenor.Data.SwDataRow

Public Class VeltaLiaNiagaraJarModuleDatabase

    'Connection to the database
    Private mvarDatabaseFileName As String
    Private mvarDatabaseConnection As SwDbConnection

    Private mvarClassesLookupTable As SwLookupTable
    Private mvarDevicesLookupTable As SwLookupTable
    Private mvarDevicesLoadError As String = String.Empty

    ''' <summary>
    ''' An empty name, including the default, selects the database under the application folder's
    ''' Resources\Databases path.
    ''' </summary>
    Public Sub New(Optional ByVal strNiagaraJarModuleDatabaseFileName As String = "")
        If (strNiagaraJarModuleDatabaseFileName = String.Empty) Then
            strNiagaraJarModuleDatabaseFileName = DefaultDatabaseFileNameFullPath()
        End If
        Me.DatabaseFileName = strNiagaraJarModuleDatabaseFileName
    End Sub

    Public Shared Function DefaultDatabaseFileNameFullPath() As String
        ' Relies on ApplicationPathWithTrailingSlash ending in a separator, so the relative part
        ' is simply appended.
        Return Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Resources\Databases\Niagara Jar Module Database.mdb"
    End Function

    Public Property DatabaseFileName() As String
        Get
            Return Me.mvarDatabaseFileName
        End Get
        Set(ByVal value As String)
            ' Setting the file name always opens a new connection and clears the cached lookup
            ' tables so they are rebuilt from the new file.
            Me.mvarDatabaseFileName = value
            Me.DatabaseConnection = New SwDbConnection(value)
            Me.mvarClassesLookupTable = Nothing
            Me.mvarDevicesLookupTable = Nothing
        End Set
    End Property

    Public Property DatabaseConnection() As SwDbConnection
        Get
            Return Me.mvarDatabaseConnection
        End Get
        Set(ByVal value As SwDbConnection)
            Me.mvarDatabaseConnection = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the Classes table on first access. If the read fails, the field stays Nothing, the
    ''' error is discarded, and the next access tries the query again.
    ''' </summary>
    Public Property ClassesLookupTable() As SwLookupTable
        Get
            If (Me.mvarClassesLookupTable Is Nothing) Then
                Dim strError As String = String.Empty
                Dim dt As DataTable = Me.GetClassesDataTable(strError)
                If Not (dt Is Nothing) Then
                    Me.mvarClassesLookupTable = New SwLookupTable(dt)
                End If
            End If
            Return Me.mvarClassesLookupTable
        End Get
        Set(ByVal value As SwLookupTable)
            Me.mvarClassesLookupTable = value
        End Set
    End Property

    Public Function GetClassesDataTable(ByRef strError As String) As DataTable
        Return Me.DatabaseConnection.ExecuteDataTable("SELECT * FROM Classes", "Classes", strError)
    End Function

    ''' <summary>
    ''' Returns an empty string when the classes table cannot be read, when no row has this
    ''' ClassFullName, or when the row's IconShortName is empty; strError is passed only to FindRow.
    ''' </summary>
    Public Function FindIconShortNameByNiagaraClassName(ByVal strNiagaraClassFullName As String, Optional ByRef strError As String = "") As String
        Dim lkClasses As SwLookupTable = Me.ClassesLookupTable
        If Not (lkClasses Is Nothing) Then
            Dim dr As DataRow = lkClasses.FindRow("ClassFullName", strNiagaraClassFullName, strError)
            If Not (dr Is Nothing) Then
                Return SwDataRow.GetStringValue(dr, "IconShortName", "")
            End If
        End If
        Return String.Empty
    End Function

    Public Property DevicesLookupTable() As SwLookupTable
        Get
            If (Me.mvarDevicesLookupTable Is Nothing) Then
                Dim strError As String = String.Empty
                Dim dt As DataTable = Me.GetDevicesDataTable(strError)
                ' The message from each attempt overwrites the previous one, so
                ' FindDeviceByNiagaraClassName can report why no table is available.
                Me.mvarDevicesLoadError = strError
                If Not (dt Is Nothing) Then
                    Me.mvarDevicesLookupTable = New SwLookupTable(dt)
                End If
            End If
            Return Me.mvarDevicesLookupTable
        End Get
        Set(ByVal value As SwLookupTable)
            Me.mvarDevicesLookupTable = value
        End Set
    End Property

    Public Function GetDevicesDataTable(ByRef strError As String) As DataTable
        Return Me.DatabaseConnection.ExecuteDataTable("SELECT * FROM Devices", "Devices", strError)
    End Function

    ''' <summary>
    ''' Returns Nothing both when the device table cannot be read, with strError set to the stored
    ''' load error, and when no row matches, with strError left to FindRow.
    ''' </summary>
    Public Function FindDeviceByNiagaraClassName(ByVal strNiagaraClassFullName As String, Optional ByRef strError As String = "") As DeviceTableEntry
        Dim lkDevices As SwLookupTable = Me.DevicesLookupTable
        If Not (lkDevices Is Nothing) Then
            Dim dr As DataRow = lkDevices.FindRow("ClassFullName", strNiagaraClassFullName, strError)
            If (dr Is Nothing) Then
                Return Nothing
            Else
                Return New DeviceTableEntry(dr)
            End If
        Else
            strError = Me.mvarDevicesLoadError
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Wraps one Devices row; each property reads its column on every access, and the string
    ''' columns default to empty.
    ''' </summary>
    Public Class DeviceTableEntry
        ''' <summary>
        ''' Public and writable, so the properties below read whatever row is currently assigned.
        ''' </summary>
        Public DataRow As DataRow

        Public Sub New(ByVal drDevice As DataRow)
            Me.DataRow = drDevice
        End Sub


        Public ReadOnly Property ClassFullName() As String
            Get
                Return SwDataRow.GetStringValue(Me.DataRow, "ClassFullName", "")
            End Get
        End Property

        Public ReadOnly Property DisplayName() As String
            Get
                Return SwDataRow.GetStringValue(Me.DataRow, "DisplayName", "")
            End Get
        End Property

        Public ReadOnly Property VeltaLiaDeviceClassName() As String
            Get
                Return SwDataRow.GetStringValue(Me.DataRow, "VeltaLiaDeviceClassName", "")
            End Get
        End Property

        Public ReadOnly Property VeltaLiaStencilClassName() As String
            Get
                Return SwDataRow.GetStringValue(Me.DataRow, "VeltaLiaStencilClassName", "")
            End Get
        End Property

        Public ReadOnly Property IsService() As Boolean
            Get
                Return SwDataRow.GetBooleanValue(Me.DataRow, "IsService")
            End Get
        End Property

        Public ReadOnly Property IsDevice() As Boolean
            Get
                Return SwDataRow.GetBooleanValue(Me.DataRow, "IsDevice")
            End Get
        End Property

        Public ReadOnly Property IsBus() As Boolean
            Get
                Return SwDataRow.GetBooleanValue(Me.DataRow, "IsBus")
            End Get
        End Property

    End Class

End Class
