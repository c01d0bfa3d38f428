Imports System.IO
Imports System.IO.Compression

Namespace Aldenor.Data
Public Class SwCompression
  Public Shared Function CompressStringToBase64(str As String,
                                                options As Base64FormattingOptions) As String
    Dim rawData() As Byte = Types.SwByteArray.FromString(str)
    Dim ms As New Global.System.IO.MemoryStream
    Dim compressedzipStream As New System.IO.Compression.GZipStream(ms,
                           System.IO.Compression.CompressionMode.Compress)
    compressedzipStream.Write(rawData, 0, rawData.Length)
    ' The gzip stream must be closed before ToArray so its final block and footer are written to
    ' the memory stream.
    compressedzipStream.Close()
    Dim compressedData() As Byte = ms.ToArray()
    Return Types.SwByteArray.ToBase64(compressedData, options)
  End Function

  ''' <summary>
  ''' Decompresses a string that had been compressed with the Gzip library and converted to
  ''' base64 to protect the byte values of the data
  ''' </summary>
  ''' <param name="strBase64"></param>
  ''' <param name="intUncompressedLength"></param>
  ''' <returns></returns>
  Public Shared Function DecompressBase64ToString(strBase64 As String,
                                                  intUncompressedLength As Integer) As String
    ' The input is expected to come from CompressStringToBase64, with the same string-to-byte
    ' conversion used in both directions.
    Dim compressedData() As Byte = Types.SwByteArray.FromBase64(strBase64)
    Dim ms As New Global.System.IO.MemoryStream(compressedData)
    Dim compresszipStream As New System.IO.Compression.GZipStream(ms,
                             System.IO.Compression.CompressionMode.Decompress)
    Dim byteDecompressedData() As Byte = New Byte(intUncompressedLength - 1) {}
    ' The caller must supply the uncompressed byte length. Reads are repeated until that many
    ' bytes have been read or the stream ends.
    Dim intTotalRead As Integer = 0
    Do While intTotalRead < intUncompressedLength
      Dim intRead As Integer = compresszipStream.Read(byteDecompressedData, intTotalRead,
                                                      intUncompressedLength - intTotalRead)
      If intRead = 0 Then Exit Do
      intTotalRead += intRead
    Loop
    compresszipStream.Close()
    Return Types.SwByteArray.ToString(byteDecompressedData)
  End Function
End Class
End Namespace
