' Declares ANSI WinINet entry points for opening an internet session, connecting, getting and
' putting FTP files, and closing handles, with every handle passed as a 32-bit Integer.
' WinInetGetErr turns an error number into readable text. It first asks FormatMessage to look the
' number up in the message table of the loaded wininet.dll module. If that lookup returns no
' characters or throws, it falls back to the system message that Win32Exception gives for the same
' number.
Imports System.Runtime.InteropServices

''' <summary>
''' WinINet FTP calls used by SwServer; handles are 32-bit Integers.
''' </summary>
Public Module modWinInet
    Public Declare Ansi Function InternetOpen Lib "wininet.dll" Alias "InternetOpenA" (ByVal sAgent As String, ByVal lAccessType As Integer, ByVal sProxyName As String, ByVal sProxyBypass As String, ByVal lFlags As Integer) As Integer
    Public Declare Ansi Function InternetConnect Lib "wininet.dll" Alias "InternetConnectA" (ByVal hInternetSession As Integer, ByVal sServerName As String, ByVal nServerPort As Integer, ByVal sUsername As String, ByVal sPassword As String, ByVal lService As Integer, ByVal lFlags As Integer, ByVal lContext As Integer) As Integer
    Public Declare Function InternetCloseHandle Lib "wininet.dll" (ByVal hInet As Integer) As Boolean
    Public Declare Ansi Function FtpGetFile Lib "wininet.dll" Alias "FtpGetFileA" (ByVal hFtpSession As Integer, ByVal lpszRemoteFile As String, ByVal lpszNewFile As String, ByVal fFailIfExists As Boolean, ByVal dwFlagsAndAttributes As Integer, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Boolean
    Public Declare Ansi Function FtpPutFile Lib "wininet.dll" Alias "FtpPutFileA" (ByVal hFtpSession As Integer, ByVal lpszLocalFile As String, ByVal lpszRemoteFile As String, ByVal dwFlags As Integer, ByVal dwContext As Integer) As Boolean

    Private Declare Auto Function GetModuleHandle Lib "kernel32.dll" (ByVal lpModuleName As String) As IntPtr
    Private Declare Auto Function FormatMessage Lib "kernel32.dll" (ByVal dwFlags As Integer, ByVal lpSource As IntPtr, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As System.Text.StringBuilder, ByVal nSize As Integer, ByVal Arguments As IntPtr) As Integer

    ''' <summary>
    ''' Tells FormatMessage that lpSource is a module handle whose message table is searched, here
    ''' the handle of wininet.dll.
    ''' </summary>
    Private Const FORMAT_MESSAGE_FROM_HMODULE As Integer = &H800
    ''' <summary>
    ''' No argument array is passed, so any %n inserts in the message text must be left as they are
    ''' rather than expanded.
    ''' </summary>
    Private Const FORMAT_MESSAGE_IGNORE_INSERTS As Integer = &H200

    ''' <summary>
    ''' The text WinINet gives for an error number (12000-12999), else the system text.
    ''' </summary>
    Public Function WinInetGetErr(ByVal lErrNum As Integer) As String
        Try
            ' The capacity is passed as nSize, so a longer message fails the call and falls
            ' through to the system text.
            Dim sb As New System.Text.StringBuilder(512)
            ' Language 0 lets FormatMessage choose the language by its default search order; the
            ' result is the number of characters written, and 0 means no message was found.
            If FormatMessage(FORMAT_MESSAGE_FROM_HMODULE Or FORMAT_MESSAGE_IGNORE_INSERTS, GetModuleHandle("wininet.dll"), lErrNum, 0, sb, sb.Capacity, IntPtr.Zero) > 0 Then
                ' Message-table text ends with a line break, which Trim removes.
                Return sb.ToString.Trim
            End If
        Catch ex As Exception
        End Try
        Return New System.ComponentModel.Win32Exception(lErrNum).Message
    End Function
End Module
