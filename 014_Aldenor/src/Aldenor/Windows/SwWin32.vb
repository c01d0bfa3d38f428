' These are thin wrappers over kernel32 and user32 calls. IO reads a volume's serial number, and
' Window activates, maximises or minimises a window whose handle is passed as an Integer.
Namespace Aldenor.Windows

    Public Class SwWin32

        Public Class IO
            ''' <summary>
            ''' Only the serial number is needed, so the callers pass no name buffers and sizes of
            ''' 0.
            ''' </summary>
            Private Declare Auto Function GetVolumeInformation Lib "kernel32" (ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As System.Text.StringBuilder, ByVal nVolumeNameSize As Integer,
                                                                                  ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer,
                                                                                  ByVal lpFileSystemNameBuffer As System.Text.StringBuilder, ByVal nFileSystemNameSize As Integer) As Boolean

            ''' <summary>
            ''' The serial number of the volume at strRootPath (e.g. "C:\"), 0 when it cannot be read.
            ''' </summary>
            Public Shared Function GetVolumeSerialNumber(ByVal strRootPath As String) As Integer
                Dim intSerial, intMaxLength, intFlags As Integer
                ' The API returns the serial as an unsigned value, so a high serial comes back
                ' negative. A real serial of 0 looks the same as a failure.
                If GetVolumeInformation(strRootPath, Nothing, 0, intSerial, intMaxLength, intFlags, Nothing, 0) Then Return intSerial
                Return 0
            End Function
        End Class

        Public Class Window
            Private Declare Function ShowWindow Lib "user32" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
            Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Boolean

            Private Const SW_MAXIMIZE As Integer = 3
            Private Const SW_MINIMIZE As Integer = 6

            ''' <summary>
            ''' The handle is widened to IntPtr and the call's result is ignored.
            ''' </summary>
            Public Shared Sub BringToFront(ByVal hwnd As Integer)
                SetForegroundWindow(New IntPtr(hwnd))
            End Sub

            Public Shared Sub Maximize(ByVal hwnd As Integer)
                ShowWindow(New IntPtr(hwnd), SW_MAXIMIZE)
            End Sub

            Public Shared Sub Minimize(ByVal hwnd As Integer)
                ShowWindow(New IntPtr(hwnd), SW_MINIMIZE)
            End Sub
        End Class

    End Class

End Namespace
