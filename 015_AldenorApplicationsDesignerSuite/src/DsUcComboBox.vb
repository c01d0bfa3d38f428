' A WinForms combo box filled from a string list whose enabled state can be tied to a
' DsUcCheckbox. Assigning EnablerCheckBox wires EnableMe to that box's CheckStateChanged. EnableMe
' copies Checked into Enabled when the text before the first "_" in the sender's name equals
' EnablerID. Width and enabled state are also reachable through the interface members MyWidth and
' IsEnabled.
Option Explicit On
Option Strict On
''' <summary>
''' Datenblatt: ComboBox
''' </summary>
''' <remarks>Schutzkontakt, Sprachtechnologie, Einbaulage, RF-Sender-Modul, Funk-Modus, Ethernet-Modul</remarks>
Public Class DsUcComboBox
    Inherits ComboBox
    Implements IDsUcControl

    Private mvarID As String = String.Empty
    Private mvarEnablerID As String = String.Empty
    ''' <summary>
    ''' Because this field is WithEvents, replacing the box moves the EnableMe subscription to the
    ''' new box, and Nothing removes it.
    ''' </summary>
    Private WithEvents mvarEnablerCheckBox As DsUcCheckbox

    ''' <summary>
    ''' The constructor does not fill this property, so it remains empty until assigned.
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


    ''' <summary>
    ''' An empty NameSuffix gives a Name of just the ID rather than "ID_".
    ''' </summary>
    Public Sub New(ByVal ID As String, ByVal NameSuffix As String, ByVal Text As String, ByVal Values As List(Of String), Optional ByVal Width As Integer = 75, Optional ByVal BoxStyle As ComboBoxStyle = ComboBoxStyle.DropDown, Optional ByVal AnchorStyle As AnchorStyles = AnchorStyles.Top)
        With Me
            If NameSuffix <> String.Empty Then
                .Name = String.Format("{0}_{1}", ID, NameSuffix)
            Else
                .Name = ID
            End If

            .Text = Text
            .Anchor = AnchorStyle
            .Height = 25
            .DropDownStyle = BoxStyle

            ' Values set to Nothing adds no items, and the given order and any duplicates are
            ' kept.
            If Values IsNot Nothing Then
                For Each value As String In Values
                    .Items.Add(value)
                Next
            End If

            ' Width <= 0 leaves the default width in place.
            If Width > 0 Then
                .Width = Width
            End If
        End With
    End Sub

    ''' <summary>
    ''' For example, with EnablerID "K7", a sender named "K7_chk" sets Enabled to its Checked value.
    ''' A sender named "K70_chk" yields "K70" and is ignored. Enabled stays unchanged until the
    ''' enabler's check state first changes.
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
