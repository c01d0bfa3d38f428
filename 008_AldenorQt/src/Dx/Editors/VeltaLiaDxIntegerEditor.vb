#Region "Imports"

Imports System.ComponentModel

Imports Aldenor.Qt.DistributedX.Base

#End Region

Namespace Dx.Editors

    ''' <summary>
    ''' Editor for a VeltaLiaDxInteger shown in a NumericUpDown.
    ''' </summary>
    Public Class VeltaLiaDxIntegerEditor
        Inherits VeltaLiaDxEditor

#Region "Private Properties"

        Private WithEvents nudNumeric As System.Windows.Forms.NumericUpDown
        Private WithEvents mvarDxInteger As VeltaLiaDxInteger
        Private mvarReadOnly As Boolean
        Private mvarIsValidating As Boolean = False

#End Region

#Region "Constructors"

        Public Sub New(ByVal dxInteger As VeltaLiaDxInteger, ByVal boolReadOnly As Boolean)
            MyBase.New()
            Me.mvarDxInteger = dxInteger
            Me.nudNumeric = New System.Windows.Forms.NumericUpDown
            mvarReadOnly = boolReadOnly
        End Sub

#End Region

#Region "Private Overrides and Implements"

        Public Overrides ReadOnly Property PropertyName() As String
            Get
                Return Me.mvarDxInteger.OwnerNodeProperty.PropertyDefintion.PropertyLabel
            End Get
        End Property

        Public Overrides Function RenderProperty() As System.Windows.Forms.Control

            Dim finf As Aldenor.Qt.Node.Base.VeltaLiaNodePropertyFormatInfo = Me.mvarDxInteger.OwnerNodeProperty.PropertyDefintion.FormatInfo

            ' The range comes from the property format, but it is held within the Integer
            ' range whatever the format allows.
            Me.nudNumeric.Minimum = Math.Max(finf.MinimumValue, Integer.MinValue)
            Me.nudNumeric.Maximum = Math.Min(finf.MaximumValue, Integer.MaxValue)

            If Me.mvarDxInteger.OwnerNodeProperty.PropertyDefintion.DontAllowUserEdit Or _
                mvarReadOnly Then Me.nudNumeric.Enabled = False

            Me.nudNumeric.Text = Me.mvarDxInteger.Value.ToString

            ' Determine how wide 
            Me.nudNumeric.Width = CInt(Math.Max(6, Math.Min(10, Math.Log10(Convert.ToDouble(Me.nudNumeric.Maximum))))) * 10

            InitializeLabel()
            Me.lblStar.Location = New Global.System.Drawing.Point(Me.nudNumeric.Width + 2, 2)
            ' Cleared after the stored number is loaded above, so loading does not count as an
            ' edit.
            IsDirty = False

            ' Add custom controls to the container panel
            Me.pnlContainer.Controls.Add(Me.nudNumeric)
            Me.pnlContainer.Controls.Add(Me.lblStar)

            Me.pnlContainer.Height = Me.nudNumeric.Height

            ' Return result
            Return Me.pnlContainer

        End Function

        Public Overrides Function ValidateProperty() As String
            ' Pass all error checking functions here
            ' Set the datax value and check a flag
            Dim strError As String = String.Empty
            ' Validation writes the control value into the dx to read its ErrorMessage. The flag
            ' keeps Property_ValueChanged from reloading the control during this trial write.
            mvarIsValidating = True

            Dim intSave As Integer = Me.mvarDxInteger.Value
            Me.mvarDxInteger.Value = Me.nudNumeric.Value

            ' The earlier value is written back only when there is no error; with an error the
            ' trial value stays in the dx.
            If Me.mvarDxInteger.ErrorMessage <> String.Empty Then
                strError = Me.mvarDxInteger.ErrorMessage
            Else
                ' Set back to what the value was since this is not 
                '  a official save
                Me.mvarDxInteger.Value = intSave
            End If

            ' Reset validation flag
            mvarIsValidating = False

            ' Return result
            Return strError

        End Function

        Public Overrides Function SaveProperty() As String
            ' Save property wihtout asking. This will allow the code
            '  in the save property chage to be fired in the entity
            '  text property chage

            ' Reset flag
            Me.Isdirty = False

            ' The flag is cleared first; the ValueChanged handler then reloads the same number, so
            ' the control sees no difference.
            Me.mvarDxInteger.Value = Me.nudNumeric.Value

            Return String.Empty

        End Function

#End Region

#Region "Event Handlers"

        Private Sub nudNumeric_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
            Handles nudNumeric.KeyPress
            ' Enter asks the host to apply changes; Handled stops the key from being processed
            ' further.
            If e.KeyChar = Chr(13) Then
                Me.RaiseSuggestApplyChanges()
                e.Handled = True
            End If
        End Sub

        ' Prefix event handler name with variable name as per standards.
        ' No need for underscore in name, such as Private Sub btnSave_Click().  Instead, should use btnConnection_Click() if the
        '  variable name of the button changed to btnConnection, if it has a click handler.
        Protected Sub nudNumeric_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudNumeric.ValueChanged

            ' Event handler for a textbox. Indicate isdirty when any change in the text happens and also if the value has changed
            If CType(Me.mvarDxInteger.Value, Decimal) <> Me.nudNumeric.Value Then Me.Isdirty = True

        End Sub

        Protected Sub Property_ValueChanged(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs) Handles mvarDxInteger.ValueChanged

            ' Ignores the trial writes made by ValidateProperty.
            If mvarIsValidating Then Exit Sub

            ' Event handler triggered when specific property has value loaded by dx class

            ' Restore the value
            '  do not use value directly in case has invalid value
            '  since dont want to reload pristine value into grid
            '  only restoring dx and ctl str
            Me.nudNumeric.Text = Me.mvarDxInteger.Value.ToString

        End Sub

#End Region

    End Class

End Namespace
