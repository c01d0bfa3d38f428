' Form input helpers: a key-state query through user32 GetKeyState, and validators for date text
' boxes and required controls. Each validator has a form that returns an error message, empty when
' valid. An ErrorProvider form shows that message on the control and returns True when there is an
' error. The first date overload instead shows a message box and returns True when the input is
' valid.
Imports System.Windows.Forms
Namespace Aldenor.Windows.Forms
Public Class SwWinFormUtilities

  Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Short

  ''' <summary>
  ''' Return True if the Key is pressed
  ''' </summary>
  Public Shared Function IsKeyPressed(intKey As Integer) As Boolean
    ' The GetKeyState result is ANDed with KEY_MASK_KEYDOWN, and any set bit counts as pressed.
    Return (GetKeyState(intKey) And (KEY_MASK_KEYDOWN)) <> 0
  End Function
  Private Const KEY_MASK_KEYDOWN = 128


  Public Shared Function ValidateTextboxDate(ByVal txtBox As TextBox, ByVal strFieldDesc As String) As Boolean
    ' The trimmed text is written back to the box. Blank text is accepted here, and a valid date
    ' is rewritten as the current culture's short date.
    txtBox.Text = Trim(txtBox.Text)
    If txtBox.Text = "" Then Return True
    If Not IsDate(txtBox.Text) Then
      MsgBox("Please enter a valid " & strFieldDesc, MsgBoxStyle.Exclamation, "Invalid Date")
      txtBox.Focus()
      Return False
    Else
      txtBox.Text = CDate(txtBox.Text).ToShortDateString()
    End If
    Return True
  End Function

  Public Shared Function ValidateTextboxDate(
    txtBox As TextBox, boolRequired As Boolean) As String
    ' Return an empty string if the Input is Valid
    txtBox.Text = Trim(txtBox.Text)
    If txtBox.Text = "" Then
      If boolRequired Then
        Return "You must enter a date value"
      Else
        Return String.Empty
      End If
    End If
    If Not IsDate(txtBox.Text) Then
      Return "This date value is not valid"
    End If
    txtBox.Text = CDate(txtBox.Text).ToShortDateString()
    Return String.Empty
  End Function

  Public Shared Function ValidateTextboxDate(ep As ErrorProvider,
    txtBox As TextBox, boolRequired As Boolean) As Boolean
    Dim strError = SwWinFormUtilities.ValidateTextboxDate(txtBox, boolRequired)
    ' An empty message clears any error shown on the box.
    ep.SetError(txtBox, strError)
    Return strError <> ""
  End Function

  Public Shared Function ValidateControlRequired(ctl As Control) As String
    ' Return an empty string if the Input is Valid
    If ctl.Text = "" Then
      Return "You must enter a value"
    Else
      Return String.Empty
    End If
  End Function

  Public Shared Function ValidateControlRequired(ep As ErrorProvider, ctl As Control) As Boolean
    Dim strError = SwWinFormUtilities.ValidateControlRequired(ctl)
    ep.SetError(ctl, strError)
    Return strError <> ""
  End Function

  Public Shared Function ValidateControlRequired(ddl As SwMultiColumnDropDownList) As String
    ' Return an empty string if the Input is Valid
    If ddl.Value = "" Then
      Return "You must enter a value"
    Else
      Return String.Empty
    End If
  End Function

  Public Shared Function ValidateControlRequired(ep As ErrorProvider, ddl As SwMultiColumnDropDownList) As Boolean
    Dim strError = SwWinFormUtilities.ValidateControlRequired(ddl)
    ep.SetError(ddl, strError)
    Return strError <> ""
  End Function
End Class
End Namespace
