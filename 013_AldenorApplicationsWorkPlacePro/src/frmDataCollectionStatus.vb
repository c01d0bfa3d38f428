''' <summary>
''' A status window that shows a running text log and lets the user ask for an abort. Appended
''' messages are kept in a collection that is created on first use, and their formatted text goes
''' into the output box. Closing the window cancels the close, hides the form and sets the abort
''' flag, so the caller can poll Abort and show the form again.
''' </summary>
Public Class frmDataCollectionStatus
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Set by the Abort button or by closing the window, and never cleared here, so the caller must
    ''' reset it before reusing the form.
    ''' </summary>
    Private mvarAbort As Boolean

    Public Property Abort() As Boolean
        Get
            Abort = mvarAbort
        End Get
        Set(ByVal Value As Boolean)
            mvarAbort = Value
        End Set
    End Property

    Public Property EnableAbort() As Boolean
        Get
            EnableAbort = Me.btnAbort.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.btnAbort.Enabled = Value
        End Set
    End Property

    Private mvarMessageList As Aldenor.Types.SwMessageCollection
    Public ReadOnly Property MessageList() As Aldenor.Types.SwMessageCollection
        Get
            ' Created on first access, so AppendMessage works on a new form.
            If (mvarMessageList Is Nothing) Then
                mvarMessageList = New Aldenor.Types.SwMessageCollection
            End If
            Return mvarMessageList
        End Get
    End Property

    Public ReadOnly Property TextLength() As Integer
        Get
            Return Me.txtOutput.TextLength
        End Get
    End Property

    Private Sub frmDataCollectionStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lblStatus.Text = ""
    End Sub

    Private Sub frmDataCollectionStatus_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Abort = True
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        mvarAbort = True
    End Sub

    Sub AppendText(ByVal strText As String)
        ' For example, 32,000 characters plus 600 new ones gives 32,600, which is over 32,500, so
        ' the box is first replaced with StrRight of its text and 20000.
        If (Me.txtOutput.TextLength + strText.Length > 32500) Then
            Me.txtOutput.Text = Aldenor.Types.SwString.StrRight(Me.txtOutput.Text, 20000)
        End If
        Me.txtOutput.AppendText(strText)
    End Sub


    Sub AppendMessage(ByVal msg As Aldenor.Types.SwMessage)
        Me.MessageList.Add(msg)
        Me.AppendText(msg.Format(True, False, True) & vbCrLf)
    End Sub

    Sub AppendMessageList(ByVal ml As Aldenor.Types.SwMessageCollection)
        Me.MessageList.AddList(ml, 0)
        ' The whole incoming list is written to the box as one log, with CRLF as the separator.
        Me.AppendText(ml.GetMessageLog(True, vbCrLf))
    End Sub

    Private Sub txtOutput_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOutput.TextChanged

    End Sub
End Class
