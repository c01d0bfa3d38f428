' Stand-in for the Windows Script Host shell object (no COM here): special folders come from the .NET environment, and a shortcut is saved as a small text file naming its target.
Imports System.Runtime.InteropServices

Namespace IWshRuntimeLibrary

    Public Class WshCollection
        Public ReadOnly Property Item(index As Object) As Object
            Get
                ' Only these six folder names are known here; any other name the Windows Script
                ' Host accepts, such as Fonts, SendTo or AllUsersDesktop, gives an empty string in
                ' this stub.
                Select Case CStr(index).ToLowerInvariant()
                    Case "desktop" : Return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                    Case "startmenu" : Return Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
                    Case "programs" : Return Environment.GetFolderPath(Environment.SpecialFolder.Programs)
                    Case "startup" : Return Environment.GetFolderPath(Environment.SpecialFolder.Startup)
                    Case "mydocuments" : Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    Case "favorites" : Return Environment.GetFolderPath(Environment.SpecialFolder.Favorites)
                End Select
                Return String.Empty
            End Get
        End Property
    End Class

    Public Interface IWshShortcut
        ReadOnly Property FullName As String
        Property TargetPath As String
        Property Arguments As String
        Property Description As String
        Property WorkingDirectory As String
        Property IconLocation As String
        Property WindowStyle As Integer
        Sub Save()
    End Interface

    Public Class WshShortcut
        Implements IWshShortcut
        Friend mFullName As String
        Public ReadOnly Property FullName As String Implements IWshShortcut.FullName
            Get
                Return mFullName
            End Get
        End Property
        Public Property TargetPath As String = String.Empty Implements IWshShortcut.TargetPath
        Public Property Arguments As String = String.Empty Implements IWshShortcut.Arguments
        Public Property Description As String = String.Empty Implements IWshShortcut.Description
        Public Property WorkingDirectory As String = String.Empty Implements IWshShortcut.WorkingDirectory
        Public Property IconLocation As String = String.Empty Implements IWshShortcut.IconLocation
        Public Property WindowStyle As Integer = 1 Implements IWshShortcut.WindowStyle
        ''' <summary>Writes the shortcut as plain "Key=Value" lines.</summary>
        Public Sub Save() Implements IWshShortcut.Save
            IO.File.WriteAllLines(mFullName, {"TargetPath=" & TargetPath, "Arguments=" & Arguments, "Description=" & Description,
                                             "WorkingDirectory=" & WorkingDirectory, "IconLocation=" & IconLocation, "WindowStyle=" & WindowStyle})
        End Sub
    End Class

    <ProgId("WScript.Shell")>
    Public Class WshShell
        Public ReadOnly Property SpecialFolders As New WshCollection
        ''' <summary>Returns the shortcut kept in the file, or a new one that Save writes there.</summary>
        Public Function CreateShortcut(pathLink As String) As Object
            Dim s As New WshShortcut With {.mFullName = pathLink}
            If IO.File.Exists(pathLink) Then
                For Each line In IO.File.ReadAllLines(pathLink)
                    Dim i = line.IndexOf("="c)
                    If i < 0 Then Continue For
                    Dim v = line.Substring(i + 1)
                    ' WindowStyle is written by Save but not read back here, so a reopened
                    ' shortcut reports 1, while the Windows Script Host loads the stored window
                    ' style of an existing shortcut.
                    Select Case line.Substring(0, i)
                        Case "TargetPath" : s.TargetPath = v
                        Case "Arguments" : s.Arguments = v
                        Case "Description" : s.Description = v
                        Case "WorkingDirectory" : s.WorkingDirectory = v
                        Case "IconLocation" : s.IconLocation = v
                    End Select
                Next
            End If
            Return s
        End Function
    End Class

    Public Class WshShellClass
        Inherits WshShell
    End Class
End Namespace
