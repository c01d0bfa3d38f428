' Builds an in-memory catalog of Prometheus systems from a folder tree on disk, and maps a
' Prometheus file back to its catalog entry. LoadCatalog passes each subfolder of the system path
' to the recursive LoadCatalogFolder. That method turns a folder holding "System Data.xls" into a
' system item and any other folder into a menu group whose subfolders become its children. Each
' system item goes both into the tree (RootItems and ChildItems) and into ItemDictionary under its
' system ID, and FindPrometheusSystem looks items up only through that dictionary. Errors come
' back as text, and an empty string means success.
Option Strict On
Option Explicit On

Namespace Prometheus
Public Class VeltaLiaPrometheusSystemCatalog
    Public RootItems As New VeltaLiaPrometheusSystemCatalogItemList( )
    Public ItemDictionary As New VeltaLiaPrometheusSystemCatalogItemDictionary( )

    ''' <summary>
    ''' Loading stops at the first error, leaving the items added so far in place. RootItems and
    ''' ItemDictionary are added to and never reset, so a second call on the same instance would
    ''' meet its own earlier IDs as duplicates.
    ''' </summary>
    Public Function LoadCatalog( ByVal strSystemPath As String ) As String
        Dim strError As String = String.Empty
        If Not Aldenor.IO.SwDirectory.DirectoryExists( strSystemPath ) Then
            Return "Unable to find Prometheus System Path '" & strSystemPath & "'"
        End If
        Dim astrRootChildren As String( ) = Aldenor.IO.SwDirectory.DirectoryGetDirectories( strSystemPath )
        If astrRootChildren Is Nothing Then
            Return String.Empty
        End If
        For Each strFolder As String In astrRootChildren
            strError = LoadCatalogFolder( strFolder, Me.RootItems )
            If strError <> String.Empty Then
                Return strError
            End If
        Next
        Return String.Empty
    End Function
    Private Function LoadCatalogFolder( ByVal strFolderFullPath As String, ByVal listParent As VeltaLiaPrometheusSystemCatalogItemList ) As String
        Dim strError As String = String.Empty
        Dim strFolderName As String = Aldenor.IO.SwFile.FileSpecFileName( strFolderFullPath )
        ' A folder that holds the data file is a system leaf, and its subfolders are never
        ' scanned.
        If Aldenor.IO.SwFile.FileExists( strFolderFullPath & "\System Data.xls" ) Then
            Dim oSystem As New VeltaLiaPrometheusSystemCatalogItem( )
            oSystem.FullPath = strFolderFullPath
            oSystem.IsSystem = True
            oSystem.MenuText = strFolderName
            Dim strSystemIniFile As String = strFolderFullPath & "\System Data.ini"
            If Aldenor.IO.SwFile.FileExists( strSystemIniFile ) Then
                Dim oIni As New Aldenor.IO.SwIniFile( strSystemIniFile )
                oSystem.SystemID = oIni.ReadEntry( "System", "SystemID", "", False )
            End If
            ' With no ini file, or no SystemID entry in it, the folder name becomes the ID. The
            ' dictionary uses the default ordinal comparer, so "Pump" and "pump" count as
            ' different IDs.
            If oSystem.SystemID = String.Empty Then
                oSystem.SystemID = strFolderName
            End If
            ' A duplicate ID anywhere in the tree fails the whole load, and the message names both
            ' folders.
            If Me.ItemDictionary.ContainsKey( oSystem.SystemID ) Then
                Dim oOtherSystem As VeltaLiaPrometheusSystemCatalogItem = Me.ItemDictionary.Item( oSystem.SystemID )
                Return "The System ID '" & oSystem.SystemID & "' is used in multiple Prometheus systems (" & "'" & oOtherSystem.FullPath & "' and '" & oSystem.FullPath & "')"
            Else
                listParent.Add( oSystem )
                Me.ItemDictionary.Add( oSystem.SystemID, oSystem )
                Return String.Empty
            End If
        End If
        Dim oFolder As New VeltaLiaPrometheusSystemCatalogItem( )
        oFolder.IsSystem = False
        oFolder.MenuText = strFolderName
        ' The group is added before its children are read, so a failure deeper down still leaves
        ' the group in the tree.
        listParent.Add( oFolder )
        Dim astrChildren As String( ) = Aldenor.IO.SwDirectory.DirectoryGetDirectories( strFolderFullPath )
        If astrChildren Is Nothing OrElse astrChildren.Length = 0 Then
            ' A group with no subfolders stays in the menu but is disabled.
            oFolder.Enabled = False
            Return String.Empty
        End If
        For Each strFolder As String In astrChildren
            strError = LoadCatalogFolder( strFolder, oFolder.ChildItems )
            If strError <> String.Empty Then
                Return strError
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns Nothing without setting strError when the node has no Prometheus file.
    ''' </summary>
    Public Function FindPrometheusSystem( ByVal qtSystemContainer As Node.Engineering.VeltaLiaSystemNode, ByRef strError As String ) As VeltaLiaPrometheusSystemCatalogItem
        Dim qtFile As Node.Files.VeltaLiaFileNode = qtSystemContainer.GetPrometheusFile( )
        If qtFile Is Nothing Then
            Return Nothing
        End If
        Return Me.FindPrometheusSystem( qtFile, strError )
    End Function
    Public Function FindPrometheusSystem( ByVal qtFile As Node.Files.VeltaLiaFileNode, ByRef strError As String ) As VeltaLiaPrometheusSystemCatalogItem
        ' An empty ID replaces any error text GetSystemIDFromXmlFile set with a generic message.
        Dim strSystemID As String = VeltaLiaFormPrometheus.GetSystemIDFromXmlFile( qtFile.FileFullPath, strError )
        If strSystemID = String.Empty Then
            strError = "Unable to determine the System Type for this Prometheus System.  The file may not be valid."
            Return Nothing
        End If
        If Not Me.ItemDictionary.ContainsKey( strSystemID ) Then
            strError = "Unable to find Prometheus System with ID '" & strSystemID & "'"
            Return Nothing
        End If
        Return Me.ItemDictionary.Item( strSystemID )
    End Function
End Class
Public Class VeltaLiaPrometheusSystemCatalogItemDictionary
    Inherits System.Collections.Generic.Dictionary(Of String, VeltaLiaPrometheusSystemCatalogItem)
End Class
Public Class VeltaLiaPrometheusSystemCatalogItemList
    Inherits System.Collections.Generic.List(Of VeltaLiaPrometheusSystemCatalogItem)
End Class

Public Class VeltaLiaPrometheusSystemCatalogItem
    Public IsSystem As Boolean = False
    Public Enabled As Boolean = True
    Public FullPath As String = String.Empty
    Public SystemID As String = String.Empty
    Public MenuText As String = String.Empty
    Public ChildItems As New VeltaLiaPrometheusSystemCatalogItemList( )
End Class
End Namespace
