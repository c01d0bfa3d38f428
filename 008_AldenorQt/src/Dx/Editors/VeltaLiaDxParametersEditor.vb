#Region "Imports"

Imports System.ComponentModel

Imports Aldenor.Qt.DistributedX.Base

#End Region

Namespace Dx.Editors

    ''' <summary>
    ''' Editor for a VeltaLiaDxParameters shown as a multi-line text box.
    ''' </summary>
    Public Class VeltaLiaDxParametersEditor
        Inherits VeltaLiaDxEditor

#Region "Private Properties"

        Private WithEvents txtValue As TextBox
        Private WithEvents mvarDxParameters As VeltaLiaDxParameters
        Private intDefaultWidth As Integer = 100
        Private intMaxWidth As Integer = 270
        Private mvarReadOnly As Boolean
        Private mvarIsValidating As Boolean = False

#End Region

#Region "Constructors"

        Public Sub New(ByVal dxParameters As VeltaLiaDxParameters, ByVal boolReadOnly As Boolean)
            MyBase.New()
            Me.mvarDxParameters = dxParameters
            Me.txtValue = New System.Windows.Forms.TextBox
            mvarReadOnly = boolReadOnly
        End Sub

#End Region

#Region "Private Overrides and Implements"

        Public Overrides ReadOnly Property PropertyName() As String
            Get
                Return Me.mvarDxParameters.OwnerNodeProperty.PropertyDefintion.PropertyLabel
            End Get
        End Property

        Public Overrides Function RenderProperty() As System.Windows.Forms.Control

            If Me.mvarDxParameters.OwnerNodeProperty.PropertyDefintion.DontAllowUserEdit Or _
                mvarReadOnly Then Me.txtValue.Enabled = False

            ' Subs ResizeTextbox
            ' Setup Label lblStar
            pnlContainer.Dock = DockStyle.Fill
            Me.txtValue.Multiline = True
            ' Stored parameters are separated by ';' and shown one per line, so "a=1;b=2" becomes
            ' two lines.
            Me.txtValue.Text = Me.mvarDxParameters.Value.ToString.Replace(";", ControlChars.CrLf)
            Me.txtValue.ScrollBars = ScrollBars.Vertical
            Me.txtValue.Height = 100
            ' Anchored on the right, so the box keeps its 70-pixel gap for the star as the filled
            ' panel resizes.
            Me.txtValue.Width = Me.pnlContainer.Width - 70
            Me.txtValue.Anchor = System.Windows.Forms.AnchorStyles.Left Or _
                System.Windows.Forms.AnchorStyles.Top Or _
                System.Windows.Forms.AnchorStyles.Right

            ' This only places the star just right of the box.
            ResizeTextbox()

            InitializeLabel()
            Me.lblStar.Height = Me.txtValue.Height
            ' Cleared after the text is loaded above, so loading does not count as an edit.
            IsDirty = False

            ' Add custom controls to the container panel
            Me.pnlContainer.Controls.Add(Me.txtValue)
            Me.pnlContainer.Controls.Add(Me.lblStar)

            ' Return result
            Me.pnlContainer.Height = Me.txtValue.Height
            Return Me.pnlContainer


        End Function

        Private Sub ResizeTextbox()

            ' Text button
            ' Align with other property dx
            Me.lblStar.Location = New Global.System.Drawing.Point(Me.txtValue.Width + 2, 2)

        End Sub

        Public Overrides Function ValidateProperty() As String

            ' Pass all error checking functions here

            Dim strError As String = String.Empty

            ' Flag for the trial write below, so Property_ValueChanged does not reload the text
            ' box.
            Me.mvarIsValidating = True

            Dim strSave As String = Me.mvarDxParameters.Value

            ' Loads the trimmed text with its line breaks turned back into ';' separators.
            Me.mvarDxParameters.LoadFromObject(Me.txtValue.Text.Trim.Replace(ControlChars.CrLf, ";"))

            ' With an error, the star turns red and the trial value stays in the dx; otherwise the
            ' earlier value is put back.
            If Me.mvarDxParameters.ErrorMessage <> String.Empty Then
                strError = Me.mvarDxParameters.ErrorMessage
                Me.lblStar.ForeColor = Global.System.Drawing.Color.Red
            Else
                ' Set back to what the value was since this is not 
                '  a official save
                Me.mvarDxParameters.Value = strSave
            End If

            Me.mvarIsValidating = False

            Return strError

        End Function

        Public Overrides Function SaveProperty() As String
            ' Save property wihtout asking. This will allow the code
            '  in the save property chage to be fired in the entity
            '  text property chage

            ' Reset flag
            Me.Isdirty = False
            Me.lblStar.Visible = False

            ' The trimmed text is saved; the flag and star are cleared first, even if
            ' LoadFromObject returns an error.
            Return Me.mvarDxParameters.LoadFromObject(Me.txtValue.Text.Trim.Replace(ControlChars.CrLf, ";"))

        End Function

#End Region

#Region "Event Handlers"


        Private Sub txtValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles txtValue.KeyPress
            ' Enter asks the host to apply changes, and Handled keeps the key from being processed
            ' further.
            If e.KeyChar = Chr(13) Then
                Me.RaiseSuggestApplyChanges()
                e.Handled = True
            End If
        End Sub

        ' Prefix event handler name with variable name as per standards.
        ' No need for underscore in name, such as Private Sub btnSave_Click().  Instead, should use btnConnection_Click() if the
        '  variable name of the button changed to btnConnection, if it has a click handler.
        Public Overridable Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtValue.TextChanged

            ' Event handler for a textbox. Indicate isdirty when any change in the text happens and also if the value has changed
            If Not Me.mvarDxParameters.ToString.Equals(Me.txtValue.Text.Trim) Then
                ' The comparison uses trimmed text, so leading or trailing spaces alone do not
                ' mark the editor dirty.
                Me.Isdirty = True
                Me.RaisePropertyChanged()
            End If

        End Sub

        Public Overridable Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtValue.LostFocus

            ' Puts the caret back at the start when focus leaves.
            Me.txtValue.SelectionStart = 0
            ResizeTextbox()

        End Sub

        Public Overridable Sub Property_ValueChanged(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs) _
            Handles mvarDxParameters.ValueChanged

            ' Ignores the trial writes made by ValidateProperty.
            If mvarIsValidating Then Exit Sub

            ' Restore the value
            '  do not use value directly in case has invalid value
            '  since dont want to reload pristine value into grid
            '  only restoring dx and ctl str
            Me.txtValue.Text = Me.mvarDxParameters.Value.ToString.Replace(";", ControlChars.CrLf)
            ResizeTextbox()

        End Sub

#End Region

    End Class

End Namespace
