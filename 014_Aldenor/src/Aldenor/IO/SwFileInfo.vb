' Holds one file or folder entry's name, byte size, last-modified time and directory flag, and
' renders it as a display line or a comma-separated record.
Imports Aldenor.Types

Namespace Aldenor.IO
Public Class SwFileInfo

  Private mvarFileName As String

  Private mvarFileSize As Integer

  Private mvarLastModifiedDate As DateTime

  Private mvarIsDirectory As Boolean

  Public Property FileName As String
    Get
      Return mvarFileName
    End Get
    Set(value As String)
      mvarFileName = value
    End Set
  End Property

  Public Property FileSize As Integer
    Get
      Return mvarFileSize
    End Get
    Set(value As Integer)
      mvarFileSize = value
    End Set
  End Property

  Public Property LastModifiedDate As DateTime
    Get
      Return mvarLastModifiedDate
    End Get
    Set(value As DateTime)
      mvarLastModifiedDate = value
    End Set
  End Property

  Public Property IsDirectory As Boolean
    Get
      Return mvarIsDirectory
    End Get
    Set(value As Boolean)
      mvarIsDirectory = value
    End Set
  End Property

  Public Overrides Function ToString() As String
    ' Directories show DIR in the place where files show their byte count.
    Return FileName & " (" & SwString.IIf(IsDirectory, "DIR", FileSize & " bytes") & ")  " & LastModifiedDate
  End Function

  Public Function ToStringCsv() As String
    ' Field order is name, directory flag, size, date; SwFileInfoCollection.ToStringCsvArray
    ' builds one such line per item.
    Return FileName & "," & IsDirectory & "," & FileSize & "," & LastModifiedDate
  End Function

End Class
End Namespace
