' Gives the developer windows a common base that sets the caption, centers on screen and sizes to
' 640 by 480, and most forms here only pass their caption to it. The protected
' OpenCloudFileManager helper is what the cloud forms in this document call from their own
' Initialize before loading anything; it returns Nothing with a reason instead of throwing. A few
' report forms add a shared ShowForm that opens a new modeless instance on each call. gBbGlobals
' keeps one lazily created set of cache tables, and the printer form is a standalone window with
' only a Close button.
Imports Aldenor.Data
Imports Aldenor.IO

' The developer test forms that the Developer menu opens: each is a plain window with its title.

Public Class frmDeveloperTestForm
    Inherits System.Windows.Forms.Form

    Public Sub New(strTitle As String)
        Me.Text = strTitle
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Size = New Size(640, 480)
    End Sub

    ''' <summary>
    ''' This parameterless Initialize does nothing; derived forms that shadow it are not reached
    ''' through a base reference.
    ''' </summary>
    Public Sub Initialize()
    End Sub

    ''' <summary>
    ''' Only a missing connection is reported; strError is cleared first, so a message left over
    ''' from the caller never survives.
    ''' </summary>
    Public Sub Initialize(cn As SwDbConnection, ByRef strError As String)
        strError = String.Empty
        If cn Is Nothing Then strError = "No database connection."
    End Sub

    ''' <summary>The cloud account service on the company database; Nothing, with strError set, when it can't be had.</summary>
    Protected Shared Function OpenCloudFileManager(cn As SwDbConnection, boolInteractive As Boolean, ByRef strError As String) As Aldenor.Qt.Server.VeltaLiaCloudFileManager
        ' Cleared first, so callers can test strError even when a manager comes back.
        strError = String.Empty
        If cn Is Nothing Then
            strError = "No database connection."
            Return Nothing
        End If
        ' Any exception from the constructor is caught and turned into strError, so callers get
        ' Nothing rather than an exception; boolInteractive is passed through unchanged.
        Try
            Return New Aldenor.Qt.Server.VeltaLiaCloudFileManager(cn, boolInteractive)
        Catch ex As Exception
            strError = "The cloud account service could not be started: " & ex.Message
            Return Nothing
        End Try
    End Function
End Class

''' <summary>
''' Each class from here to the report forms only supplies its caption; layout and size come from
''' the base constructor.
''' </summary>
Public Class frmSteve3
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("Alex Test")
    End Sub
End Class

Public Class frmBob
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("Bob Test")
    End Sub
End Class

Public Class frmBobTestbench
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("Prometheus Testbench")
    End Sub
End Class

Public Class frmJesse
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("Jesse Test")
    End Sub
End Class

Public Class frmRyan
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("Ryan Test")
    End Sub
End Class

Public Class frmJon
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("Jon Test")
    End Sub
End Class

Public Class frmJohn
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("John VST Project")
    End Sub
End Class

Public Class frmAustin
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("Austin Test")
    End Sub
End Class

Public Class DsUcFormTestbench
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("Universal Controller Testbench")
    End Sub
End Class

Public Class frmQuoteLog
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("Quote Log")
    End Sub
    ''' <summary>
    ''' Each call builds a new instance and shows it modeless; nothing keeps a reference, so
    ''' repeated calls open separate windows.
    ''' </summary>
    Public Shared Sub ShowForm()
        Dim f As New frmQuoteLog
        f.Show()
    End Sub
End Class

Public Class frmLaborForecastReport
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("Labor Forecast Report")
    End Sub
    Public Shared Sub ShowForm()
        Dim f As New frmLaborForecastReport
        f.Show()
    End Sub
End Class

Public Class frmRevenueForecastReport
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("Revenue Forecast Report")
    End Sub
    Public Shared Sub ShowForm()
        Dim f As New frmRevenueForecastReport
        f.Show()
    End Sub
End Class

Public Class frmSalesForecastReport
    Inherits frmDeveloperTestForm
    Public Sub New()
        MyBase.New("Sales Forecast Report")
    End Sub
    Public Shared Sub ShowForm()
        Dim f As New frmSalesForecastReport
        f.Show()
    End Sub
End Class

''' <summary>Contact Management System: the users' table it is opened with is shown in a grid.</summary>
Public Class SwCmsFormMain
    Inherits frmDeveloperTestForm
    Private WithEvents dgvUsers As New DataGridView
    Public Sub New()
        MyBase.New("Contact Management System")
        dgvUsers.Dock = DockStyle.Fill
        dgvUsers.ReadOnly = True
        Me.Controls.Add(dgvUsers)
    End Sub
    ''' <summary>
    ''' Overloads adds this signature beside the base's two Initialize methods. A missing connection
    ''' returns the message and leaves the grid unbound; otherwise the given table is bound as it
    ''' is, and an empty string means success.
    ''' </summary>
    Public Overloads Function Initialize(cn As SwDbConnection, ini As SwIniFile, tblUsers As DataTable, boolShowEditorsSecurity As Boolean, boolShowAddressBook As Boolean, boolShowMarketingModule As Boolean, boolCanExport As Boolean) As String
        If cn Is Nothing Then Return "No connection to the BbSystem database."
        dgvUsers.DataSource = tblUsers
        Return String.Empty
    End Function
End Class

Public Class gBbGlobals
    Public Class BbCacheTables
        ''' <summary>
        ''' Each BbCacheTables instance owns its own new, empty table named Users.
        ''' </summary>
        Public UserTable As New DataTable("Users")
    End Class
    ''' <summary>
    ''' Nothing until gBbGlobals.Initialize runs.
    ''' </summary>
    Public Shared CacheTables As BbCacheTables
    Public Shared Sub Initialize(ByRef strError As String)
        strError = String.Empty
        ' Repeated calls keep the existing tables, so cached rows survive a second Initialize;
        ' strError is always empty on return.
        If CacheTables Is Nothing Then CacheTables = New BbCacheTables
    End Sub
End Class

''' <summary>Stays on top while the system's Add Printer wizard runs.</summary>
Public Class frmStudioOptionsAddPrinter
    Inherits System.Windows.Forms.Form
    Private WithEvents lblInfo As New Label
    Private WithEvents btnClose As New Button
    Public Sub New()
        Me.Text = "Add Printer"
        Me.Size = New Size(360, 140)
        Me.StartPosition = FormStartPosition.CenterScreen
        lblInfo.Text = "Add the printer in the Add Printer wizard, then close this window."
        lblInfo.SetBounds(12, 12, 320, 40)
        btnClose.Text = "Close"
        btnClose.SetBounds(256, 64, 75, 23)
        Me.Controls.Add(lblInfo)
        Me.Controls.Add(btnClose)
    End Sub
    ''' <summary>
    ''' Close ends the window whether it was shown modal or modeless; no DialogResult is set, so a
    ''' modal caller gets Cancel.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
