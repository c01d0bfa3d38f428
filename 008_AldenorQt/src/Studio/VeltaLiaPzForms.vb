' Gathers the parts database windows. The parts browser is kept as one shared instance:
' GetPartsForm builds it on first use, or again after it has been disposed, loads the local parts
' cache and binds the grid to the cache's table; later calls return the same window. The PDF
' window fills its list of server PDFs missing on this computer in Initialize, so
' NeedToOfferDownload only means something after that call. The developer tools keep the
' connection their Initialize accepts for later use. Most Initialize overloads return an error
' text, with empty meaning success.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Qt.Pz

' The parts database windows the studio's Tools and Developer menus open.

''' <summary>One shared parts browser over the local parts cache.</summary>
Public Class VeltaLiaFormPzPartsBrowser
    Inherits VeltaLiaFormStudioTool

    ''' <summary>
    ''' Holds the one browser handed out by GetPartsForm; it survives between calls until it is
    ''' disposed or DisposeOfSharedForm clears it.
    ''' </summary>
    Private Shared mvarSharedForm As VeltaLiaFormPzPartsBrowser
    Private WithEvents dgvParts As New DataGridView

    Public Sub New()
        Me.Text = "Browse All Parts"
        dgvParts.ReadOnly = True
        dgvParts.SetBounds(12, 12, 600, 385)
        ' Anchored on all four sides, so the grid grows and shrinks with the window.
        dgvParts.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.Controls.Add(dgvParts)
    End Sub

    ''' <summary>
    ''' A form that has been disposed is replaced, because closing a window opened with Show
    ''' disposes it. strError is only assigned when a new form is built; when the form is reused,
    ''' the caller's value is left as it was.
    ''' </summary>
    Public Shared Function GetPartsForm(boolSelectMode As Boolean, ByRef strError As String) As VeltaLiaFormPzPartsBrowser
        If mvarSharedForm Is Nothing OrElse mvarSharedForm.IsDisposed Then
            mvarSharedForm = New VeltaLiaFormPzPartsBrowser
            strError = VeltaLiaPzCacheData.Parts.Initialize(VeltaLiaPz.PzConnection(PzLocale.Local), False)
            ' The grid is bound whatever Initialize returned, so a failed load still shows the
            ' window with the cache table as it stands.
            mvarSharedForm.dgvParts.DataSource = VeltaLiaPzCacheData.Parts.Table
        End If
        Return mvarSharedForm
    End Function

    ''' <summary>
    ''' Does nothing when no form exists; afterwards the next GetPartsForm builds a fresh form and
    ''' reloads the cache.
    ''' </summary>
    Public Shared Sub DisposeOfSharedForm()
        If mvarSharedForm Is Nothing Then Exit Sub
        mvarSharedForm.Dispose()
        mvarSharedForm = Nothing
    End Sub
End Class

Public Class VeltaLiaFormPzMgrUserParts
    Inherits VeltaLiaFormStudioTool
    Public Sub New()
        Me.Text = "My Parts"
    End Sub
    ''' <summary>
    ''' boolPartApproved always comes back False; the returned text is the database version check's
    ''' message, empty when the local cache is current.
    ''' </summary>
    Public Overloads Function Initialize(ByRef boolPartApproved As Boolean) As String
        boolPartApproved = False
        Return VeltaLiaPzUser.EnsureLatestDatabaseVersion()
    End Function
End Class

Public Class VeltaLiaFormPzMgrPackageList2
    Inherits VeltaLiaFormStudioTool
    Public Sub New()
        Me.Text = "My Packages"
    End Sub
    Public Overloads Sub Initialize(boolUserPackages As Boolean)
    End Sub
End Class

''' <summary>The developer's parts database tools; each works on the connection it is given.</summary>
Public Class VeltaLiaFormPzMgrTool
    Inherits VeltaLiaFormStudioTool
    ''' <summary>
    ''' Left unset until an Initialize call gets a connection; subclasses work through it.
    ''' </summary>
    Protected Connection As SwDbConnection
    Public Overloads Function Initialize(cn As SwDbConnection) As String
        ' A Nothing connection returns this message and keeps any connection stored earlier.
        If cn Is Nothing Then Return "No parts database connection."
        Connection = cn
        Return String.Empty
    End Function
End Class

Public Class VeltaLiaFormPzMgrAddRecords
    Inherits VeltaLiaFormPzMgrTool
    Public Sub New()
        Me.Text = "Add Sub Records"
    End Sub
End Class

Public Class VeltaLiaFormPzMgrCacheToDsMdb
    Inherits VeltaLiaFormPzMgrTool
    Public Sub New()
        Me.Text = "Cache To Designer Suite Database"
    End Sub
End Class

Public Class VeltaLiaFormPzMgrDevExportToExcel
    Inherits VeltaLiaFormPzMgrExportToExcel
    ''' <summary>
    ''' The connection is not used; the call goes to the parameterless Initialize this class
    ''' inherits.
    ''' </summary>
    Public Overloads Function Initialize(cn As SwDbConnection) As String
        Return Initialize()
    End Function
End Class

Public Class VeltaLiaFormPzMgrDevUpdateFromExcel
    Inherits VeltaLiaFormPzMgrUpdateFromExcel
    ''' <summary>
    ''' As with the export, the connection is not used and the parameterless Initialize decides the
    ''' result.
    ''' </summary>
    Public Overloads Function Initialize(cn As SwDbConnection) As String
        Return Initialize()
    End Function
End Class

Public Class VeltaLiaPzFormBobImport
    Inherits VeltaLiaFormStudioTool
    Public Sub New()
        Me.Text = "Parts Import"
    End Sub
End Class

Public Class VeltaLiaFormPzExtPropsTest
    Inherits VeltaLiaFormStudioTool
    Public Sub New()
        Me.Text = "Pz Extended Properties"
    End Sub
    Public Overloads Sub Initialize(strXmlFullPath As String)
        ' Puts the XML path in the title so the file being shown is visible.
        Me.Text = "Pz Extended Properties - " & strXmlFullPath
    End Sub
End Class

''' <summary>Moves PDF files from the folder layout of version 3.2.2 to the current one.</summary>
Public Class VeltaLiaFormPzPdfFileMigrateFolderV322
    Inherits VeltaLiaFormStudioTool

    Public Sub New()
        Me.Text = "Migrate PDF Folder"
    End Sub

    Public Shared Function IsMigrationNeeded() As Boolean
        Return False
    End Function

    Public Overloads Function Initialize(ByRef strError As String) As Boolean
        Return IsMigrationNeeded()
    End Function
End Class

''' <summary>Compares the local PDF library with the company server's and offers the download of what is missing.</summary>
Public Class VeltaLiaFormPzPdfFileSychToCompanyServer
    Inherits VeltaLiaFormStudioTool

    ''' <summary>
    ''' Full server paths of PDFs with no file of the same name in the local folder; rebuilt by each
    ''' Initialize.
    ''' </summary>
    Private mvarMissingFiles As New List(Of String)

    Public Sub New()
        Me.Text = "PDF Files"
    End Sub

    Public ReadOnly Property NeedToOfferDownload As Boolean
        Get
            Return mvarMissingFiles.Count > 0
        End Get
    End Property

    Public Overloads Function Initialize(strLocalPdfPath As String, boolLocalOnly As Boolean, boolAutoCheck As Boolean) As String
        ' The list is cleared first, so calling Initialize again never adds to an old result. A
        ' local-only run or a missing server folder returns no error and leaves the list empty, so
        ' no download is offered.
        mvarMissingFiles.Clear()
        If boolLocalOnly Then Return String.Empty
        Dim strServerPath As String = VeltaLiaGlobals.Current.NetworkRootPath(True) & "Pdf Files\"
        If Not SwDirectory.DirectoryExists(strServerPath) Then Return String.Empty
        For Each strFile As String In SwDirectory.DirectoryGetFilesAsList(strServerPath, "*.pdf", "")
            ' Files are matched by name alone, and strLocalPdfPath is joined to the name as it is,
            ' so it needs its trailing separator. Example: "…\Pdf Files\A.pdf" is listed only if
            ' strLocalPdfPath & "A.pdf" does not exist; a local file with that name but different
            ' content counts as present.
            If Not SwFile.FileExists(strLocalPdfPath & Global.System.IO.Path.GetFileName(strFile)) Then mvarMissingFiles.Add(strFile)
        Next
        ' The title shows how many server files are missing locally.
        Me.Text = "PDF Files - " & mvarMissingFiles.Count.ToString & " new on the server"
        Return String.Empty
    End Function
End Class
