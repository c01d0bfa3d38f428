''' <summary>
''' Reads what Outlook puts on a drag: the names of the dragged items (FileGroupDescriptorW or
''' FileGroupDescriptor) and the content of the first one (FileContents), which GetFiles writes to
''' TempFolder.
''' </summary>
Public Class OutlookDataObjectWrapper

    Private ReadOnly mvarDataObject As DataObject

    Public Property TempFolder As String = String.Empty

    Public Sub New(ByVal dataObject As DataObject)
        mvarDataObject = dataObject
    End Sub

    ''' <summary>
    ''' The file names in the descriptor: FILEDESCRIPTOR entries of 592 bytes (Unicode) or 332 bytes
    ''' (ANSI) after a 4-byte count, the name at offset 72 of each.
    ''' </summary>
    Public Function GetNames() As String()
        Dim boolUnicode As Boolean = mvarDataObject.GetDataPresent("FileGroupDescriptorW")
        Dim ms As System.IO.MemoryStream = TryCast(mvarDataObject.GetData(If(boolUnicode, "FileGroupDescriptorW", "FileGroupDescriptor")), System.IO.MemoryStream)
        If ms Is Nothing Then Return New String() {}
        Dim bytes() As Byte = ms.ToArray()
        Dim intCount As Integer = BitConverter.ToInt32(bytes, 0)
        Dim intSize As Integer = If(boolUnicode, 592, 332)
        Dim names As New List(Of String)
        For i As Integer = 0 To intCount - 1
            Dim intOffset As Integer = 4 + i * intSize + 72
            If intOffset + 520 > bytes.Length AndAlso boolUnicode Then Exit For
            Dim strName As String
            If boolUnicode Then
                strName = System.Text.Encoding.Unicode.GetString(bytes, intOffset, 520)
            Else
                strName = System.Text.Encoding.Default.GetString(bytes, intOffset, Math.Min(260, bytes.Length - intOffset))
            End If
            names.Add(strName.Substring(0, If(strName.IndexOf(ChrW(0)) >= 0, strName.IndexOf(ChrW(0)), strName.Length)))
        Next
        Return names.ToArray()
    End Function

    ''' <summary>
    ''' Writes the dragged content to TempFolder under its own name and returns the paths written.
    ''' </summary>
    Public Function GetFiles() As String()
        Dim names() As String = GetNames()
        Dim ms As System.IO.MemoryStream = TryCast(mvarDataObject.GetData("FileContents"), System.IO.MemoryStream)
        If names.Length = 0 OrElse ms Is Nothing Then Return New String() {}
        Dim strPath As String = System.IO.Path.Combine(Me.TempFolder, Aldenor.IO.SwFile.FileSpecCleanFileName(names(0), "_", Nothing))
        System.IO.File.WriteAllBytes(strPath, ms.ToArray())
        Return New String() {strPath}
    End Function

End Class
