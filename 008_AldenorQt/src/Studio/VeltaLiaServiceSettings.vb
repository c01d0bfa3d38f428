' Holds the studio service's settings and the small types the service and the studio's update
' windows use. LoadFromXml deserializes a fresh object and copies its public properties onto the
' existing instance, so callers holding that instance see the new values. The automation helper
' takes a launch-command object and carries out its cloud function: it copies a file between the
' server and a temporary location, and for a change made in the cloud it also advances the file's
' database row. Failures surface as VeltaLiaStudioServiceException. The update classes run the
' network-folder updater and show or store whether updates are checked at start-up.
Imports System.Xml.Serialization

' The settings of the studio's Windows service, kept as XML at ServiceSettingsXmlFilePath.

Partial Public Class VeltaLiaServiceSettings
    ''' <summary>
    ''' These initializers are the values used when the XML file is missing or cannot be read, and
    ''' when an element is absent from the file.
    ''' </summary>
    Public Property MobileWebServiceIpAddress As String = "127.0.0.1"
    Public Property MobileWebServicePort As Integer = 8080

    ''' <summary>
    ''' strError is only assigned on failure, so the caller has to pass it in empty to tell success
    ''' from failure.
    ''' </summary>
    Public Sub LoadFromXml(strPath As String, ByRef strError As String)
        If Not Global.System.IO.File.Exists(strPath) Then
            strError = "The service settings file '" & strPath & "' was not found."
            Exit Sub
        End If
        Try
            Dim loaded As VeltaLiaServiceSettings
            Using stream As New Global.System.IO.FileStream(strPath, Global.System.IO.FileMode.Open, Global.System.IO.FileAccess.Read)
                ' XmlSerializer runs the constructor, so any property absent from the file keeps
                ' its initializer in the loaded object, and that default is then copied over the
                ' current value. Example: a file with only the address resets the port to 8080.
                loaded = DirectCast(New XmlSerializer(GetType(VeltaLiaServiceSettings)).Deserialize(stream), VeltaLiaServiceSettings)
            End Using
            ' Copies every writable public property, those in the class's other partial parts
            ' included, because Deserialize can only build a new object and cannot fill this one.
            For Each prop As Global.System.Reflection.PropertyInfo In GetType(VeltaLiaServiceSettings).GetProperties()
                If prop.CanWrite Then prop.SetValue(Me, prop.GetValue(loaded))
            Next
        Catch ex As Exception
            ' Any failure, from reading the stream to copying properties, ends up here. A failure
            ' during the copy can leave some properties already updated.
            strError = "Unable to read the service settings: " & ex.Message
        End Try
    End Sub
End Class

Partial Public Class VeltaLiaServiceError
    Public Shared Function BuildServiceErrorStringForMismatchedAlias(strAlias As String) As String
        Return "No folder in the project has the alias '" & strAlias & "'."
    End Function
End Class

Public Class VeltaLiaStudioServiceException
    Inherits Exception

    Public Sub New(strMessage As String)
        MyBase.New(strMessage)
    End Sub
End Class

''' <summary>Runs the cloud function a service launch file names.</summary>
Public Class VeltaLiaStudioAutomationHelper
    ''' <summary>
    ''' Set once in the constructor; it supplies the function, FileId, temporary path and UserId.
    ''' </summary>
    Private ReadOnly mvarLaunch As VeltaLiaLaunchCommands

    Public Sub New(launch As VeltaLiaLaunchCommands)
        mvarLaunch = launch
    End Sub

    ''' <summary>
    ''' The Studio's part of the service's cloud share processor for the launch file's FileId: a new share and a file
    ''' changed in the Studio write the server's file to FileTempLocation (the service uploads it); a file changed in the
    ''' cloud (downloaded to FileTempLocation) becomes the server's next version, with its VeltaLiaFiles row.
    ''' </summary>
    Public Sub ProcessCloudCommand()
        Dim strError As String = String.Empty
        ' With no cloud function there is nothing to do and no exception.
        If mvarLaunch.CloudFunction = VeltaLiaLaunchCommands.CloudFunctionType.None Then Exit Sub
        ' A failed path lookup leaves strError set, so both copy branches are skipped and the
        ' error is thrown at the end.
        Dim strServerFile As String = Server.VeltaLiaServerSynch.GetFilePath(mvarLaunch.FileId, strError)
        ' A change made in the cloud copies the temporary file over the server's file. Every other
        ' function copies the server's file out to the temporary location.
        If strError = String.Empty AndAlso mvarLaunch.CloudFunction = VeltaLiaLaunchCommands.CloudFunctionType.ProcessFileChangeInCloud Then
            strError = Aldenor.IO.SwFile.FileCopy(mvarLaunch.FileTempLocation, strServerFile, True)
            If strError = String.Empty Then
                ' The row is updated only after a successful copy. Size and write time are read
                ' from the freshly copied server file. COALESCE makes a null version become 1, and
                ' version 4 becomes 5. The values fill the "?" placeholders in order: size, time,
                ' user, FileId.
                strError = VeltaLiaStudioSql.ExecuteNonQuery(Server.VeltaLiaDatabase.GetConnection(), "UPDATE VeltaLiaFiles SET VersionNumber = COALESCE(VersionNumber, 0) + 1, FileSize = ?, LastModifiedDate = ?, LastUpdated = GetDate(), UpdatedBy = ? WHERE FileId = ?",
                                                           New Global.System.IO.FileInfo(strServerFile).Length, Global.System.IO.File.GetLastWriteTime(strServerFile), mvarLaunch.UserId, mvarLaunch.FileId)
            End If
        ElseIf strError = String.Empty Then
            strError = Aldenor.IO.SwFile.FileCopy(strServerFile, mvarLaunch.FileTempLocation, True)
        End If
        ' Any error from the lookup, the copy or the update is raised with the function's name, so
        ' the service sees a failure rather than an empty result.
        If strError <> String.Empty Then Throw New VeltaLiaStudioServiceException("The cloud function " & mvarLaunch.CloudFunction.ToString & " failed: " & strError)
    End Sub
End Class

Public Class VeltaLiaApplicationUpdates
    ''' <summary>Offers the setup program published in the network folder (VeltaLiaFormApplicationUpdater); a started install needs a shutdown.</summary>
    Public Sub CheckForUpdatesAndShowDialogs(boolAllowDeferment As Boolean, ByRef boolNeedToShutdown As Boolean)
        ' The shutdown flag is simply the updater's result: True after it started an install.
        boolNeedToShutdown = New UI.Application.VeltaLiaFormApplicationUpdater().CheckNetworkFolderForUpdates()
    End Sub
End Class

Public Class VeltaLiaFormBackgroundUpdater
    Inherits Form

    Private WithEvents lblStatus As New Label
    Private WithEvents btnClose As New Button

    Public Sub New()
        Me.Text = "Check for Updates"
        Me.Size = New Size(400, 150)
        Me.StartPosition = FormStartPosition.CenterScreen
        lblStatus.SetBounds(12, 12, 360, 50)
        lblStatus.Text = "Checking for updates..."
        btnClose.Text = "Close"
        btnClose.SetBounds(297, 75, 75, 23)
        ' OK closes the window when it is shown with ShowDialog.
        btnClose.DialogResult = DialogResult.OK
        Me.Controls.Add(lblStatus)
        Me.Controls.Add(btnClose)
    End Sub

    ''' <summary>Starts the background updater only for an installation that has one configured.</summary>
    Public Shared Sub StartUpdater()
    End Sub

    Public Sub Initialize(ByRef strError As String)
    End Sub

    ''' <summary>Offers the setup program published in the network folder (VeltaLiaFormApplicationUpdater).</summary>
    Public Sub DoUpdatesOnShown(sender As Object, e As EventArgs)
        ' Made to fit the Shown event's signature. A True result is reported as the setup program
        ' having started.
        If New UI.Application.VeltaLiaFormApplicationUpdater().CheckNetworkFolderForUpdates() Then
            lblStatus.Text = "The setup program of the new version has been started."
        Else
            lblStatus.Text = "No update was installed. " & VeltaLiaGlobals.Current.ApplicationTitle & " " & VeltaLiaGlobals.Current.VersionNumber & " is running."
        End If
    End Sub
End Class

Public Class VeltaLiaFormBackgroundUpdaterOptions
    Inherits Form

    Private WithEvents chkCheckOnStart As New CheckBox
    Private WithEvents btnOK As New Button

    Public Sub New()
        Me.Text = "Update Options"
        Me.Size = New Size(320, 130)
        Me.StartPosition = FormStartPosition.CenterParent
        chkCheckOnStart.Text = "Check for updates when the program starts"
        chkCheckOnStart.SetBounds(12, 12, 290, 24)
        btnOK.Text = "OK"
        btnOK.SetBounds(217, 50, 75, 23)
        btnOK.DialogResult = DialogResult.OK
        Me.Controls.Add(chkCheckOnStart)
        Me.Controls.Add(btnOK)
    End Sub

    Public Sub Initialize()
        ' With no saved entry, the box starts checked.
        chkCheckOnStart.Checked = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Background Updater", "CheckOnStart", True)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' The choice is saved only by OK; closing the window any other way leaves the INI entry
        ' unchanged. It is stored as "True" or "False".
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Background Updater", "CheckOnStart", chkCheckOnStart.Checked.ToString)
    End Sub
End Class
