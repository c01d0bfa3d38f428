' Presents an IPv4 address as four text boxes, one per octet, and exposes it both as dotted-quad
' text and as an eight-character hex string. Both properties treat an empty first box as "no
' address" and return an empty string, and the control's own Validating handler keeps that
' consistent by clearing the other boxes. Key presses are screened so each box only ever holds a
' number from 0 to 255, and per-box validation rewrites the text in parsed form. Any box's text
' change is re-raised as the control's single TextChanged event.
Imports Aldenor.Types

Partial Public Class VeltaLiaIpAddressMaskedEditControl

    ''' <summary>
    ''' Shadows the inherited event so subscribers hear about edits in any of the four octet boxes,
    ''' with the control itself as sender.
    ''' </summary>
    Public Shadows Event TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub IPAddressMaskedEditControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ' (Readonly)  text property
    Public Shadows Property [ReadOnly]() As Boolean
        Get
            ' Only the first box is read, relying on the setter keeping all four in step.
            Return txtOctet1.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            txtOctet1.ReadOnly = Value
            txtOctet2.ReadOnly = Value
            txtOctet3.ReadOnly = Value
            txtOctet4.ReadOnly = Value
        End Set
    End Property

    ' overriden Text property
    Public Overrides Property Text() As String
        Get
            ' Text is routed through DottedQuadValue, so setting Text parses a dotted address
            ' rather than storing raw text.
            Return DottedQuadValue
        End Get
        Set(ByVal Value As String)
            DottedQuadValue = Value
        End Set
    End Property

    Public Property DottedQuadValue() As String
        Get
            If txtOctet1.Text = String.Empty Then
                Return String.Empty
            End If
            Return SwInteger.Parse(Me.txtOctet1.Text, 0, "").ToString() & "." & SwInteger.Parse(Me.txtOctet2.Text, 0, "").ToString() & "." & SwInteger.Parse(Me.txtOctet3.Text, 0, "").ToString() & "." & SwInteger.Parse(Me.txtOctet4.Text, 0, "").ToString()
        End Get
        Set(ByVal Value As String)
            ' All four boxes are cleared first, so a short input leaves the trailing octets empty;
            ' e.g. "10.0.300" gives 10, 0, 0 and an empty fourth box, since 300 is out of range
            ' and becomes 0.
            Dim Octet As Integer
            Dim Index As Integer
            Dim IpAddressOctets() As String
            Dim IpOctetCount As Integer
            Dim TextBoxes(3) As TextBox

            TextBoxes(0) = txtOctet1
            TextBoxes(1) = txtOctet2
            TextBoxes(2) = txtOctet3
            TextBoxes(3) = txtOctet4
            For Index = 0 To 3
                TextBoxes(Index).Text = String.Empty
            Next

            If Value.Trim <> String.Empty Then
                IpAddressOctets = Value.Split(New Char() {"."c})
                ' Math.Min caps the loop at four parts, so "1.2.3.4.5" ignores the fifth.
                For IpOctetCount = 0 To Math.Min(3, IpAddressOctets.Length - 1)
                    Octet = SwInteger.Parse(IpAddressOctets(IpOctetCount), 0, "")
                    If Octet < 0 OrElse Octet > 255 Then
                        Octet = 0
                    End If
                    TextBoxes(IpOctetCount).Text = Octet.ToString
                Next
            End If
        End Set
    End Property

    Public Property HexStringValue() As String
        Get
            If txtOctet1.Text = String.Empty Then
                Return String.Empty
            End If
            Return SwString.StrHex(SwInteger.Parse(txtOctet1.Text, 0, ""), 2) & SwString.StrHex(SwInteger.Parse(txtOctet2.Text, 0, ""), 2) & SwString.StrHex(SwInteger.Parse(txtOctet3.Text, 0, ""), 2) & SwString.StrHex(SwInteger.Parse(txtOctet4.Text, 0, ""), 2)
        End Get
        Set(ByVal Value As String)
            Dim Index As Integer
            Dim IpOctetCount As Integer
            Dim IpOctet As String
            Dim IpOctetHex As Integer
            Dim TextBoxes(3) As TextBox

            TextBoxes(0) = txtOctet1
            TextBoxes(1) = txtOctet2
            TextBoxes(2) = txtOctet3
            TextBoxes(3) = txtOctet4
            For Index = 0 To 3
                TextBoxes(Index).Text = String.Empty
            Next

            ' Each octet is taken as two characters at positions 1, 3, 5 and 7, so a shorter
            ' string yields fewer or partial pairs.
            If Value.Trim <> String.Empty Then
                For IpOctetCount = 0 To 3
                    IpOctet = Mid(Value, IpOctetCount * 2 + 1, 2)
                    IpOctetHex = SwString.StrFromHex(IpOctet, 0)
                    TextBoxes(IpOctetCount).Text = IpOctetHex.ToString()
                Next
            End If
        End Set
    End Property

    Private Sub txtOctet_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOctet1.KeyPress, txtOctet2.KeyPress, txtOctet3.KeyPress, txtOctet4.KeyPress
        Dim Txt As TextBox
        Dim sResultingString As String
        Dim iValue As Integer

        Txt = DirectCast(sender, TextBox)
        ' The candidate text is what the box would hold if the key were accepted, so range checks
        ' see the whole new number; e.g. typing "6" after "25" gives "256" and the key is
        ' rejected.
        sResultingString = OnKeyPressResultingText(Txt, e)

        ' Control characters such as backspace always pass, letting the user delete freely.
        If Not e.Handled AndAlso Not Char.IsControl(e.KeyChar) Then
            ' Integer.MinValue is passed as the second argument and then treated as the rejection
            ' marker, so any key producing a non-number is blocked.
            iValue = SwInteger.Parse(sResultingString, Integer.MinValue, "")
            If iValue = Integer.MinValue OrElse iValue < 0 Or iValue > 255 Then
                e.Handled = True
            End If
        End If
    End Sub

    Public Shared Function OnKeyPressResultingText(ByVal txt As TextBox, ByVal e As KeyPressEventArgs) As String
        Dim KeyChar As Char

        KeyChar = e.KeyChar
        ' Backspace and delete (127) return the current text unchanged, since this function does
        ' not model removal.
        If KeyChar = ControlChars.Back Then
            Return txt.Text
        ElseIf KeyChar = ChrW(127) Then
            Return txt.Text
        End If
        ' The typed character replaces the current selection: with "25", selection start 1 and
        ' length 1, typing "0" gives "2" & "0" & "" = "20".
        Return SwString.StrLeft(txt.Text, txt.SelectionStart) & e.KeyChar & Mid(txt.Text, txt.SelectionStart + txt.SelectionLength + 1)
    End Function

    Private Sub txtOctet_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtOctet1.Validating, txtOctet2.Validating, txtOctet3.Validating, txtOctet4.Validating
        Dim Txt As TextBox
        Dim sTrimmedText As String

        Txt = DirectCast(sender, TextBox)
        sTrimmedText = Txt.Text.Trim
        If sTrimmedText <> String.Empty Then
            ' Rewrites the box as the parsed number's own string form; whitespace-only text
            ' becomes empty instead.
            Txt.Text = SwInteger.Parse(Txt.Text, 0, "").ToString
        Else
            Txt.Text = String.Empty
        End If
    End Sub

    Private Sub txtOctet_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOctet1.TextChanged, txtOctet2.TextChanged, txtOctet3.TextChanged, txtOctet4.TextChanged
        RaiseEvent TextChanged(Me, New System.EventArgs())
    End Sub

    Private Sub VeltaLiaIpAddressMaskedEditControl_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        ' An empty first octet means no address, so the remaining boxes are cleared to match what
        ' the getters report.
        If txtOctet1.Text.Trim = String.Empty Then
            txtOctet2.Text = String.Empty
            txtOctet3.Text = String.Empty
            txtOctet4.Text = String.Empty
        End If
    End Sub

End Class
