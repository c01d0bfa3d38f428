#Region "Imports"

Imports System.ComponentModel

Imports Aldenor.Qt.DistributedX.Base

#End Region

Namespace Dx.Editors

    ''' <summary>
    ''' Editor for a VeltaLiaDxIpAddress shown in a masked dotted-quad box.
    ''' </summary>
    Public Class VeltaLiaDxIpAddressEditor
        Inherits VeltaLiaDxEditor

#Region "Private Properties"

        Private WithEvents ipeValue As Applications.DesignerSuite.VeltaLiaIpAddressMaskedEditControl
        Private WithEvents mvarDxIpAddress As VeltaLiaDxIpAddress
        Private mvarReadOnly As Boolean

#End Region

#Region "Constructors"

        Public Sub New(ByVal dxIpAddress As VeltaLiaDxIpAddress, ByVal boolReadOnly As Boolean)
            MyBase.New()
            Me.mvarDxIpAddress = dxIpAddress
            Me.ipeValue = New Applications.DesignerSuite.VeltaLiaIpAddressMaskedEditControl
            mvarReadOnly = boolReadOnly
        End Sub

#End Region

#Region "Private Overrides and Implements"

        Public Overrides ReadOnly Property PropertyName() As String
            Get
                Return Me.mvarDxIpAddress.OwnerNodeProperty.PropertyDefintion.PropertyLabel
            End Get
        End Property

        Public Overrides Function RenderProperty() As System.Windows.Forms.Control

            If Me.mvarDxIpAddress.OwnerNodeProperty.PropertyDefintion.DontAllowUserEdit Or _
                mvarReadOnly Then Me.ipeValue.ReadOnly = True

            Me.ipeValue.DottedQuadValue = Me.mvarDxIpAddress.Value

            Me.pnlContainer.Width = Me.ipeValue.Width + 10
            Me.lblStar.Location = New Global.System.Drawing.Point(Me.ipeValue.Width + 2, 2)
            InitializeLabel()
            Me.lblStar.Height = Me.ipeValue.Height
            ' Cleared after the stored address is loaded above, so loading does not count as an
            ' edit.
            IsDirty = False

            ' Add custom controls to the container panel
            Me.pnlContainer.Controls.Add(Me.ipeValue)
            Me.pnlContainer.Controls.Add(Me.lblStar)

            Me.pnlContainer.Height = Me.ipeValue.Height

            ' Return result
            Return Me.pnlContainer

        End Function

        ''' <summary>
        ''' No checks here; this always reports no error.
        ''' </summary>
        Public Overrides Function ValidateProperty() As String
            ' Pass all error checking functions here
            Return String.Empty
        End Function

        ''' <summary>
        ''' The flag and star are cleared before the load, even when LoadFromObject returns an error
        ''' message.
        ''' </summary>
        Public Overrides Function SaveProperty() As String
            ' Save property wihtout asking. This will allow the code
            '  in the save property chage to be fired in the entity
            '  text property chage

            ' Reset flag
            Me.Isdirty = False
            Me.lblStar.Visible = False

            ' The string returned by LoadFromObject is passed on as the save result.
            Return Me.mvarDxIpAddress.LoadFromObject(Me.ipeValue.DottedQuadValue)

        End Function

#End Region

#Region "Event Handlers"

        ' Prefix event handler name with variable name as per standards.
        ' No need for underscore in name, such as Private Sub btnSave_Click().  Instead, should use btnConnection_Click() if the
        '  variable name of the button changed to btnConnection, if it has a click handler.
        Public Overridable Sub ipeValue_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ipeValue.TextChanged

            ' Event handler for a textbox. Indicate isdirty when any change in the text happens and also if the value has changed
            If Not Me.mvarDxIpAddress.ToString.Equals(Me.ipeValue.DottedQuadValue) Then
                ' Only text that differs from the stored address marks the editor dirty and raises
                ' PropertyChanged; typing the stored address back does not clear the flag.
                Me.Isdirty = True
                Me.RaisePropertyChanged()
            End If

        End Sub

#End Region

    End Class

End Namespace
