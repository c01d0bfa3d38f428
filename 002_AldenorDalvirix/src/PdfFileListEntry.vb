' Tracks PDF files held on a server against copies in the local PDF folder, and downloads those
' the server has newer. Each entry reads its local file's write time when it is built and again
' before each freshness check. The list class parses the server's file listing into entries,
' keeping only names that resolve inside the local folder. It also selects the stale entries and
' sums their sizes. A download saves to the local path and then stamps the file with the server's
' date, so later freshness checks compare like with like.
Imports System.Collections.Generic
Imports Aldenor.IO.SwFile
Imports Aldenor.Types
Imports Aldenor.Types.SwInteger
Imports Aldenor.Net
Imports Aldenor.Types.SwDate
Imports Aldenor.Windows.Forms.SwForm

Public Class PdfFileListEntry
    Public PdfFileName As String = String.Empty
    Public PdfFileDateServer As Date = EmptyDate()
    Public PdfFileDateLocal As Date = EmptyDate()
    Public PdfFileSize As Long
    Public Function ExistsLocally() As Boolean
        Return (IsNotEmptyDate(Me.PdfFileDateLocal))
    End Function
    Public Function NewerFileExistsOnServer() As Boolean
        GetLocalFileDate()
        ' Returns True when there is no local copy, or when IsBefore(local, server) holds. The
        ' local date is re-read from disk first, so a file deleted or replaced since construction
        ' is seen.
        Return Not (ExistsLocally() AndAlso Not IsBefore(Me.PdfFileDateLocal, Me.PdfFileDateServer))
    End Function
    Public Function LocalFileFullPath() As String
        Return FileSpecWithTrailingSlash(DalvirixGlobals.Current.PdfFilesFolder) & PdfFileName
    End Function
    Public Sub GetLocalFileDate()
        If FileExists(LocalFileFullPath()) Then
            PdfFileDateLocal = FileGetLastWriteTime(LocalFileFullPath)
        Else
            PdfFileDateLocal = EmptyDate()
        End If
    End Sub
    Public Sub New(ByVal strFileName As String, ByVal dtFileDateServer As Date, ByVal intFileSize As Long)
        Me.PdfFileName = strFileName
        Me.PdfFileDateServer = dtFileDateServer
        Me.PdfFileSize = intFileSize
        GetLocalFileDate()
    End Sub
    Public Function DownloadBinaryFile() As String
        Return Me.GetServerFile()
    End Function
    Private Function GetServerFile() As String

        Dim strMessage As String = String.Empty
        Dim bolRequestSuccessful As Boolean

        ' Files are fetched from a subfolder named by the current region and language under the
        ' server URL in the app settings.
        Dim strUrl As String = AppSetting("DalvirixPdfServerUrl", "") & "/PDF Files/" & DalvirixGlobals.Current.RegionAndLanguage() & "/" & PdfFileName
        Dim webRequestPars As New SwWebRequestParameters(strUrl, String.Empty, String.Empty, 30000, LocalFileFullPath, Nothing)
        bolRequestSuccessful = SwWebRequest.MakeWebRequestToBinaryFile(webRequestPars, strMessage)
        If bolRequestSuccessful Then
            ' Stamping the server's date keeps the next freshness check from using the download
            ' time. The message returned then comes from setting that date rather than from the
            ' request.
            strMessage = FileSetLastWriteTime(LocalFileFullPath, PdfFileDateServer)
        End If

        Return strMessage

    End Function
    ''' <summary>
    ''' This shows a progress form and downloads through it. An abort returns empty, and an empty
    ''' result also means no local file exists after the check.
    ''' </summary>
    Public Function EnsureLatestAndGetFullPath() As String

        If NewerFileExistsOnServer() Then
            Dim frmPDFDownload As New frmPdfDownloadProgress
            frmPDFDownload.Initialize(Me)
            frmPDFDownload.Show()

            SetAlwaysOnTop(frmPDFDownload, True)

            frmPDFDownload.DownloadFile()

            If frmPDFDownload.Abort Then
                Return String.Empty
            End If
        End If

        If FileExists(LocalFileFullPath()) Then
            Return LocalFileFullPath()
        Else
            Return String.Empty
        End If

    End Function

End Class

Public Class PdfFileList : Inherits List(Of PdfFileListEntry)
    Public Function FindByPdfFileName(ByVal strPdfFileName As String) As PdfFileListEntry
        With Me
            ' The comparison is case-insensitive, and Nothing comes back when no entry matches.
            strPdfFileName = strPdfFileName.ToLower
            For Each p As PdfFileListEntry In Me
                If p.PdfFileName.ToLower = strPdfFileName Then
                    Return p
                End If
            Next
            Return Nothing
        End With
    End Function
    Public Function FilesToDownload() As PdfFileList
        With Me
            Dim pflFilesToDownload As New PdfFileList
            For Each p As PdfFileListEntry In Me
                ' This reads each entry's file date from disk as it goes.
                If p.NewerFileExistsOnServer Then
                    pflFilesToDownload.Add(p)
                End If
            Next
            Return pflFilesToDownload
        End With
    End Function
    Public Function TotalFileSize() As Long
        With Me
            Dim lngTotalFileSize As Long = 0
            For Each p As PdfFileListEntry In Me
                lngTotalFileSize += p.PdfFileSize
            Next
            Return lngTotalFileSize
        End With
    End Function
    Public Sub UpdateLocalFileDates()
        With Me
            For Each p As PdfFileListEntry In Me
                p.GetLocalFileDate()
            Next
        End With
    End Sub
    Public Shared Function GetServerFileList() As PdfFileList
        Return GetServerFileList(AppSetting("DalvirixPdfServerUrl", "") & "/PdfFiles.aspx?GetFileList=true&RegionLanguage=" & DalvirixGlobals.Current.RegionAndLanguage())
    End Function
    Private Shared Function GetServerFileList(ByVal strUrl As String) As PdfFileList

        Dim strData As String = String.Empty
        Dim pflResultList As New PdfFileList

        Dim webRequestPars As New SwWebRequestParameters(strUrl, String.Empty, String.Empty, 30000, String.Empty, Nothing)
        Dim strResult As String = SwNet.DownloadFileAsString(strUrl, strData, Nothing, DalvirixGlobals.Current.GetProxy())
        If strResult <> String.Empty Then
            ' The response is records separated by "|||", each holding name, size and date
            ' separated by commas. Records with fewer than three fields are dropped, and a size
            ' that does not parse becomes 0.
            Dim arrRecords() As String = strResult.Split(New String() {"|||"}, StringSplitOptions.RemoveEmptyEntries)
            For Each strRecord As String In arrRecords
                Dim arrFields() As String = strRecord.Split(","c)
                If arrFields.Length >= 3 AndAlso IsInPdfFilesFolder(arrFields(0)) Then
                    pflResultList.Add(New PdfFileListEntry(arrFields(0), SwDate.Parse(arrFields(2)), SwInteger.Parse(arrFields(1), 0, "")))
                End If
            Next
        End If

        Return pflResultList

    End Function
    Private Shared Function IsInPdfFilesFolder(ByVal strFileName As String) As Boolean
        Try
            Dim strBaseSpec As String = FileSpecWithTrailingSlash(DalvirixGlobals.Current.PdfFilesFolder)
            ' An empty folder setting resolves against the current directory, and the separator is
            ' added so a sibling such as "Pdf2" cannot pass a prefix test for "Pdf".
            Dim strBase As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(strBaseSpec), ".", strBaseSpec))
            If Not strBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
                strBase &= System.IO.Path.DirectorySeparatorChar
            End If
            Dim strFull As String = System.IO.Path.GetFullPath(strBaseSpec & strFileName)
            ' For example, base "C:\Pdf\" with name "..\x.pdf" resolves to "C:\x.pdf" and fails. A
            ' name that resolves to the folder itself fails the length test, and any path error
            ' returns False.
            Return strFull.Length > strBase.Length AndAlso strFull.StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
