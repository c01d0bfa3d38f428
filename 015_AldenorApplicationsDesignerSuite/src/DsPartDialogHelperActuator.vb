''' <summary>
''' Actuator dialog helper that adds a Hide Ground checkbox and two narrow Port 1 and Port 2
''' textboxes to the page 1 custom properties group box, keeping the checkbox in a field.
''' </summary>
Public Class DsPartDialogHelperActuator
   Inherits DsPartDialogHelper

	Public chkHideGround As CheckBox

	Public Sub New(ByVal frmPartProperties As frmDsPartProperties)
	   MyBase.New(frmPartProperties)
	End Sub

	Public Overrides Function CreateCustomPropertyControls() As String
		LayoutContainer = Page1CustomPropertiesGroupBox
      chkHideGround = AddCheckbox("chkHideGround", "Hide Ground")
      Dim txtPort1 As TextBox = AddLabeledTextbox("txtPort1", "Port 1:", 20)
	   Dim txtPort2 As TextBox = AddLabeledTextbox("txtPort2", "Port 2:", 20)

      Return String.Empty
   End Function

End Class
