' Routes a serial terminal's I/O over TCP when Settings.ini names a host:port, and over the real
' serial port otherwise. Open decides the mode once, and each shadowed member then checks the same
' client field to pick TCP or the base port. Shadows binds by the declared type, so callers must
' hold the object as TcpSerialPort for the TCP path to be used.
Imports System.Net.Sockets
Imports Aldenor.IO

''' <summary>
''' The terminal's serial port. When Settings.ini [Comm] TcpAddress names a host:port, Open
''' connects there over TCP and the members the terminal uses read and write that connection;
''' otherwise they are the serial port's own.
''' </summary>
Public Class TcpSerialPort
    Inherits System.IO.Ports.SerialPort

    ''' <summary>
    ''' Non-Nothing exactly from a TCP Open until Close.
    ''' </summary>
    Private mvarTcpClient As TcpClient

    Public Shadows ReadOnly Property IsOpen As Boolean
        Get
            If mvarTcpClient IsNot Nothing Then Return True
            Return MyBase.IsOpen
        End Get
    End Property

    Public Shadows ReadOnly Property BytesToRead As Integer
        Get
            If mvarTcpClient IsNot Nothing Then Return mvarTcpClient.Available
            Return MyBase.BytesToRead
        End Get
    End Property

    Public Shadows Sub Open()
        Dim strTcpAddress As String = New SwIniFile(SwFile.ApplicationPathWithTrailingSlash & "Settings.ini").ReadEntry("Comm", "TcpAddress", "")
        If strTcpAddress = String.Empty Then
            MyBase.Open()
        Else
            ' Splitting at the last colon turns "host:5000" into host "host" and port 5000; with
            ' no colon, Substring(0, -1) throws.
            Dim intColon As Integer = strTcpAddress.LastIndexOf(":"c)
            mvarTcpClient = New TcpClient(strTcpAddress.Substring(0, intColon), CInt(strTcpAddress.Substring(intColon + 1)))
        End If
    End Sub

    Public Shadows Sub Close()
        If mvarTcpClient Is Nothing Then
            MyBase.Close()
        Else
            mvarTcpClient.Close()
            mvarTcpClient = Nothing
        End If
    End Sub

    Public Shadows Function ReadExisting() As String
        If mvarTcpClient Is Nothing Then Return MyBase.ReadExisting()
        ' Sized to Available, so the read never waits; with 0 bytes waiting it returns "".
        Dim abytBuffer(mvarTcpClient.Available - 1) As Byte
        Dim intRead As Integer = mvarTcpClient.GetStream.Read(abytBuffer, 0, abytBuffer.Length)
        ' Uses the port's own Encoding, so TCP text decodes the same way as serial text.
        Return Encoding.GetString(abytBuffer, 0, intRead)
    End Function

    Public Shadows Sub Write(ByVal strText As String)
        Dim abytBytes() As Byte = Encoding.GetBytes(strText)
        Write(abytBytes, 0, abytBytes.Length)
    End Sub

    Public Shadows Sub Write(ByVal abytBuffer() As Byte, ByVal intOffset As Integer, ByVal intCount As Integer)
        If mvarTcpClient Is Nothing Then
            MyBase.Write(abytBuffer, intOffset, intCount)
        Else
            mvarTcpClient.GetStream.Write(abytBuffer, intOffset, intCount)
        End If
    End Sub

    Public Shadows Sub WriteLine(ByVal strText As String)
        Write(strText & NewLine)
    End Sub

End Class
