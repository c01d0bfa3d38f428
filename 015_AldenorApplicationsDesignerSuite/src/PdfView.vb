' Locates PDF files by name under a set of configured root folders, searching each root
' depth-first through its subfolders. FindAllPdfs passes each row's name to FindPdfFile. For names
' that pass IsIxvotoPdfFileName, FindPdfFile first probes numbered variants from 40 down, then the
' bare base name, and finally the name as given. Every probe goes through FindPdfFileInLocalPaths,
' which tries the roots in LocalPaths order. The recursive walk lists subfolders through
' GetDirectories, whose per-instance cache keeps repeated probes from reading the same directories
' again. The first hit is returned, and an empty string means nothing matched.
Imports Aldenor.Types.Enumerated
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Data
Imports System.Collections.Generic
Imports System.Data

'
'CLASS: PdfView <br/>
'
Public Class PdfView

    Private mvarDsGlobals As DsGlobals
    Private mvarLocalPaths As ArrayList
    ''' <summary>
    ''' Caches subfolder listings, keyed by the exact folder path string passed to GetDirectories;
    ''' entries are never removed, so folders created after a path is first listed stay invisible to
    ''' this instance.
    ''' </summary>
    Private SubFolderLists As New Dictionary(Of String, String())

    ''' <summary>Constructor.</summary>
    Public Sub New( ByVal objDsGlobals As DsGlobals )
        Me.DsGlobals = objDsGlobals
        Dim iniFile = objDsGlobals.Application.IniFile

        Me.LocalPaths = New ArrayList
        Dim strPdfPath As String
        ' Reads LocalPath1 through LocalPath20 from the pdf section and skips blank entries, so
        ' gaps in the numbering are allowed; the list keeps numeric order, which is also the
        ' search order.
        For i As Integer = 1 To 20
            strPdfPath = iniFile.ReadEntry("pdf", "LocalPath" & i.ToString, "", False)
            If strPdfPath <> "" Then
                Me.LocalPaths.Add(SwFile.FileSpecWithTrailingSlash(strPdfPath))
            End If
        Next
    End Sub

    ''' <summary>Constructor.</summary>
    Public Sub New( ByVal strPdfLocalPaths() As String )
        ' Leaves DsGlobals unset and stores the paths as given, because
        ' FindPdfFileInLocalPathWithRecurse adds the trailing slash itself.
        Me.LocalPaths = New ArrayList
        For Each strPdfPath As String In strPdfLocalPaths
            Me.LocalPaths.Add(strPdfPath)
        Next
    End Sub

    Public Property DsGlobals() As DsGlobals
        Get
            Return mvarDsGlobals
        End Get
        Set( ByVal Value As DsGlobals)
            mvarDsGlobals = Value
        End Set
    End Property

    Public Property LocalPaths() As ArrayList
        Get
            Return mvarLocalPaths
        End Get
        Set( ByVal Value As ArrayList)
            mvarLocalPaths = Value
        End Set
    End Property

    Public Function GetDirectories( ByVal strFolderName As String ) As String()
        ' A folder is listed at most once per instance; a Nothing listing is cached too, and the
        ' caller handles it.
        If Not Me.SubFolderLists.ContainsKey(strFolderName) Then
            Dim strSubFolderNames() As String
            strSubFolderNames = SwDirectory.DirectoryGetDirectories( strFolderName )
            Me.SubFolderLists.Add( strFolderName, strSubFolderNames )
            Return strSubFolderNames
        End If
        Return Me.SubFolderLists.Item(strFolderName)

    End Function

    Public Function FindPdfFile( ByVal strPdfFileName As String ) As String
        Dim strPdfFullPath As String = String.Empty

        Dim strOriginalPdfFileName As String = strPdfFileName

        ' Some pdfs have a dash or underbar followed by a digit or two at the end of the file name.
        '	If the file name is F2XX-XXX.pdf, or F2XX-XXX-#.pdf, or F2XX-XXX_#.pdf, assume that the pdf file
        '	is the highest version up to 40.
        If Me.IsIxvotoPdfFileName(strPdfFileName) Then
            ' The test is on the lowercased name, so ".PDF" is dropped as well; this lets the
            ' trailing version be parsed, and every candidate built below adds ".pdf" back.
            If strPdfFileName.ToLower.EndsWith(".pdf") Then
                strPdfFileName = Left(strPdfFileName, strPdfFileName.Length - 4)
            End If
            ' "F-21-300" becomes "F21-300", so both spellings share one base name and one set of
            ' candidates.
            If Mid (strPdfFileName, 2, 1) = "-" then
                strPdfFileName =  "F" & Mid(strPdfFileName, 3)
            End If

            Dim strVersion As String
            Dim intVersion As Integer

            Dim strPdfFileNameNoVersion As String
            Dim intLastDashPos As Integer
            Dim intLastUnderbarPos As Integer
            ' The last dash wins over any underbar when a number follows it. "F2AB-CDE-3.pdf" gives
            ' base "F2AB-CDE", and "F2AB-CDE.pdf" keeps base "F2AB-CDE".
            intLastDashPos = InStrRev(strPdfFileName, "-")
            If intLastDashPos > 0 AndAlso IsNumeric(Mid(strPdfFileName, intLastDashPos + 1)) Then
                intVersion = SwInteger.Parse( Mid(strPdfFileName, intLastDashPos + 1), 0, "")
                strPdfFileNameNoVersion = Left( strPdfFileName, intLastDashPos - 1 )
            Else
                ' With no numeric dash suffix, the base is cut at the last underbar whatever
                ' follows it: "F21-300_7" gives base "F21-300", and "F21_AB" gives base "F21".
                intLastUnderbarPos = InStrRev(strPdfFileName, "_")
                If intLastUnderbarPos > 0 Then
                    intVersion = SwInteger.Parse( Mid(strPdfFileName, intLastUnderbarPos + 1), 0, "")
                    strPdfFileNameNoVersion = Left( strPdfFileName, intLastUnderbarPos - 1 )
                Else
                    strPdfFileNameNoVersion = strPdfFileName
                    intVersion = 0
                End If
            End If

            ' files with _ or - followed by 2 digits 
            ' discover the largest version number first, counting down from #40,
            '	searching for a file with each version number.

            ' Stop when the search gets down to #0.
            Dim i As Integer
            ' Candidates run from 40 down to 0, trying the underbar form and then the dash form
            ' before moving to the next lower number, so the highest number present in any root
            ' wins. For base "F21-300" the first probes are F21-300_40.pdf and F21-300-40.pdf.
            ' Each probe walks every root in full, which the GetDirectories cache keeps
            ' affordable.
            For i = 40 To 0 Step -1
                strVersion = strPdfFileNameNoVersion & "_" & i.ToString & ".pdf"
                strPdfFullPath = Me.FindPdfFileInLocalPaths(strVersion)
                If strPdfFullPath <> "" Then Return strPdfFullPath

                strVersion = strPdfFileNameNoVersion & "-" & i.ToString & ".pdf"
                strPdfFullPath = Me.FindPdfFileInLocalPaths(strVersion)
                If strPdfFullPath <> "" Then Return strPdfFullPath

                strVersion = strPdfFileNameNoVersion & "-" & i.ToString & ".pdf"
                strPdfFullPath = Me.FindPdfFileInLocalPaths(strVersion)
                If strPdfFullPath <> "" Then Return strPdfFullPath


            Next

            'a _ or - followed by 1 digit, or no version number,
            strVersion = strPdfFileNameNoVersion & ".pdf"
            ' This is reached only when no numbered variant exists, and it tries the unversioned
            ' base, for example F21-300.pdf.
            strPdfFullPath = Me.FindPdfFileInLocalPaths(strVersion)
            If strPdfFullPath <> "" Then Return strPdfFullPath


        End If

        ' Names that fail IsIxvotoPdfFileName come straight here, and qualifying names fall back
        ' to their exact original spelling, including the extension and any leading "F-".
        strPdfFullPath = Me.FindPdfFileInLocalPaths(strOriginalPdfFileName)
        If strPdfFullPath <> String.Empty Then Return strPdfFullPath


        ' not found
        Return String.Empty

    End Function

    Public Function FindPdfFileInLocalPaths( ByVal strPdfFileName As String) As String
        Dim strLocalPath As String
        Dim strPdfFullPath As String
        ' Roots are tried in LocalPaths order, and the first root holding a match wins even if a
        ' later root holds the same name.
        For Each strLocalPath In Me.LocalPaths
            strPdfFullPath = FindPdfFileInLocalPathWithRecurse( strLocalPath, strPdfFileName)
            If strPdfFullPath <> String.Empty Then
                Return strPdfFullPath
            End If
        Next
        Return String.Empty

    End Function

    Public Function FindPdfFileInLocalPathWithRecurse( ByVal strLocalPath As String, _
        ByVal strPdfFileName As String ) As String

        ' Normalizing the trailing slash lets the plain concatenation below form a valid path
        ' whether or not the root or subfolder entry already ends in one.
        strLocalPath = SwFile.FileSpecWithTrailingSlash( strLocalPath )
        Dim strPdfFullPath As String
        strPdfFullPath = strLocalPath & strPdfFileName
        If SwFile.FileExists(strLocalPath & strPdfFileName) Then
            Return strPdfFullPath
        End If

        If strLocalPath Is Nothing Then
            Diagnostics.Debugger.Break()
        End If

        Dim strSubFolderNames() As String
        ' The current folder is checked before any subfolder, so a shallower copy wins over a
        ' deeper one on the same branch; subfolders are then searched depth-first in listing
        ' order.
        strSubFolderNames = Me.GetDirectories(strLocalPath)
        If strSubFolderNames Is Nothing Then
            Return String.Empty
        End If
        Dim strSubFolderFullPath As String
        Dim strReturnPath As String
        For Each strSubFolderFullPath In strSubFolderNames
            strReturnPath = FindPdfFileInLocalPathWithRecurse( strSubFolderFullPath, _
                                        strPdfFileName )
            If strReturnPath <> String.Empty Then
                Return strReturnPath
            End If
        Next

        Return String.Empty

    End Function

    ''' <summary>
    ''' Index 2 in Char.IsDigit is zero-based, the third character, while Mid is one-based. A name
    ''' too short for the character tested does not qualify.
    ''' </summary>
    Public Function IsIxvotoPdfFileName(ByVal strPdfFileName As String) As Boolean
        Return strPdfFileName.ToUpper.StartsWith("F") AndAlso _
            ( (strPdfFileName.Length > 2 AndAlso Char.IsDigit(strPdfFileName,2)) OrElse (Mid(strPdfFileName, 2, 1) = "-" AndAlso strPdfFileName.Length > 3 AndAlso Char.IsDigit(strPdfFileName,3)) )
    End Function

    ''' <summary>
    ''' Expects a Pdf column, read as the file name, and writable IsFound and PdfFound columns; rows
    ''' with no match are left untouched, and the return value counts only the matched rows.
    ''' </summary>
    Public Function FindAllPdfs( ByVal dtPdfs As DataTable ) As Integer
        Dim drPdfs As DataRow

        Dim strPdfFileName As String
        Dim strPdfFoundPath As String
        Dim intFoundCount As Integer
        For Each drPdfs In dtPdfs.Rows
            strPdfFileName = SwDataRow.GetStringValue(drPdfs, "Pdf", "", "")
            strPdfFoundPath = FindPdfFile( strPdfFileName)
            If strPdfFoundPath <> String.Empty Then
                intFoundCount += 1
                drPdfs.Item("IsFound") = True
                drPdfs.Item("PdfFound") = strPdfFoundPath
            End If
        Next

        Return intFoundCount
    End Function


End Class
