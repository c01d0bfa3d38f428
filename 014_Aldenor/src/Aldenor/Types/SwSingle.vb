Namespace Aldenor.Types
  Public Class SwSingle
    Public Shared Function SafeCast(value As Object, Optional sngDefault As Single = 0.0F) As Single
      ' sngDefault If casting fails sngValue will be sngDefault.
      Try
        If value Is Nothing Then Return sngDefault
        If IsDBNull(value) Then Return sngDefault
        Return CSng(value)
      Catch ex As Exception
        Return sngDefault
      End Try
    End Function

    Public Shared Function Parse(strValue As String, Optional sngDefault As Single = 0.0F) As Single
      Try
        Return CSng(strValue)
      Catch ex As Exception
        Return sngDefault
      End Try
    End Function

    Public Shared Function Format(sngValue As Single, strFormat As String, Optional boolShowZeroAsBlank As Boolean = False) As String
      If sngValue = 0 AndAlso boolShowZeroAsBlank Then Return String.Empty
      ' An empty format falls back to the default ToString output.
      If strFormat = "" Then Return sngValue.ToString
      Return sngValue.ToString(strFormat)
    End Function

    ''' <summary>
    ''' Returns 1 when sngA is smaller, so sorting with it gives descending order, the reverse of
    ''' SwLong.Compare.
    ''' </summary>
    Public Shared Function Compare(sngA As Single, sngB As Single) As Integer
      If sngA = sngB Then Return 0
      If sngA < sngB Then Return 1
      Return -1
    End Function

    ' ------------------------------------------------------------------------------------------------------------------------
    ' Description: VBScript does not have a method to unpack a 32bit float from a Int32.<BR>
    ' Both Microsoft and I have created C++ methods to convert to float and int(back),<BR>
    ' you would also need to convert to and from a VBScript Long.<BR>
    ' ------------------------------------------------------------------------------------------------------------------------
    Public Shared Function FromBinary(bytes() As Byte, Optional intByteOffset As Integer = 0) As Single
      ' Reads a little-endian IEEE 754 single from bytes(intByteOffset) to bytes(intByteOffset +
      ' 3). Byte 3 holds the sign and the high 7 exponent bits, and the top bit of byte 2 is the
      ' lowest exponent bit.
      Dim negSign As Boolean = (bytes(3 + intByteOffset) And &H80) > 0
      Dim exponent As Integer = ((bytes(3 + intByteOffset) And &H7F) << 1) Or ((bytes(2 + intByteOffset) And &H80) >> 7)
      ' &H80000000 = 2 ^ 31 = 2147483648
      ' &H00800000 = 2 ^ 23 = 8388608
      Dim byteMantissa As Long = bytes(2 + intByteOffset) And &H7F
      ' Bytes 1 then 0 are shifted in, so byte 0 ends up as the lowest 8 mantissa bits.
      For i As Integer = 1 To 0 Step -1
        byteMantissa = byteMantissa << 8 Or bytes(i + intByteOffset)
      Next
      Dim floatMaxMantissa As Double = 2 ^ 23
      Dim calcFromBinary As Double
      ' The implicit leading 1 is added unless the exponent field is 0 (zero or denormal), which
      ' scales by 2^-126. For example, 00 00 80 3F has exponent 127 and
      ' mantissa 0, giving 1.0 * 2^0 = 1.0.
      calcFromBinary = If(exponent = 0, 0.0, 1.0) + CDbl(byteMantissa) / floatMaxMantissa
      calcFromBinary *= 2 ^ (Math.Max(exponent, 1) - 127)
      calcFromBinary *= SwInteger.IIf(negSign, -1, 1)
      Return calcFromBinary
    End Function
  End Class
End Namespace
