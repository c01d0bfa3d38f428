''' <summary>
''' Maps a node's folder to a free drive letter (SUBST), so programs can reach it by a short path.
''' </summary>
Public Class VeltaLiaFormMapDrive
    Inherits Form

    Friend WithEvents lblFolder As Label
    Friend WithEvents cbxDrive As ComboBox
    Friend WithEvents btnMap As Button
    Friend WithEvents btnCancel As Button

    ''' <summary>
    ''' Stays empty until Initialize runs, and btnMap_Click maps whatever path it holds.
    ''' </summary>
    Private mvarFolderPath As String = String.Empty

    Public Sub New()
        Me.lblFolder = New Label With {.Location = New Point(12, 12), .Size = New Size(396, 40)}
        ' DropDownList allows no typing, so only the listed free letters can be picked.
        Me.cbxDrive = New ComboBox With {.Location = New Point(12, 60), .Size = New Size(80, 21), .DropDownStyle = ComboBoxStyle.DropDownList}
        Me.btnMap = New Button With {.Text = "&Map", .Location = New Point(232, 96), .Size = New Size(84, 26)}
        Me.btnCancel = New Button With {.Text = "Cancel", .Location = New Point(324, 96), .Size = New Size(84, 26), .DialogResult = DialogResult.Cancel}
        Me.Controls.AddRange(New Control() {Me.lblFolder, Me.cbxDrive, Me.btnMap, Me.btnCancel})
        Me.Text = "Map Folder As Drive"
        Me.ClientSize = New Size(420, 134)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.AcceptButton = Me.btnMap
        Me.CancelButton = Me.btnCancel
        VeltaLiaGlobals.SetFormIconToStudioIcon(Me)
    End Sub

    ''' <summary>
    ''' Offers the free drive letters, the last free one selected.
    ''' </summary>
    Public Sub Initialize(ByVal strFolderPath As String)
        mvarFolderPath = strFolderPath
        Me.lblFolder.Text = "Map the folder '" & strFolderPath & "' to drive:"
        Me.cbxDrive.Items.Clear()
        ' Counts down from 26 to 3, and Chr(64 + n) turns 26 into "Z:" and 3 into "C:". A and B
        ' are never offered. Because the loop runs downward, index 0 holds the highest free
        ' letter, for example "Z:" when Z is free.
        For intDrive As Integer = 26 To 3 Step -1
            If Not SwDriveMappings.DriveInUse(intDrive) Then Me.cbxDrive.Items.Add(Chr(64 + intDrive) & ":")
        Next
        If Me.cbxDrive.Items.Count > 0 Then Me.cbxDrive.SelectedIndex = 0
        ' Map is disabled when no letter from C to Z is free, so btnMap_Click never runs with
        ' nothing selected.
        Me.btnMap.Enabled = (Me.cbxDrive.Items.Count > 0)
    End Sub

    Private Sub btnMap_Click(sender As Object, e As EventArgs) Handles btnMap.Click
        Dim strError As String = String.Empty
        ' AddSubstDrive reports failure through strError, not by an exception.
        SwDriveMappings.AddSubstDrive(CStr(Me.cbxDrive.SelectedItem), mvarFolderPath, strError)
        If strError <> String.Empty Then
            UI.Application.VeltaLiaMessageBox.ShowError("Unable to map the folder: " & strError)
            ' On failure the dialog stays open so another letter can be tried.
            Return
        End If
        ' DialogResult becomes OK only after the mapping succeeded, so callers can tell a mapped
        ' drive from Cancel.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
