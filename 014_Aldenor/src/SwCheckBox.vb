#Region " Imports "

Imports System.Windows.Forms

#End Region
Public Class SwCheckBox

#Region " Public Events "

#End Region

#Region " Properties "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Locks the box at boolState by setting it back on every change. Each call adds one more
    ''' handler and removes the handler for the opposite state.
    ''' </summary>
    Public Shared Sub LockCheckBoxState(cbx As CheckBox, boolState As Boolean)

        If boolState Then
            RemoveHandler cbx.CheckedChanged, AddressOf LockCheckBoxStateUnchecked_CheckedChanged
            AddHandler cbx.CheckedChanged, AddressOf LockCheckBoxStateChecked_CheckedChanged
        Else
            RemoveHandler cbx.CheckedChanged, AddressOf LockCheckBoxStateChecked_CheckedChanged
            AddHandler cbx.CheckedChanged, AddressOf LockCheckBoxStateUnchecked_CheckedChanged
        End If

    End Sub

#End Region

#Region " Private and Protected Methods "

    Private Shared Sub LockCheckBoxStateChecked_CheckedChanged(sender As Object, e As System.EventArgs)

        ' Sender is accepted as an argument to allow for multiple locked check boxes using a single event handler.

        Dim cbx As CheckBox
        cbx = CType(sender, CheckBox)
        ' Setting Checked to the value it already has raises no further CheckedChanged, so this
        ' does not recurse.
        cbx.Checked = True

    End Sub

    Private Shared Sub LockCheckBoxStateUnchecked_CheckedChanged(sender As Object, e As System.EventArgs)

        ' Sender is accepted as an argument to allow for multiple locked check boxes using a single event handler.

        Dim cbx As CheckBox
        cbx = CType(sender, CheckBox)
        cbx.Checked = False

    End Sub

#End Region

End Class
