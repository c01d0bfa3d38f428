' Shows a caption, a folder path box, a browse button and an optional Clear button in one row, and
' lets the user pick the path through a folder dialog. The box is read-only unless
' EnableFolderNameEdit is set. The text box holds the folder name. The FolderName setter wraps its
' write in the mvarSettingFolderName flag, so assignments made in code do not raise
' FolderNameChanged. Browse, Clear and typing write the box directly, so those user actions do
' raise it. Buttons are placed from the right edge with Clear outermost, and the box takes the
' width that is left.
Imports System.Windows.Forms
Imports System.Drawing

Namespace Aldenor.IO

    ''' <summary>
    ''' Caption, folder box, Browse button and an optional Clear button; Browse opens a folder dialog
    ''' at FolderName, or DefaultRootFolderName when it is empty. FolderNameChanged is raised when the user changes it.
    ''' </summary>
    <System.ComponentModel.DefaultEvent("FolderNameChanged")>
    Public Class FolderNameBrowser
        Inherits UserControl

        Public Event FolderNameChanged(sender As Object, e As EventArgs)

        Private lblCaption As New Label With {.AutoSize = True}
        ''' <summary>
        ''' Starts read-only, so by default a path can only come from Browse, Clear or code.
        ''' </summary>
        Private WithEvents txtFolderName As New TextBox With {.ReadOnly = True}
        Private WithEvents btnBrowse As New Button With {.Text = "...", .Width = 30}
        ''' <summary>
        ''' Hidden until ShowClearButton turns it on; while hidden it takes no room in OnLayout.
        ''' </summary>
        Private WithEvents btnClear As New Button With {.Text = "Clear", .Width = 50, .Visible = False}

        ''' <summary>
        ''' True only while the FolderName setter writes the box; the TextChanged handler checks it
        ''' to tell changes made in code from changes made by the user.
        ''' </summary>
        Private mvarSettingFolderName As Boolean

        Public Property OpenDialogTitle As String = "Select Folder"
        Public Property DefaultRootFolderName As String = String.Empty

        Public Sub New()
            Controls.AddRange(New Control() {lblCaption, txtFolderName, btnBrowse, btnClear})
            Height = Math.Max(txtFolderName.PreferredHeight, btnBrowse.Height)
        End Sub

        Public Property LabelText As String
            Get
                Return lblCaption.Text
            End Get
            Set(value As String)
                lblCaption.Text = value
                PerformLayout()
            End Set
        End Property

        Public Property FolderName As String
            Get
                Return txtFolderName.Text
            End Get
            Set(value As String)
                mvarSettingFolderName = True
                txtFolderName.Text = value
                mvarSettingFolderName = False
            End Set
        End Property

        Public Property EnableFolderNameEdit As Boolean
            Get
                Return Not txtFolderName.ReadOnly
            End Get
            Set(value As Boolean)
                txtFolderName.ReadOnly = Not value
            End Set
        End Property

        Public Property BrowseButtonText As String
            Get
                Return btnBrowse.Text
            End Get
            Set(value As String)
                btnBrowse.Text = value
                ' Widens the button to fit its caption plus 12 pixels of padding, never below the
                ' default 30; for example, text measuring 50 pixels gives a width of 62.
                btnBrowse.Width = Math.Max(30, TextRenderer.MeasureText(value, btnBrowse.Font).Width + 12)
                PerformLayout()
            End Set
        End Property

        Public Property ShowClearButton As Boolean
            Get
                Return btnClear.Visible
            End Get
            Set(value As Boolean)
                btnClear.Visible = value
                PerformLayout()
            End Set
        End Property

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            Dim intLeft As Integer = If(lblCaption.Text = String.Empty, 0, lblCaption.PreferredWidth + 4)
            ' This is the right edge still free for buttons, and it moves left as each button is
            ' placed. Example: with a width of 300 and Clear shown (50 wide), Clear sits at 250. A
            ' 2-pixel gap leaves intRight at 248, so Browse sits at 218 and the box ends 4 pixels
            ' before it, at 214.
            Dim intRight As Integer = ClientSize.Width
            lblCaption.Location = New Point(0, (txtFolderName.Height - lblCaption.PreferredHeight) \ 2)
            If btnClear.Visible Then
                intRight -= btnClear.Width
                btnClear.SetBounds(intRight, 0, btnClear.Width, txtFolderName.Height)
                intRight -= 2
            End If
            btnBrowse.SetBounds(intRight - btnBrowse.Width, 0, btnBrowse.Width, txtFolderName.Height)
            txtFolderName.SetBounds(intLeft, 0, Math.Max(0, btnBrowse.Left - 4 - intLeft), txtFolderName.Height)
        End Sub

        Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
            Using dlg As New FolderBrowserDialog
                dlg.Description = OpenDialogTitle
                ' Starts the dialog at the current folder, or at DefaultRootFolderName when the
                ' box is empty.
                dlg.SelectedPath = If(FolderName <> String.Empty, FolderName, DefaultRootFolderName)
                ' Writes the box rather than FolderName, so a picked folder raises
                ' FolderNameChanged; a cancelled dialog changes nothing.
                If dlg.ShowDialog(Me) = DialogResult.OK Then txtFolderName.Text = dlg.SelectedPath
            End Using
        End Sub

        Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
            ' Also writes the box directly, bypassing the flag, so clearing counts as a user
            ' change.
            txtFolderName.Text = String.Empty
        End Sub

        Private Sub txtFolderName_TextChanged(sender As Object, e As EventArgs) Handles txtFolderName.TextChanged
            If Not mvarSettingFolderName Then RaiseEvent FolderNameChanged(Me, e)
        End Sub

    End Class

End Namespace
