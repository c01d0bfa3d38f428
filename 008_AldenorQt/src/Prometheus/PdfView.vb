' Resolves a PDF file name to a full path by checking each folder in LocalPaths in order, and
' marks the rows of a DataTable whose PDF is found. FindPdfFile tries the exact name first. For
' names that pass IsIxvotoPdfFileName it then tries numbered variants through
' FindPdfFileInLocalPaths. FindAllPdfs runs FindPdfFile over every row.
Namespace Prometheus
  Public Class PdfView
    Private mvarLocalPaths As ArrayList 'local copy
    Public Property LocalPaths() As ArrayList
      Get
        Return mvarLocalPaths
      End Get
      Set(ByVal Value As ArrayList)
        mvarLocalPaths = Value
      End Set
    End Property
    ''' <summary>
    ''' Starts LocalPaths with one folder, passed through FileSpecWithTrailingSlash because
    ''' FindPdfFileInLocalPaths appends file names to each entry without adding a separator.
    ''' </summary>
    Public Sub New(ByVal strPdfPath As String)
      LocalPaths = New ArrayList
      LocalPaths.Add(Aldenor.IO.SwFile.FileSpecWithTrailingSlash(strPdfPath))
    End Sub
    ''' <summary>
    ''' Returns String.Empty when neither the exact name nor any variant exists. E.g. "F12-3.pdf" is
    ''' tried as given, then as F12_40.pdf, F12-40.pdf and so on down to F12_0.pdf and F12-0.pdf,
    ''' then F12.pdf, so the highest existing suffix wins.
    ''' </summary>
    Public Function FindPdfFile(ByVal strPdfFileName As String) As String
      Dim strPdfFound As String
      strPdfFound = FindPdfFileInLocalPaths(strPdfFileName)
      If strPdfFound <> "" Then Return strPdfFound
      If IsIxvotoPdfFileName(strPdfFileName) Then
        'strip any extension
        If strPdfFileName.ToLower.EndsWith(".pdf") Then
          strPdfFileName = Left(strPdfFileName, strPdfFileName.Length - 4)
        End If
        ' A hyphen as second character is dropped and the first character becomes "F", so
        ' "f-100-2" continues as "F100-2".
        If Mid(strPdfFileName, 2, 1) = "-" Then
          strPdfFileName = "F" & Mid(strPdfFileName, 3)
        End If
        ' InStrRev gives a 1-based position, so Left with pos - 1 keeps the root before the last
        ' hyphen, or before the last underscore when there is no hyphen.
        Dim intPos2 As Integer = InStrRev(strPdfFileName, "-")
        Dim intNumber As Integer
        Dim strRoot As String
        If intPos2 > 0 Then
          intNumber = Aldenor.Types.SwInteger.Parse(Mid(strPdfFileName, intPos2 + 1))
          strRoot = Left(strPdfFileName, intPos2 - 1)
        Else
          intPos2 = InStrRev(strPdfFileName, "_")
          If intPos2 > 0 Then
            intNumber = Aldenor.Types.SwInteger.Parse(Mid(strPdfFileName, intPos2 + 1))
            strRoot = Left(strPdfFileName, intPos2 - 1)
          Else
            strRoot = strPdfFileName
            intNumber = 0
          End If
        End If
        ' Suffixes above 40 are never tried, and at each number the underscore form is checked
        ' before the hyphen form.
        For i As Integer = 40 To 0 Step -1
          strPdfFileName = strRoot & "_" & i.ToString & ".pdf"
          strPdfFound = FindPdfFileInLocalPaths(strPdfFileName)
          If strPdfFound <> "" Then Return strPdfFound
          strPdfFileName = strRoot & "-" & i.ToString & ".pdf"
          strPdfFound = FindPdfFileInLocalPaths(strPdfFileName)
          If strPdfFound <> "" Then Return strPdfFound
        Next
        strPdfFileName = strRoot & ".pdf"
        strPdfFound = FindPdfFileInLocalPaths(strPdfFileName)
        If strPdfFound <> "" Then Return strPdfFound
      End If
      Return String.Empty
    End Function
    ''' <summary>
    ''' Returns the first folder-plus-name that exists, in list order; an empty LocalPaths gives
    ''' String.Empty.
    ''' </summary>
    Public Function FindPdfFileInLocalPaths(ByVal strPdfFileName As String) As String
      Dim strPdfPath As String
      Dim strPdfSpec As String
      For Each strPdfPath In LocalPaths
        strPdfSpec = strPdfPath & strPdfFileName
        If Aldenor.IO.SwFile.FileExists(strPdfPath & strPdfFileName) Then Return strPdfSpec
      Next
      Return String.Empty
    End Function
    ''' <summary>
    ''' True when the name starts with F or f and either its third character is a digit, or its
    ''' second is a hyphen and its fourth is a digit; Char.IsDigit counts from 0 while Mid counts
    ''' from 1. E.g. "F12.pdf" passes, "F1A.pdf" fails.
    ''' </summary>
    Public Function IsIxvotoPdfFileName(ByVal strPdfFileName As String) As Boolean
      Return strPdfFileName.ToUpper.StartsWith("F") _
        AndAlso ((strPdfFileName.Length > 2 AndAlso Char.IsDigit(strPdfFileName, 2)) OrElse ((Mid(strPdfFileName, 2, 1) = "-") AndAlso strPdfFileName.Length > 3 AndAlso Char.IsDigit(strPdfFileName, 3)))
    End Function
    ''' <summary>
    ''' Returns how many rows resolved. Found rows get IsFound = True and PdfFound = the full path,
    ''' so the table needs those columns; rows not found are left as they were.
    ''' </summary>
    Public Function FindAllPdfs(ByVal dtPdfs As DataTable) As Integer
      Dim intNumberFound As Integer
      Dim strFilename As String
      Dim strPdfFound As String
      For Each drPdf As DataRow In dtPdfs.Rows
        strFilename = Aldenor.Data.SwDataRow.GetStringValue(drPdf, "Pdf")
        strPdfFound = FindPdfFile(strFilename)
        If strPdfFound <> String.Empty Then
          intNumberFound += 1
          drPdf("IsFound") = True
          drPdf("PdfFound") = strPdfFound
        End If
      Next
      Return intNumberFound
    End Function
  End Class
End Namespace
