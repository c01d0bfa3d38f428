Imports System.IO
Imports System.IO.Packaging
Imports System.Xml.Linq
Imports Aldenor.IO

''' <summary>
''' Wraps one open drawing package together with its detected version and schema. Dispose saves a
''' writable file before closing it.
''' </summary>
Public Class SwFlexVisioFile
    Implements IDisposable
    Implements ISwFlexVisioRecalculate

#Region "   ENUMS"

#End Region

#Region "   CONSTANTS"

#End Region

#Region "Members"

    Private Property PackageStream As System.IO.FileStream
    Public ReadOnly Property IsReadOnly As Boolean
    Public ReadOnly Property Path As String
    Public Property FilePackage As Package
    Public Property Document As SwFlexVisioDocument
    Public Property Version As SwFlexVisioFileVersion
    Public Property Schema As ISwFlexVisioSchema

#End Region

#Region "Initialize"

    ''' <summary>
    ''' Private so that instances are created only through the shared Open methods, which run
    ''' Initialize.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Specific Initialization routine for opening a file for reading.  This file will use a ReadOnly file access mode and is typically
    ''' used for pulling values and information out of the Visio file.  Any changes made to this file will never be saved back to disk.
    ''' In addition this file access is designed to be used in a ReadShare mode allowing multiple readers on a file at the same time. 
    ''' </summary>
    Public Shared Function OpenForReading(ByVal strFileFullPath As String, ByRef strError As String) As SwFlexVisioFile
        Dim visioFile As New SwFlexVisioFile
        ' FileShare.ReadWrite lets other handles read or write the file while this reader holds
        ' it.
        visioFile.Initialize(strFileFullPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, strError)
        ' Initialize assigns strError only on failure, so the caller must pass an empty string; a
        ' non-empty value yields Nothing even if the open succeeded.
        If Not (strError = String.Empty) Then Return Nothing

        Return visioFile

    End Function

    ''' <summary>
    ''' Specific Initialization routine for opening a file that will be based on a master file.  This file is initialized by copying
    ''' an existing file, then setting the attributes and initializing with an exclusive fileaccess.  Any changes will be saved back
    ''' to the file at the specified path.  As there is a real potential for multiple copies of the base path to exist for the destination
    ''' file, any open write operation should always enforce an exclusive lock
    ''' </summary>
    Public Shared Function OpenFromBase(ByVal strFileFullPath As String, ByVal strFileBaseFullPath As String, ByRef strError As String) As SwFlexVisioFile
        ' Overwrites any existing file at the destination. FileCopy reports failure as a non-empty
        ' message instead of throwing.
        strError = SwFile.FileCopy(strFileBaseFullPath, strFileFullPath, True)
        If Not (strError = String.Empty) Then Return Nothing

        ' Clears the read-only attribute so the copy can be opened for ReadWrite even if it came
        ' from a read-only base.
        SwFile.FileSetReadOnly(strFileFullPath, False)

        Dim visioFile As New SwFlexVisioFile
        ' FileShare.None keeps every other handle off this copy until Close.
        visioFile.Initialize(strFileFullPath, FileMode.Open, FileAccess.ReadWrite, FileShare.None, strError)
        If Not (strError = String.Empty) Then Return Nothing

        Return visioFile

    End Function

    ''' <summary>
    ''' Specific Initialization routine for opening a file for writing.  This file will be opened with ReadWrite FileAccess and will be initialized with an exclusive lock.
    ''' This will also allow for changes to be made to the document and saved back to disk automatically.
    ''' </summary>
    Public Shared Function OpenForWriting(ByVal strFileFullPath As String, ByRef strError As String) As SwFlexVisioFile

        Dim visioFile As New SwFlexVisioFile
        visioFile.Initialize(strFileFullPath, FileMode.Open, FileAccess.ReadWrite, FileShare.None, strError)
        If Not (strError = String.Empty) Then Return Nothing

        Return visioFile

    End Function

    Private Sub Initialize(ByVal strFileFullPath As String, ByVal openMode As FileMode, ByVal accessMode As FileAccess, ByVal shareMode As FileShare, ByRef strError As String)
        Debug.WriteLine(String.Format("BEGIN INITIALIZE: {0}", strFileFullPath))
        Try
            ' Save skips writing whenever this flag is set.
            _IsReadOnly = (accessMode = FileAccess.Read)
            _Path = strFileFullPath
            ' A FileStream opened for write access cannot be created on a file marked read-only.
            If Not (IsReadOnly) Then SwFile.FileSetReadOnly(strFileFullPath, False)

            ' The stream is kept so Close can release it after the package.
            PackageStream = New FileStream(strFileFullPath, openMode, accessMode, shareMode)

            FilePackage = Package.Open(PackageStream, openMode, accessMode)

            'Lets see what the file version is...
            If (SwFlexVisio.GetPackagePart(FilePackage, New SwFlexVisioSchema2013().VisioRelationshipDocument) IsNot Nothing) Then
                ' The 2013 relationship is tested first, so a package carrying both is treated as
                ' 2013.
                Version = SwFlexVisioFileVersion.Version2013
                Schema = New SwFlexVisioSchema2013
            ElseIf (SwFlexVisio.GetPackagePart(FilePackage, New SwFlexVisioSchema2016().VisioRelationshipDocument) IsNot Nothing) Then
                Version = SwFlexVisioFileVersion.Version2016
                Schema = New SwFlexVisioSchema2016
            Else
                ' Schema and Document stay Nothing here; the caller sees only strError.
                Version = SwFlexVisioFileVersion.Unknown
                strError = "Unknown Visio file version"
                ReleasePackage()
                Return
            End If

            Dim documentPart As PackagePart = SwFlexVisio.GetPackagePart(FilePackage, Schema.VisioRelationshipDocument)
            Document = New SwFlexVisioDocument(Me, documentPart)
        Catch ex As Exception
            ' Any failure while opening or detecting becomes the error message, and the method
            ' returns early.
            strError = ex.Message()
            ReleasePackage()
            Return
        End Try
        ' Logged only when initialization completes.
        Debug.WriteLine(String.Format("END INITIALIZE: {0}", strFileFullPath))
    End Sub

    Private Sub ReleasePackage()
        ' Only the stream is closed: closing a writable package would write it back to the file.
        If (PackageStream IsNot Nothing) Then PackageStream.Close()
    End Sub

    Public Sub Save()
        If Not (IsReadOnly) Then
            Document.Save()
        End If
    End Sub

    Public Sub Close()
        Debug.WriteLine(String.Format("CLOSE: {0}", Path))
        ' The package is closed before its stream, so pending part writes reach the stream while
        ' it is still open.
        FilePackage.Close()
        PackageStream.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing always saves a writable file, even if the caller never called Save.
        Me.Save()
        Me.Close()
    End Sub

#End Region

#Region "Reader"

    ''' <summary>
    ''' Adds a RecalcDocument custom property using the lowest free pid from 2 upward. Nothing is
    ''' added when the property already exists, which the check reports as -1.
    ''' </summary>
    Public Sub MarkForRecalculation() Implements ISwFlexVisioRecalculate.MarkForRecalculation
        Dim customPropsPart As PackagePart = SwFlexVisio.GetPackagePart(FilePackage, Schema.VisioRelationshipCustomProperties)
        Dim customPropsXDoc As XDocument = SwFlexVisio.GetXMLFromPart(customPropsPart)

        Dim intRecalculateProperty As Integer = CheckForRecalculateOnOpen(customPropsXDoc)
        If (intRecalculateProperty > 1) Then
            ' Relies on the first element being the properties root and on that root declaring the
            ' "vt" prefix.
            Dim rootElement As XElement = customPropsXDoc.Elements.ElementAt(0)
            Dim vtNamespace As XNamespace = rootElement.GetNamespaceOfPrefix("vt")
            Dim defaultNamespace As XNamespace = rootElement.GetDefaultNamespace()
            rootElement.Add(New XElement(defaultNamespace + "property", New XAttribute("pid", intRecalculateProperty.ToString()) _
                                ,
                                    New XAttribute("name", "RecalcDocument"),
                                New XAttribute("fmtid", "{D5CDD505-2E9C-101B-9397-08002B2CF9AE}"),
                                    New XElement(vtNamespace + "bool", "true")))
            ' Without writing back, the new property would exist only in memory.
            SwFlexVisio.SaveXDocumentToPart(customPropsPart, customPropsXDoc)
        End If
    End Sub

    Public Function IsMarkedForRecalculation() As Boolean Implements ISwFlexVisioRecalculate.IsMarkedForRecalculation
        Dim customPropsPart As PackagePart = SwFlexVisio.GetPackagePart(FilePackage, Schema.VisioRelationshipCustomProperties)
        Dim customPropsXDoc As XDocument = SwFlexVisio.GetXMLFromPart(customPropsPart)
        ' -1 is returned only when RecalcDocument is already present.
        Return (CheckForRecalculateOnOpen(customPropsXDoc) = -1)
    End Function

    ''' <summary>
    ''' Check the custom properties to see if this document is already setup to ask the user about recalculating 
    ''' </summary>
    Private Function CheckForRecalculateOnOpen(ByVal customPropsXDoc As XDocument) As Integer
        ' -1 means RecalcDocument already exists; any other result is a free pid of at least 2.
        Dim intNextPropertyId As Integer = -1
        Dim xProperties As IEnumerable(Of XElement) = SwFlexVisio.GetXElementsByName(customPropsXDoc, "property")
        Dim xRecalcDocument As XElement = SwFlexVisio.GetXElementByAttribute(xProperties, "name", "RecalcDocument")

        If (IsNothing(xRecalcDocument) = False) Then Return intNextPropertyId

        ' Every property element must carry a pid attribute. Ids are compared as text, so "02"
        ' does not count as 2.
        Dim idValues() As String = (From prop As XElement In xProperties
                                    Where prop.Name.LocalName = "property"
                                    Select prop.Attribute("pid").Value).ToArray
        ' Example: with pids 2, 3 and 5 taken, the search returns 4.
        Dim check As Integer = 2
        While intNextPropertyId = -1
            If (idValues.Contains(check.ToString)) Then
                check += 1
            Else
                intNextPropertyId = check
            End If
        End While
        Return intNextPropertyId

    End Function

#End Region

#Region "Writer"

#End Region

End Class
