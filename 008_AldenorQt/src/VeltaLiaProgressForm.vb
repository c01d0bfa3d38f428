''' <summary>
''' Progress dialog with a main bar, an optional secondary bar and a message for each, driven by a
''' long-running caller. The caller runs Initialize to show or hide the secondary row, shrinking the
''' height when hidden, then ShowOnTop, then the reset, increment and update methods as work
''' proceeds. The reset methods and SubProgresCallback call DoEvents, so the dialog repaints and
''' Cancel clicks are handled while work runs on the UI thread. Cancel only sets Abort;
''' SubProgresCallback then returns "abort", and otherwise moves the secondary bar when the value is
''' within its maximum.
''' </summary>
Public Class VeltaLiaProgressForm
    Private mvarAbort As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property Abort() As Boolean
        Get
            Return mvarAbort
        End Get
        Set(ByVal Value As Boolean)
            mvarAbort = Value
        End Set
    End Property

    Public Property MainMessage() As String
        Get
            Return lblMainMessage.Text
        End Get
        Set(ByVal Value As String)
            lblMainMessage.Text = Value
        End Set
    End Property

    Public Property SubMessage() As String
        Get
            Return lblSubMessage.Text
        End Get
        Set(ByVal Value As String)
            lblSubMessage.Text = Value
        End Set
    End Property

    Public Property MainProgressMaximum() As Integer
        Get
            Return pbMainProgress.Maximum
        End Get
        Set(ByVal Value As Integer)
            pbMainProgress.Maximum = Value
        End Set
    End Property

    Public Sub IncrementMainProgress()
        Windows.Forms.SwProgressBar.IncrementValue(Me.pbMainProgress)
    End Sub

    Public Sub ResetMainProgress()
        pbMainProgress.Value = 0
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Public Sub ResetMainProgress(ByVal intMaximum As Integer)
        ResetMainProgress()
        pbMainProgress.Maximum = intMaximum
    End Sub

    Public Sub ResetSubProgress(ByVal intMaximum As Integer)
        pbSubProgress.Value = 0
        pbSubProgress.Maximum = intMaximum

        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Abort = True
    End Sub

    Private Sub VeltaLiaProgressForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then
            Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        End If
    End Sub

    Public Sub Initialize(Optional ByVal boolShowSecondaryProgress As Boolean = False)
        lblSubMessage.Visible = boolShowSecondaryProgress
        pbSubProgress.Visible = boolShowSecondaryProgress

        If Not boolShowSecondaryProgress Then
            Me.Size = New Size(Me.Size.Width, 131)
        End If

        lblSubMessage.Text = String.Empty
    End Sub

    Public Sub ShowOnTop()
        Me.Show()
        Windows.Forms.SwForm.SetAlwaysOnTop(Me, True)
    End Sub

    Public Function SubProgresCallback(ByVal intValue As Long) As String
        If Me.Abort Then
            Return "abort"
        Else
            If intValue <= pbSubProgress.Maximum Then
                pbSubProgress.Value = intValue
            End If

            System.Windows.Forms.Application.DoEvents()

            Return String.Empty
        End If
    End Function

    Public Sub UpdateSubInformation(ByVal strSecondaryMessage As String, ByVal intSecondaryMax As Integer)
        lblSubMessage.Text = strSecondaryMessage
        ResetSubProgress(intSecondaryMax)
    End Sub
End Class
