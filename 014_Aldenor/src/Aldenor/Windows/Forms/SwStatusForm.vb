' Shows progress for work running on the UI thread, through the ISwStatusForm interface. Text,
' title and cancel-enable setters call DoEvents, so pending messages are processed while the
' caller stays busy. That processing is what lets the window repaint and a Cancel click get
' through. Range and value go straight to the progress bar. Cancel only sets a flag, which the
' running work must poll through StatusCancel.
Namespace Aldenor.Windows.Forms
Public Class SwStatusForm
    Implements ISwStatusForm


    ''' <summary>
    ''' Becomes True from the Cancel button or the StatusCancel setter and is never cleared
    ''' automatically, so a reused form keeps reporting canceled until the caller sets StatusCancel
    ''' to False.
    ''' </summary>
    Private mboolCanceled As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        mboolCanceled = False
        ' Going through the property also clears the label and calls DoEvents during construction.
        StatusMessage = String.Empty
    End Sub

    Public Property StatusTitle() As String Implements ISwStatusForm.StatusTitle
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
            ' Without this, a caller looping on the UI thread would leave the new caption
            ' unpainted until the loop ends.
            System.Windows.Forms.Application.DoEvents()
        End Set
    End Property

    Public Property StatusMessage() As String Implements ISwStatusForm.StatusMessage
        Get
            Return Me.lblStatusMessage.Text
        End Get
        Set(ByVal Value As String)
            Me.lblStatusMessage.Text = Value
            System.Windows.Forms.Application.DoEvents()
        End Set
    End Property

    Public Property StatusMin() As Integer Implements ISwStatusForm.StatusMin
        Get
            Return Me.pbStatus.Minimum
        End Get
        Set(ByVal value As Integer)
            Me.pbStatus.Minimum = value
        End Set
    End Property
    Public Property StatusMax() As Integer Implements ISwStatusForm.StatusMax
        Get
            Return Me.pbStatus.Maximum
        End Get
        Set(ByVal Value As Integer)
            Me.pbStatus.Maximum = Value
        End Set
    End Property

    Public Property StatusValue() As Integer Implements ISwStatusForm.StatusValue
        Get
            Return Me.pbStatus.Value
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the text setters, no DoEvents runs here, so the bar redraws only when
            ' messages are next processed, for example on the next StatusMessage set.
            SwProgressBar.SetValue(Me.pbStatus, Value)
        End Set
    End Property

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'code for handling cancel events, you'll need to ensure that you code periodically checks the StatusCancel property.
        mboolCanceled = True
    End Sub

    Public Property StatusCancel() As Boolean Implements ISwStatusForm.StatusCancel
        Get
            Return mboolCanceled
        End Get
        Set(ByVal Value As Boolean)
            ' Callers reset it to False before starting new work on the same form.
            mboolCanceled = Value
        End Set
    End Property

    Public Property StatusCancelEnabled() As Boolean Implements ISwStatusForm.StatusCancelEnabled
        Get
            Return Me.btnCancel.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.btnCancel.Enabled = Value
            System.Windows.Forms.Application.DoEvents()
        End Set
    End Property

End Class
End Namespace
