' Holds serial port settings with working defaults and converts them to and from one
' comma-separated string of nine fields, so they can be stored as a single value. ToString writes
' the enums as integers and passes NewLine and PhoneNumber through SwString.StrBufferToHexBytes.
' FromString undoes each step by field position. ApplyToSerialPort copies the settings onto a
' SerialPort.
Imports System.IO.Ports

Namespace Aldenor.IO
    Public Class SwSerialPortParameters
        Public Enum SerialConnectionType
            Direct = 1 'Direct (COM port cable or null modem)
            Modem = 2 'Modem
        End Enum

        ''' <summary>
        ''' The defaults give 9600 baud, 8 data bits, no parity, one stop bit, RTS handshaking and
        ''' carriage-return line ends. FromString keeps any default whose field is absent.
        ''' </summary>
        Public PortName As String = "COM1"
        Public BaudRate As Int32 = 9600
        Public DataBits As Int32 = 8
        Public Parity As Parity = Parity.None
        Public StopBits As StopBits = StopBits.One
        Public Handshake As Handshake = Handshake.RequestToSend
        Public NewLine As String = vbCr
        Public ConnectionType As SerialConnectionType = SerialConnectionType.Direct
        Public PhoneNumber As String = String.Empty

        Public Overrides Function ToString() As String
            ' The field order here must match the positions that FromString reads.
            Return PortName & "," & BaudRate.ToString & "," & DataBits.ToString & "," & CInt(Parity).ToString & "," & CInt(StopBits).ToString & "," & CInt(Handshake).ToString & "," & Types.SwString.StrBufferToHexBytes(NewLine) & "," & CInt(ConnectionType).ToString & "," & Types.SwString.StrBufferToHexBytes(PhoneNumber)
        End Function
        Public Shared Function FromString(ByVal strParameters As String) As SwSerialPortParameters
            Dim oParams As New SwSerialPortParameters
            ' Fields are positional: 'COM3,19200' sets only PortName and BaudRate, and the other
            ' seven keep their defaults.
            Dim arr() As String = strParameters.Split(","c)
            If arr.Length >= 1 Then
                oParams.PortName = arr(0)
            End If
            If arr.Length >= 2 Then
                oParams.BaudRate = Types.SwInteger.Parse(arr(1), 0, "")
            End If
            If arr.Length >= 3 Then
                oParams.DataBits = Types.SwInteger.Parse(arr(2), 0, "")
            End If
            If arr.Length >= 4 Then
                oParams.Parity = CType(Types.SwInteger.Parse(arr(3), 0, ""), Parity)
            End If
            If arr.Length >= 5 Then
                oParams.StopBits = CType(Types.SwInteger.Parse(arr(4), 0, ""), StopBits)
            End If
            If arr.Length >= 6 Then
                oParams.Handshake = CType(Types.SwInteger.Parse(arr(5), 0, ""), Handshake)
            End If
            If arr.Length >= 7 Then
                oParams.NewLine = Types.SwString.StrHexBytesToBuffer(arr(6))
            End If
            If arr.Length >= 8 Then
                oParams.ConnectionType = CType(Types.SwInteger.Parse(arr(7), 0, ""), SerialConnectionType)
            End If
            If arr.Length >= 9 Then
                oParams.PhoneNumber = Types.SwString.StrHexBytesToBuffer(arr(8))
            End If
            Return oParams
        End Function

        ''' <summary>
        ''' Copies seven settings; ConnectionType and PhoneNumber have no SerialPort counterpart and
        ''' stay here. A setter that rejects its value, such as a BaudRate of 0, makes this return
        ''' False, and the settings copied before it stay applied.
        ''' </summary>
        Public Function ApplyToSerialPort(ByVal port As SerialPort) As Boolean
            Try
                port.PortName = PortName
                port.BaudRate = BaudRate
                port.DataBits = DataBits
                port.Parity = Parity
                port.StopBits = StopBits
                port.Handshake = Handshake
                port.NewLine = NewLine
                Return True
            Catch
                Return False
            End Try
        End Function
    End Class
End Namespace
