' A WinForms list box filled from a string list, with single or multi selection chosen by a
' DsUcPointAltSelectType value, that a DsUcCheckbox can enable and disable. Setting
' EnablerCheckBox subscribes EnableMe to that box's CheckStateChanged. EnableMe then applies the
' box's Checked to Enabled when the first "_"-separated part of the box's name equals EnablerID.
Option Explicit On
Option Strict On
''' <summary>
''' Datenblatt: ListBox
''' </summary>
''' <remarks>Zielsteuerungstyp</remarks>
Public Class DsUcListBox
    Inherits ListBox
    Implements IDsUcControl

    Private mvarID As String = String.Empty
    Private mvarEnablerID As String = String.Empty
    ''' <summary>
    ''' This is a WithEvents field, so the handler moves with each assignment and Nothing removes
    ''' it.
    ''' </summary>
    Private WithEvents mvarEnablerCheckBox As DsUcCheckbox

    ''' <summary>
    ''' The constructor uses its ID argument only for Name and leaves this property empty.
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


    Public Sub New(ByVal ID As String, ByVal NameSuffix As String, ByVal Text As String, ByVal Values As List(Of String), Optional ByVal Width As Integer = 100, Optional ByVal AltSelectMode As DsUcPointAltSelectType = DsUcPointAltSelectType.SingleSelect, Optional ByVal AnchorStyle As AnchorStyles = AnchorStyles.Top)

        With Me
            .Name = String.Format("{0}_{1}", ID, NameSuffix)
            .Text = Text
            .Anchor = AnchorStyle

            ' Width <= 0 keeps the default width.
            If Width > 0 Then
                .Width = Width
            End If
            .Height = 25

            ' SingleSelect allows one selected item, and MultiSelect lets each click toggle an
            ' item. Any other value leaves the ListBox default, SelectionMode.One.
            Select Case AltSelectMode

                Case DsUcPointAltSelectType.SingleSelect
                    .SelectionMode = SelectionMode.One

                Case DsUcPointAltSelectType.MultiSelect
                    .SelectionMode = SelectionMode.MultiSimple
            End Select
        End With

        ' Items are added after the With block. Nothing adds no items, and duplicates are kept in
        ' the given order.
        If Values IsNot Nothing Then
            For Each value As String In Values
                Me.Items.Add(value)
            Next
        End If
    End Sub

    ''' <summary>
    ''' For example, a sender named "S1_chk" yields "S1", so only with EnablerID "S1" does Enabled
    ''' follow the check state. Enabled is not synchronised when the enabler is assigned, only on
    ''' its next change.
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
