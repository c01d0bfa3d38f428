' Shows a set of choices as radio buttons laid out left to right inside a group box, and lets the
' selection be read or set by button name or by position. Each button is named from the given ID
' plus its index in the value list, and the name-based lookups rely on that scheme. Enabling
' follows an assigned enabler checkbox: its CheckStateChanged event reaches EnableMe, which acts
' only when the prefix of the checkbox's name matches EnablerID.
Imports System.Windows.Forms

Public Class DsUcRadioButtons
    Inherits GroupBox
    Implements IDsUcControl

    Private mvarID As String = String.Empty
    Public Property ID As String Implements IDsUcControl.ID
        Set(value As String)
            mvarID = value
        End Set
        Get
            Return mvarID
        End Get
    End Property

    Private mvarEnablerID As String = String.Empty
    Public WriteOnly Property EnablerID As String Implements IDsUcControl.EnablerID
        Set(value As String)
            mvarEnablerID = value
        End Set
    End Property

    ' This control cannot always control its enabling/disabling.
    ' If it is being used in ucPropertiesPanel or another collection control then
    ' that collection control must do it
    Private WithEvents mvarEnablerCheckBox As DsUcCheckbox
    Public Property EnablerCheckBox As DsUcCheckbox Implements IDsUcControl.EnablerCheckBox
        Set(value As DsUcCheckbox)
            mvarEnablerCheckBox = value
        End Set
        Get
            Return mvarEnablerCheckBox
        End Get
    End Property

    Public WriteOnly Property IsEnabled As Boolean Implements IDsUcControl.IsEnabled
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

    Public ReadOnly Property IsSelectedByID(RadioButtonID As String) As Boolean
        Get
            Dim matches() As Control = Me.Controls.Find(RadioButtonID, True)
            If matches.Length = 0 Then Return False
            Dim rb As RadioButton = matches(0)
            If Not rb Is Nothing Then Return rb.Checked

            Return Nothing
        End Get
    End Property

    Public Property SelectedID As String
        Get
            Dim oRtn As String = String.Empty
            ' Every child is treated as a RadioButton. If none is checked, the result is an empty
            ' string.
            For Each itm As RadioButton In Controls
                If itm.Checked Then oRtn = itm.Name
            Next
            Return oRtn
        End Get
        Set(value As String)
            For Each itm As RadioButton In Me.Controls
                If itm.Name = value Then
                    itm.Checked = True
                End If
            Next
        End Set
    End Property

    Public Property SelectedIndex As Integer
        Get
            ' -1 means no button is checked. The index is the position in Controls, which follows
            ' the order of Values because the buttons are added in that order.
            Dim oRtn As Integer = -1
            For Each itm As RadioButton In Controls
                If itm.Checked Then oRtn = Me.Controls.IndexOf(itm)
            Next
            Return oRtn
        End Get
        Set(value As Integer)
            ' Checking one button unchecks its siblings in the same container. An index with no
            ' matching button changes nothing.
            For Each itm As RadioButton In Me.Controls
                If Me.Controls.IndexOf(itm) = value Then
                    itm.Checked = True
                End If
            Next
        End Set
    End Property

    Public Sub New(ID As String, Title As String, NameSuffix As String, Values As List(Of String), Optional DisplayTitle As Boolean = False)
        Dim leftPos As Integer = 10
        For Each s As String In Values
            Dim rb As New RadioButton
            With rb
                ' For ID "Size" and values {"S","M"}, this gives RadioButton_Size_0 and
                ' RadioButton_Size_1, and the first one starts checked.
                .Name = String.Format("RadioButton_{0}_{1}", ID, Values.IndexOf(s))
                .Text = s
                If Values.IndexOf(s) = 0 Then
                    .Checked = True
                Else
                    .Checked = False
                End If
                .Top = 10
                .Left = leftPos
                .AutoSize = True
            End With
            Me.Controls.Add(rb)
            ' Each button starts 10 pixels after the previous button's auto-sized width, so widths
            ' of 40 and 50 place the buttons at left positions 10 and 60.
            leftPos = leftPos + rb.Width + 10
        Next
        Me.Name = String.Format("RadioButtonGroup_{0}_{1}", ID, NameSuffix)
        ' ID becomes the full group name, for example RadioButtonGroup_Size_Main, not the ID
        ' argument.
        mvarID = Me.Name
        If DisplayTitle Then
            Me.Text = Title
        End If
        Me.Anchor = AnchorStyles.Top
    End Sub

    Public Sub EnableMe(sender As Object, e As EventArgs) Handles mvarEnablerCheckBox.CheckStateChanged
        Dim chkEnabler As CheckBox = sender
        ' Only the text before the first underscore of the checkbox name is compared, so a
        ' checkbox named "Opt1_chk" matches an EnablerID of "Opt1".
        Dim chkboxID As String = chkEnabler.Name.Split("_")(0)

        If mvarEnablerID.Equals(chkboxID) Then
            Me.Enabled = chkEnabler.Checked
        End If
    End Sub

End Class
