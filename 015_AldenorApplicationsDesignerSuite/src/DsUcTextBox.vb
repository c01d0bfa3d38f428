' A WinForms text box with preset text and horizontal alignment whose enabled state can be driven
' by a DsUcCheckbox. EnablerCheckBox is a WithEvents field, so assigning it wires EnableMe to that
' box's CheckStateChanged. EnableMe takes the sender's name up to the first "_" and, when it
' equals EnablerID, sets Enabled to the box's Checked.
Option Explicit On
Option Strict On
''' <summary>
''' Datenblatt: Textbox
''' </summary>
''' <remarks>Benutzerdefinierter Text sowie WLAN-Schlüssel</remarks>
Public Class DsUcTextBox
    Inherits TextBox
    Implements IDsUcControl


    Private mvarID As String = String.Empty
    Private mvarEnablerID As String = String.Empty
    ''' <summary>
    ''' Replacing or clearing this box moves or removes the EnableMe subscription automatically.
    ''' </summary>
    Private WithEvents mvarEnablerCheckBox As DsUcCheckbox
    ''' <summary>
    ''' This property stays empty until assigned, because the constructor uses its ID only for Name.
    ''' </summary>
    Public Property ID() As String Implements IDsUcControl.ID
        Set(ByVal value As String)
            mvarID = value
        End Set
        Get
            Return mvarID
        End Get
    End Property

    Public WriteOnly Property EnablerID() As String Implements IDsUcControl.EnablerID
        Set(ByVal value As String)
            mvarEnablerID = value
        End Set
    End Property

    Public Property EnablerCheckBox As DsUcCheckbox Implements IDsUcControl.EnablerCheckBox
        Set(ByVal value As DsUcCheckbox)
            mvarEnablerCheckBox = value
        End Set
        Get
            Return mvarEnablerCheckBox
        End Get
    End Property

    Public WriteOnly Property IsEnabled() As Boolean Implements IDsUcControl.IsEnabled
        Set(value As Boolean)
            Me.Enabled = value
        End Set
    End Property

    Public Property MyWidth As Integer Implements IDsUcControl.MyWidth
        Set(value As Integer)
            Me.Width = value
        End Set
        Get
            Return Me.Width
        End Get
    End Property

    Public Sub New(ID As String, ByVal NameSuffix As String, ByVal Text As String, ByVal TextAlign As HorizontalAlignment, Optional ByVal Width As Integer = 100, Optional ByVal Anchor As AnchorStyles = AnchorStyles.None)

        With Me
            .Name = String.Format("{0}_{1}", ID, NameSuffix)
            .Text = Text
            .TextAlign = TextAlign
            .Anchor = Anchor

            ' Width <= 0 keeps the default width of the text box.
            If Width > 0 Then
                .Width = Width
            End If
        End With
    End Sub

    ''' <summary>
    ''' With EnablerID "T2", a sender named "T2_chk" enables or disables this box. Names whose first
    ''' segment differs are ignored, and Enabled is untouched until the enabler's state first
    ''' changes.
    ''' </summary>
    Public Sub EnableMe(ByVal sender As Object, ByVal e As EventArgs) Handles mvarEnablerCheckBox.CheckStateChanged
        Dim chkEnabler As CheckBox = DirectCast(sender, CheckBox)

        Dim EnablerControlName As String = String.Empty
        Dim arr() As String = chkEnabler.Name.Split("_"c)
        EnablerControlName = arr(0)

        If (mvarEnablerID.Equals(EnablerControlName)) Then
            Me.Enabled = chkEnabler.Checked
        End If
    End Sub
End Class
