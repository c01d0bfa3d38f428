' Checks for and creates Windows .lnk shortcuts through the Windows Script Host COM object, which
' also supplies the desktop path from its Desktop special folder. The two create methods report
' any failure as False instead of throwing.
Namespace Aldenor.IO
    Public Class SwShortcut
        Public Shared Function ShortcutExists(strShortcutName As String) As Boolean
            Dim WshShell As IWshRuntimeLibrary.WshShell = New IWshRuntimeLibrary.WshShell()
            ' The shortcut name is given without an extension and '.lnk' is appended, so 'Reports'
            ' checks Desktop\Reports.lnk.
            Dim DesktopPath As String = CStr(WshShell.SpecialFolders.Item("Desktop"))
            If System.IO.File.Exists(DesktopPath & "\" & strShortcutName & ".lnk") Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Shared Function CreateShortcutToFolderOnDesktop(strShortcutName As String, strShortcutTargetFullPath As String, strDescription As String) As Boolean
            Try
                Dim WshShell As IWshRuntimeLibrary.WshShell = New IWshRuntimeLibrary.WshShell()
                Dim DesktopPath As String = CStr(WshShell.SpecialFolders.Item("Desktop"))
                Dim oShortcut As IWshRuntimeLibrary.IWshShortcut = CType(WshShell.CreateShortcut(DesktopPath & "\" & strShortcutName & ".lnk"), IWshRuntimeLibrary.IWshShortcut)
                With oShortcut
                    .TargetPath = strShortcutTargetFullPath
                    ' WindowStyle 1 opens the target in a normal window. The working directory is
                    ' set to the target itself, which suits a folder target.
                    .WindowStyle = 1
                    .Description = strDescription
                    .WorkingDirectory = strShortcutTargetFullPath
                    .Save()
                End With
                Return True
            Catch
                Return False
            End Try
        End Function

        Public Shared Function CreateShortcutToFolder(strPath As String, strShortcutName As String, strShortcutTargetFullPath As String) As Boolean
            Try
                Dim WshShell As IWshRuntimeLibrary.WshShell = New IWshRuntimeLibrary.WshShell()
                ' strPath is the folder that will hold the shortcut. Unlike the desktop variant,
                ' no description is set.
                Dim oShortcut As IWshRuntimeLibrary.IWshShortcut = CType(WshShell.CreateShortcut(strPath & "\" & strShortcutName & ".lnk"), IWshRuntimeLibrary.IWshShortcut)
                With oShortcut
                    .TargetPath = strShortcutTargetFullPath
                    .WindowStyle = 1
                    .WorkingDirectory = strShortcutTargetFullPath
                    .Save()
                End With
                Return True
            Catch
                Return False
            End Try
        End Function
    End Class
End Namespace
