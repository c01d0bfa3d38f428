' Shows a caption, an editable file name box and a small browse button in one row, and lets the
' user pick a file through an open-file dialog. The text box is the only store of the name:
' FileName reads and writes it directly. The dialog settings are read from the public properties
' only when Browse is clicked, so a change to them affects the next dialog. Every change to the
' box's text is passed on as FileNameChanged, whether it was typed, picked in the dialog or
' assigned in code.
Imports System.Windows.Forms
Imports System.Drawing

Namespace Aldenor.IO

    ''' <summary>
    ''' Caption, file name box and Browse button; Browse opens a file dialog in FolderName (or the
    ''' current file's folder). FileNameChanged is raised whenever the name changes.
    ''' </summary>
    <System.ComponentModel.DefaultEvent("FileNameChanged")>
    Public Class FileNameBrowser
        Inherits UserControl

        ''' <summary>
        ''' Raised from the text box's TextChanged, with the control as sender and the box's event
        ''' args passed through unchanged.
        ''' </summary>
        Public Event FileNameChanged(sender As Object, e As EventArgs)

        Private lblCaption As New Label With {.AutoSize = True}
        Private WithEvents txtFileName As New TextBox
        Private WithEvents btnBrowse As New Button With {.Text = "...", .Width = 30}

        Public Property OpenDialogTitle As String = "Select File"
        Public Property OpenDialogFilter As String = "All Files (*.*)|*.*"
        Public Property CheckFileExists As Boolean = True
        Public Property FolderName As String = String.Empty

        Public Sub New()
            Controls.AddRange(New Control() {lblCaption, txtFileName, btnBrowse})
            ' Sizes the control to one row, as tall as the taller of the box's preferred height
            ' and the button.
            Height = Math.Max(txtFileName.PreferredHeight, btnBrowse.Height)
        End Sub

        Public Property LabelText As String
            Get
                Return lblCaption.Text
            End Get
            Set(value As String)
                lblCaption.Text = value
                ' The caption's width decides where the box starts, so a new caption needs a fresh
                ' layout pass.
                PerformLayout()
            End Set
        End Property

        Public Property FileName As String
            Get
                Return txtFileName.Text
            End Get
            Set(value As String)
                ' Setting the box's text fires its TextChanged, so assigning FileName in code also
                ' raises FileNameChanged.
                txtFileName.Text = value
            End Set
        End Property

        ''' <summary>
        ''' False makes the box read-only, so a name can only be picked with Browse.
        ''' </summary>
        Public Property AllowDirectEntry As Boolean
            Get
                Return Not txtFileName.ReadOnly
            End Get
            Set(value As Boolean)
                txtFileName.ReadOnly = Not value
            End Set
        End Property

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            ' Example: with a width of 300 and a caption 60 wide, intLeft is 64 and the button
            ' sits at 270. The box then runs from 64 with width 270 - 4 - 64 = 202. An empty
            ' caption takes no room, so the box starts at 0, and a control that is too narrow
            ' clamps the box width to 0.
            Dim intLeft As Integer = If(lblCaption.Text = String.Empty, 0, lblCaption.PreferredWidth + 4)
            lblCaption.Location = New Point(0, (txtFileName.Height - lblCaption.PreferredHeight) \ 2)
            btnBrowse.SetBounds(ClientSize.Width - btnBrowse.Width, 0, btnBrowse.Width, txtFileName.Height)
            txtFileName.SetBounds(intLeft, 0, Math.Max(0, btnBrowse.Left - 4 - intLeft), txtFileName.Height)
        End Sub

        Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
            Using dlg As New OpenFileDialog
                dlg.Title = OpenDialogTitle
                dlg.Filter = OpenDialogFilter
                dlg.CheckFileExists = CheckFileExists
                ' A non-empty FolderName wins; otherwise the dialog starts in whatever
                ' SwFile.FileSpecPath returns for the current FileName.
                dlg.InitialDirectory = If(FolderName <> String.Empty, FolderName, SwFile.FileSpecPath(FileName))
                dlg.FileName = System.IO.Path.GetFileName(FileName)
                ' Only an OK result changes FileName, which in turn raises FileNameChanged; a
                ' cancelled dialog leaves the name as it was.
                If dlg.ShowDialog(Me) = DialogResult.OK Then FileName = dlg.FileName
            End Using
        End Sub

        Private Sub txtFileName_TextChanged(sender As Object, e As EventArgs) Handles txtFileName.TextChanged
            RaiseEvent FileNameChanged(Me, e)
        End Sub

    End Class

End Namespace
