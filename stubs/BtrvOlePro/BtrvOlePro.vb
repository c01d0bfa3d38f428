' A stand-in for the Btrieve data control BtrvOlePro: each table is a CSV text file <folder of DatabaseName>\<RecordSource>[.DAT], first line the field names.
Public Class BtrvOlePro

    Private Const StatusEndOfFile As Short = 9
    Private Const StatusFileNotFound As Short = 12

    Private m_Records As List(Of Dictionary(Of String, String))
    Private m_Position As Integer

    Public Property OpenMode As BTRV_OPENMODES
    Public Property DatabaseName As String
    Public Property RecordsetType As BTRV_RECORSETTYPE
    Public Property RecordSource As String

    Public ReadOnly Property Field(ByVal Index As Object) As Object
        Get
            Return m_Records(m_Position)(CStr(Index))
        End Get
    End Property

    Public Function Open() As Short
        Dim strPath As String = DatabaseName.Substring(0, DatabaseName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1) & RecordSource
        If IO.Path.GetExtension(RecordSource) = String.Empty Then strPath &= ".DAT"
        strPath = strPath.Replace("\"c, IO.Path.DirectorySeparatorChar)
        If Not IO.File.Exists(strPath) Then Return StatusFileNotFound
        m_Records = New List(Of Dictionary(Of String, String))
        Using p As New Microsoft.VisualBasic.FileIO.TextFieldParser(strPath)
            p.SetDelimiters(",")
            Dim astrNames As String() = p.ReadFields()
            While Not p.EndOfData
                Dim astrValues As String() = p.ReadFields()
                Dim r As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For i As Integer = 0 To astrNames.Length - 1
                    r(astrNames(i)) = If(i < astrValues.Length, astrValues(i), String.Empty)
                Next
                m_Records.Add(r)
            End While
        End Using
        m_Position = 0
        Return 0
    End Function

    Public Function Close() As Short
        m_Records = Nothing
        Return 0
    End Function

    Public Function MoveFirst() As Short
        m_Position = 0
        Return If(m_Records.Count > 0, 0S, StatusEndOfFile)
    End Function

    Public Function MoveNext() As Short
        If m_Position < m_Records.Count Then m_Position += 1
        Return If(m_Position < m_Records.Count, 0S, StatusEndOfFile)
    End Function

    Public Function GetErrorString(ByVal ErrorCode As Short) As String
        Select Case ErrorCode
            Case 0 : Return "The operation was successful."
            Case StatusEndOfFile : Return "The operation encountered the end-of-file."
            Case StatusFileNotFound : Return "The specified file cannot be found."
            Case Else : Return "Status " & ErrorCode
        End Select
    End Function

End Class
