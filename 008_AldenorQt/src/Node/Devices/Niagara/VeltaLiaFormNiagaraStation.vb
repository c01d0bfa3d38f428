' A small fixed-size dialog for working with one device's station manager. Initialize must run
' before the form is used, because every handler reads mvarDevice. After each button's action,
' ShowState reads IsLoaded, IsDirty and StationName again, so the label and the Save and Unload
' buttons show the manager's state after that action. Saving is handed to a modal save dialog with
' the fixed file name config.xml.
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.UI.Application

Namespace Node.Devices.Niagara
''' <summary>
''' The station of one Niagara device: load its config.xml into the station manager, save it
''' (VeltaLiaFormNiagaraStationSave) and unload it. One window per device, kept on the device.
''' </summary>
Public Class VeltaLiaFormNiagaraStation
    Inherits Form

    Friend WithEvents lblStatus As Label
    Friend WithEvents btnLoad As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnUnload As Button
    Friend WithEvents btnClose As Button

    Private mvarDevice As VeltaLiaNiagaraDeviceNode

    Public Sub New()
        Me.lblStatus = New Label With {.Location = New Point(12, 12), .Size = New Size(396, 48)}
        Me.btnLoad = New Button With {.Text = "&Load Station", .Location = New Point(12, 72), .Size = New Size(92, 26)}
        Me.btnSave = New Button With {.Text = "&Save Station...", .Location = New Point(112, 72), .Size = New Size(100, 26)}
        Me.btnUnload = New Button With {.Text = "&Unload", .Location = New Point(220, 72), .Size = New Size(92, 26)}
        Me.btnClose = New Button With {.Text = "Close", .Location = New Point(320, 72), .Size = New Size(88, 26)}
        Me.Controls.AddRange(New Control() {Me.lblStatus, Me.btnLoad, Me.btnSave, Me.btnUnload, Me.btnClose})
        Me.ClientSize = New Size(420, 110)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        VeltaLiaGlobals.SetFormIconToStudioIcon(Me)
    End Sub

    Public Sub Initialize(ByVal qtNode As VeltaLiaNode)
        ' CType throws if the node is not a VeltaLiaNiagaraDeviceNode, so only device nodes of
        ' that type can open this window.
        mvarDevice = CType(qtNode, VeltaLiaNiagaraDeviceNode)
        Me.Text = "Niagara Station - " & mvarDevice.Name.Value
        ShowState()
    End Sub

    Private Sub ShowState()
        Dim mgr As VeltaLiaNiagaraStationManager = mvarDevice.StationManager
        If mgr.IsLoaded Then
            Me.lblStatus.Text = "Station '" & mgr.StationName & "' is loaded" & If(mgr.IsDirty, " and has unsaved changes.", ".")
        Else
            Me.lblStatus.Text = "No station is loaded."
        End If
        ' Save and Unload are disabled while nothing is loaded, so their handlers run only when a
        ' station is loaded.
        Me.btnSave.Enabled = mgr.IsLoaded
        Me.btnUnload.Enabled = mgr.IsLoaded
    End Sub

    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        Dim strError As String = mvarDevice.StationManager.LoadStation()
        ' LoadStation signals failure by returning a non-empty message, and an empty string means
        ' success. The state is refreshed in both cases.
        If strError <> String.Empty Then VeltaLiaMessageBox.ShowError(strError)
        ShowState()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim frm As New VeltaLiaFormNiagaraStationSave
        frm.Initialize(mvarDevice, "config.xml")
        frm.ShowDialog(Me)
        ' The state is refreshed after the modal dialog closes, whether or not anything was saved,
        ' so the unsaved-changes text stays current.
        ShowState()
    End Sub

    Private Sub btnUnload_Click(sender As Object, e As EventArgs) Handles btnUnload.Click
        mvarDevice.StationManager.UnloadStation()
        ShowState()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Hiding keeps the form and its device reference for the next time it is shown.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The window is kept on the device, so closing only hides it.
    ''' </summary>
    Private Sub VeltaLiaFormNiagaraStation_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only closes started by the user are cancelled. Other close reasons, such as the
        ' application exiting, let the form close normally.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

End Class
End Namespace
