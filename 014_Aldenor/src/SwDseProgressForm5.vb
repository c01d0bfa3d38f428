Imports System.Windows.Forms

Public Class SwDseProgressForm5
    Inherits Form
    Private mboolAbort As Boolean
    Private Const CP_NOCLOSE_BUTTON As Int32 = &H200
    'Assuming Me.Initialize specifies a title with one Icon,
    'then in client code, each time pbReports.Value is incremented,
    'you should call Me.Reset() at the end of the client-code, to ensure 
    'this Progress-Form always checks the newest Abort-status of Progress-Form;
    'else (if client is stuck in a tight loop, running on the main thread),
    'then if the user clicks cancel button, 
    'the pending (old) value for 'Abort' may render your tight loop confused.  

    Public Sub Initialize(iconForTitleBar As Drawing.Icon, strTitleBarText As String, strReportNameLabel As String)
        pbReports.Visible = True
        Me.Text = strTitleBarText
        lblReportName.Text = strReportNameLabel
        If Not iconForTitleBar Is Nothing Then
            Me.Icon = iconForTitleBar
        End If
        ' Lets the form repaint the new text before the caller's work blocks the UI thread.
        Application.DoEvents()
    End Sub

    Public Sub InitializeForMultiple(intReportCount As Integer, Optional iconForTitleBar As Drawing.Icon = Nothing)
        pbReports.Visible = True
        ' Set a non-negative count; a negative one throws. The caller advances Value once per
        ' report.
        pbReports.Maximum = intReportCount
        lblReportName.Text = "Generating Reports..."
        If Not iconForTitleBar Is Nothing Then
            Me.Icon = iconForTitleBar
        End If
        Application.DoEvents()
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim myCp As CreateParams = MyBase.CreateParams
            ' Adding the class style greys out the window's close button, so Cancel is the only
            ' way for the user to stop the run.
            myCp.ClassStyle = myCp.ClassStyle Or CP_NOCLOSE_BUTTON
            Return myCp
        End Get
    End Property

    Public ReadOnly Property Abort As Boolean
        Get
            Return mboolAbort
        End Get
    End Property

    Private Sub btnCancel_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles btnCancel.Click
        ' Stays set until Reset is called; the caller must poll Abort.
        mboolAbort = True
    End Sub

    Public Sub Reset()
        mboolAbort = False
    End Sub
End Class
