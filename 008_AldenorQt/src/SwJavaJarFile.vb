Imports ICSharpCode.SharpZipLib.Zip
Imports Aldenor.Collections.Generic
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types

''' <summary>
''' Reads a Java module archive: its manifest and its icon images.
''' </summary>
Public Class SwJavaJarFile
    Implements IDisposable

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes a second Dispose call do nothing. The archive is released only on the
        ' disposing path.
        If Not Me.disposedValue Then
            If disposing Then
                Me.ZipFile.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    Public JarFileFullPath As String = String.Empty
    Public Manifest As New SwJavaJarFileManifest
    Private mvarZipFile As SwZipSharpFile


    ''' <summary>
    ''' The constructor does not open the archive. Each reading method opens it itself.
    ''' </summary>
    Public Sub New(ByVal strJarFileFullPath As String)
        Me.JarFileFullPath = strJarFileFullPath
        Me.ZipFile = New SwZipSharpFile(Me.JarFileFullPath)
    End Sub


    Public Property ZipFile() As SwZipSharpFile
        Get
            Return mvarZipFile
        End Get
        Set(ByVal value As SwZipSharpFile)
            mvarZipFile = value
        End Set
    End Property

    Public Function LoadManifest() As String
        'First Open the Zip File
        Dim strError As String = String.Empty
        strError = ZipFile.OpenZipFile()
        If strError <> String.Empty Then Return strError


        'Next extract the Manifest File and then read the contents
        Dim strManifestContents As String = ZipFile.GetArchiveFileAsString("META-INF/MANIFEST.MF", strError)
        If strError <> String.Empty Then Return strError

        strError = Manifest.ReadManifestFileContents(strManifestContents)
        If strError <> String.Empty Then Return strError

        'Return Success
        Return strError

    End Function

    ''' <summary>
    ''' Finds and Extracts all icon files and returns the extracted file names and an error message
    ''' </summary>
    ''' <param name="listFileNames"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' This loads all files containing the word "icon" or images and then extracts them to a root
    ''' so there are no clashes of the file names.  We will move the files later.  The folder must exist
    ''' before calling this procedure
    ''' </remarks>
    Public Function ExtractNiagaraIconFiles(ByVal strIconSaveAsPath As String, Optional ByRef listFileNames As List(Of String) = Nothing) As String
        ' When the caller passes no list, one is created here, so the names are still
        ' collected even though the caller cannot see them.
        If listFileNames Is Nothing Then listFileNames = New List(Of String)

        'Let's Open the Zip File
        Dim strError As String = String.Empty
        strError = ZipFile.OpenZipFile
        If strError <> String.Empty Then Return strError

        'Next find all icon files in the name 
        Dim listEntries As SwZipSharpEntryList = ZipFile.FindEntries("*icon*.gif", strError)
        If strError <> String.Empty Then Return strError
        Dim listEntries2 As SwZipSharpEntryList = ZipFile.FindEntries("*images*.gif", strError)
        If strError <> String.Empty Then Return strError
        listEntries.AddRange(listEntries2)

        'Now let's extract the files to the location (sort the zip entries maybe first? no)
        Dim strFullPathName As String
        Dim strFileName As String
        For Each ZipEntry As ZipEntry In listEntries
            'Get the Full Path Name
            strFileName = SwZipSharpFile.EntryNameGetFileName(ZipEntry.Name)
            strFullPathName = SwFile.FileSpecWithTrailingSlash(strIconSaveAsPath) & strFileName
            strError = ZipFile.ExtractArchiveFile(ZipEntry, strFullPathName)
            ' Stops at the first failure. Files already extracted stay on disk and stay in
            ' listFileNames.
            If strError <> String.Empty Then Return strError
            listFileNames.Add(strFileName)
        Next
        ZipFile.CloseZipFile()

        Return strError

    End Function

End Class

Public Class SwJavaJarFileManifest
    Public IsLoaded As Boolean
    Public Entries As New SwJarJarFileManifestEntryList

    Public NiagaraModuleRelease As String = String.Empty
    Public NiagaraModuleNamespace As String = String.Empty
    Public NiagaraModuleName As String = String.Empty
    Public NiagaraVisibleDirectories As New List(Of String)
    Public NiagaraModuleDependencies As New List(Of String)
    Public NiagaraModuleClass As String = String.Empty

    Public Function LoadManifestFile(ByVal strManifestFileName As String) As String
        'Load the File
        Dim strError As String = String.Empty
        Dim strData As String = SwFile.FileReadAll(strManifestFileName, strError)
        If strError <> String.Empty Then Return strError

        'Read the Contents
        strError = ReadManifestFileContents(strData)
        If strError <> String.Empty Then Return strError

        'Return Success
        IsLoaded = True
        Return strError

    End Function


    ''' <summary>
    ''' Main attributes run until the first blank line. After that, each blank-line-separated
    ''' section is one class entry. Lines are split on CRLF only, so a file with bare LF endings
    ''' reads as one line.
    ''' </summary>
    Public Function ReadManifestFileContents(ByVal strManifestFileContents As String) As String
        Dim bIndex As Integer = 0
        Dim strError As String = String.Empty

        'Split the String into lines
        Dim lines() As String = strManifestFileContents.Split(New String() {ControlChars.CrLf}, System.StringSplitOptions.None)
        Do While (bIndex < lines.Length) AndAlso (lines(bIndex).Trim <> String.Empty)
            'Get Entire Line Plus Any Extension Lines
            Dim strLine As String = lines(bIndex)
            bIndex += 1

            'Read Extensions
            Do While (bIndex < lines.Length) AndAlso (lines(bIndex).Trim <> String.Empty) AndAlso (lines(bIndex).StartsWith(" "))
                strLine += lines(bIndex).Trim()
                bIndex += 1
            Loop

            'Process the line
            Dim linePieces() As String = strLine.Split(New Char() {":"c}, 2)
            If linePieces.Length <> 2 Then System.Diagnostics.Debugger.Break()
            Dim strName As String = linePieces(0).Trim
            If strName = "Niagara-Module-Release" Then
                NiagaraModuleRelease = linePieces(1).Trim
            ElseIf strName = "Niagara-Module-Namespace" Then
                NiagaraModuleNamespace = linePieces(1).Trim
            ElseIf strName = "Niagara-Module-Name" Then
                NiagaraModuleName = linePieces(1).Trim
            ElseIf strName = "Niagara-Visible-Directories" Then
                ' For example, "a; b;;c" becomes a, b, c.
                NiagaraVisibleDirectories = ReadEntryLineList(linePieces(1))
            ElseIf strName = "Niagara-Module-Dependencies" Then
                NiagaraModuleDependencies = ReadEntryLineList(linePieces(1))
            ElseIf strName = "Niagara-Module-Class" Then
                NiagaraModuleClass = linePieces(1).Trim
            Else
                If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
            End If
        Loop

        'Loop through each entry and create a manifest entry
        Do While (bIndex < lines.Length)
            'Skip Empty Lines
            Do While (bIndex < lines.Length) AndAlso (lines(bIndex).Trim = String.Empty)
                bIndex += 1
            Loop
            Dim manifestFileEntry As New SwJarJarFileManifestEntry()

            'Get Entire Line Plus Any Extension Lines
            Do While (bIndex < lines.Length) AndAlso (lines(bIndex).Trim <> String.Empty)
                Dim strLine As String = lines(bIndex)
                bIndex += 1

                'Read Extensions
                Do While (bIndex < lines.Length) AndAlso (lines(bIndex).Trim <> String.Empty) AndAlso (lines(bIndex).StartsWith(" "))
                    strLine += lines(bIndex).Trim()
                    bIndex += 1
                Loop

                'Process Entries
                If (bIndex < lines.Length) Then
                    Dim linePieces() As String = strLine.Split(New Char() {":"c}, 2)
                    If linePieces.Length <> 2 Then System.Diagnostics.Debugger.Break()
                    Dim strName As String = linePieces(0).Trim
                    If strName = "Name" Then
                        manifestFileEntry.Name = linePieces(1).Trim
                    ElseIf strName = "Niagara-Icon" Then
                        manifestFileEntry.NiagaraIcon = linePieces(1).Trim
                    ElseIf strName = "Niagara-Node" Then
                        manifestFileEntry.NiagaraNode = SwBoolean.Parse(linePieces(1).Trim)
                    ElseIf strName = "Niagara-Display-Name" Then
                        manifestFileEntry.NiagaraDisplayName = linePieces(1).Trim
                    Else
                        If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                    End If
                End If
            Loop
            ' A section with no Name attribute is dropped.
            If manifestFileEntry.Name <> String.Empty Then Entries.Add(manifestFileEntry)
        Loop


        'Return Success
        IsLoaded = True
        Return strError
    End Function

    Private Function ReadEntryLineList(ByVal strList As String) As List(Of String)
        Dim listStrings As New List(Of String)
        ' Empty pieces are removed and each kept item is trimmed.
        For Each strItem As String In strList.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
            listStrings.Add(strItem.Trim)
        Next
        Return listStrings
    End Function

    ''' <summary>
    ''' The manifest must be loaded first. Each entry becomes one INSERT. The method stops at
    ''' the first failed insert, and rows already inserted are kept.
    ''' </summary>
    Public Function ExportClassesToDatabase(ByVal cmd As SwDbCommand, Optional ByRef intClassCount As Integer = 0) As String
        Dim strError As String = String.Empty
        If Not IsLoaded Then Return "The Manifest is not loaded"

        For Each mainfestEntry As SwJarJarFileManifestEntry In Entries
            Dim strSql As String = _
                "INSERT INTO Classes " & _
                    "(" & "ModuleName, ClassFullName, ClassShortName, IconFullName, IconShortName, IsNode, DisplayName" & ") " & _
                "VALUES (" & _
                    SwString.StrSqlParam(Me.NiagaraModuleName, False) & _
                    SwString.StrSqlParam(mainfestEntry.ClassFullName, False) & _
                    SwString.StrSqlParam(mainfestEntry.ClassShortName, False) & _
                    SwString.StrSqlParam(mainfestEntry.NiagaraIcon, False) & _
                    SwString.StrSqlParam(mainfestEntry.IconShortName, False) & _
                    SwString.StrSqlParam(mainfestEntry.NiagaraNode, False, True) & _
                    SwString.StrSqlParam(mainfestEntry.NiagaraDisplayName, True) & _
                ")"
            cmd.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
                strError = SwString.StrSqlErrorMsg("Unable to insert class into Niagara Jar Module Database: ", strError, strSql)
                Return strError
            End If
        Next

        'Return the number of classes added
        intClassCount = Me.Entries.Count

        'Return Success
        Return strError
    End Function

End Class
