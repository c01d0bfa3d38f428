' Reads and writes Zip archives through SharpZipLib. Two write paths are used. ZipFile in update
' mode (BeginUpdate, Add, CommitUpdate) adds to an existing archive, and ZipOutputStream writes a
' new archive entry by entry with a 4 KB copy buffer. Every public method catches exceptions and
' reports the message through a string that is empty on success. The insert methods return quietly
' with no error when the source file does not exist. CreateEmptyArchive produces the starting
' archive that the update-mode inserts open.
Option Explicit On
Option Strict On

Imports ICSharpCode
Imports System.IO
Imports Aldenor.IO

'  Class for working with Zip files that uses the ICSharpCode group's .NET
'  Framework libraries.
Public Class SwZipFile2
   Public Shared Function ExtractSingleFile( _
                      ByVal strZipFileName As String, _
                      ByVal strEntryFileName As String, _
                      ByVal strFileSaveAs As String) As String
      ' The whole entry is read into one buffer sized from the entry's Size. An entry too large
      ' for Int32 fails in the conversion, and a missing entry fails when its stream is requested;
      ' both come back as the error message. The output file is created or overwritten.
      Dim strError As String = String.Empty

      Dim zipFile As SharpZipLib.Zip.ZipFile = Nothing

      Try
         zipFile = New SharpZipLib.Zip.ZipFile(strZipFileName)

         Dim zipEntry As SharpZipLib.Zip.ZipEntry = zipFile.GetEntry(strEntryFileName)

         Dim s As Stream = zipFile.GetInputStream(zipEntry)
         Using fs As New FileStream(strFileSaveAs, FileMode.Create)
            Dim writer As New BinaryWriter(fs)

            Dim size As Int32 = CType(zipEntry.Size, Int32)
            Dim data(size - 1) As Byte

            SharpZipLib.Core.StreamUtils.ReadFully(s, data)

            writer.Write(data)
            writer.Close()
         End Using
      Catch ex As Exception
         strError = ex.Message
      End Try

      ' Placed after the Try, so the archive is closed both on success and after a caught failure.
      If zipFile IsNot Nothing Then zipFile.Close()

      Return strError
   End Function

   Public Shared Sub InsertSingleFile( _
                      ByVal strZipFilePath As String, _
                      ByVal strFileName As String, _
                      ByVal strEntryName As String, _
                      ByRef strError As String)
      strError = String.Empty
      ' A missing source file returns with strError empty, the same as success.
      If SwFile.FileExists(strFileName) = False Then Exit Sub

      Try
         ' An existing, non-empty archive is updated in place. A missing or zero-length file
         ' instead gets a fresh archive written by the stream path below.
         If SwFile.FileExists(strZipFilePath) AndAlso (New IO.FileInfo(strZipFilePath)).Length > 0 Then
            Using zipFile As New SharpZipLib.Zip.ZipFile(strZipFilePath)
               zipFile.BeginUpdate()
               zipFile.Add(strFileName, If(strEntryName = String.Empty, (New IO.FileInfo(strFileName)).Name, strEntryName))
               zipFile.CommitUpdate()
            End Using
            Exit Sub
         End If

         ' OpenOrCreate reuses a zero-length file or creates a new one. The single entry takes its
         ' date and size from the source file.
         Using strm As New SharpZipLib.Zip.ZipOutputStream( _
                       New FileStream(strZipFilePath, FileMode.OpenOrCreate))

            Dim filinfo As New IO.FileInfo(strFileName)

            ' Check to see if the caller is trying to store the file in the Zip 
            ' file under a filename which is different from the actual filename of
            ' the file being stored.  If so, use that filename.  Otherwise, use the
            ' actual filename of the file being stored.
            If strEntryName = String.Empty Then
               strEntryName = filinfo.Name
            End If

            Dim entry As New SharpZipLib.Zip.ZipEntry(strEntryName)
            entry.DateTime = filinfo.LastWriteTime
            entry.Size = filinfo.Length

            strm.PutNextEntry(entry)

            ' This code block is taken from the Sample folder of the SharpZipLib
            ' library.
            Dim aryBuffer(4095) As Byte
            Using strm1 As FileStream = System.IO.File.OpenRead(strFileName)
               SharpZipLib.Core.StreamUtils.Copy(strm1, strm, aryBuffer)
            End Using

            strm.CloseEntry()
            ' Makes Close also close the underlying FileStream.
            strm.IsStreamOwner = True
            strm.Close()
         End Using
      Catch ex As Exception
         strError = ex.Message
      End Try
   End Sub

   Public Shared Sub InsertSingleFileA( _
                      ByVal strZipFilePath As String, _
                      ByVal strFileName As String, _
                      ByRef strError As String)
      strError = String.Empty
      If SwFile.FileExists(strFileName) = False Then
         Exit Sub
      End If

      Try
         ' Unlike InsertSingleFile, a missing archive is first created empty, and every insert
         ' then goes through update mode. The entry name is derived by the library from
         ' strFileName.
         If SwFile.FileExists(strZipFilePath) = False Then
            CreateEmptyArchive(strZipFilePath)
         End If

         Using zipFile As New SharpZipLib.Zip.ZipFile(strZipFilePath)

            zipFile.BeginUpdate()

            zipFile.Add(strFileName)

            zipFile.CommitUpdate()

            zipFile.Close()
         End Using
      Catch ex As Exception
         strError = ex.Message
      End Try
   End Sub

   Public Shared Sub InsertSingleFileB( _
                      ByVal strZipFilePath As String, _
                      ByVal strFileName As String, _
                      ByRef strError As String)
      strError = String.Empty
      If SwFile.FileExists(strFileName) = False Then Exit Sub

      Try
         ' Same flow as InsertSingleFileA, but the entry is named with the file's bare name from
         ' FileInfo.Name.
         If SwFile.FileExists(strZipFilePath) = False Then
            CreateEmptyArchive(strZipFilePath)
         End If

         Using zipFile As New SharpZipLib.Zip.ZipFile(strZipFilePath)

            Dim filinfo As New IO.FileInfo(strFileName)

            Dim entry As New SharpZipLib.Zip.ZipEntry(filinfo.Name)
            entry.DateTime = filinfo.LastWriteTime
            entry.Size = filinfo.Length

            zipFile.BeginUpdate()
            zipFile.Add(strFileName, entry.Name)
            zipFile.CommitUpdate()
         End Using
      Catch ex As Exception
         strError = ex.Message
      End Try
   End Sub

   Public Shared Sub CreateEmptyZipFile( _
                      ByVal strZipFileName As String, _
                      ByRef strError As String)
      strError = String.Empty
      Try
         CreateEmptyArchive(strZipFileName)
      Catch ex As Exception
         strError = ex.Message
      End Try
   End Sub

   ''' <summary>
   ''' Commits an update with no entries, so the new file holds an empty archive that ZipFile can
   ''' open later.
   ''' </summary>
   Private Shared Sub CreateEmptyArchive(ByVal strZipFileName As String)
      Using zipNew As SharpZipLib.Zip.ZipFile = SharpZipLib.Zip.ZipFile.Create(strZipFileName)
         zipNew.BeginUpdate()
         zipNew.CommitUpdate()
      End Using
   End Sub

   Public Shared Sub ZipFileList( _
                      ByVal strZipFileName As String, _
                      ByVal listFileNames As List(Of String), _
                      ByRef strError As String)
      strError = String.Empty

      ' Passes Nothing for the names, so every entry is named after its file.
      ZipFileList(strZipFileName, listFileNames, Nothing, strError)
   End Sub

   ''' <summary>
   ''' Entry names pair with files by index. Supplied names cover the first positions, and the rest
   ''' are filled from each path's file name. For example, three files and one name give derived
   ''' names for positions 1 and 2. A list passed in by the caller is extended in place.
   ''' </summary>
   Public Shared Sub ZipFileList( _
                      ByVal strZipFileName As String, _
                      ByVal listFileNames As List(Of String), _
                      ByVal listFileZipNames As List(Of String), _
                      ByRef strError As String)
      strError = String.Empty

      If listFileZipNames Is Nothing Then listFileZipNames = New List(Of String)

      Dim intFileZipNameCount As Int32 = listFileZipNames.Count

      For intFileZipNameIdx As Int32 = intFileZipNameCount To listFileNames.Count - 1
         Dim strFileZipName As String = SwFile.FileSpecFileName(listFileNames(intFileZipNameIdx))

         listFileZipNames.Add(strFileZipName)
      Next

      Try
         ' FileMode.Create replaces any existing file, so the archive holds only the files in this
         ' list.
         Using strm As SharpZipLib.Zip.ZipOutputStream =
                         New SharpZipLib.Zip.ZipOutputStream(
                               New FileStream(strZipFileName, FileMode.Create))

            For intFileIdx As Int32 = 0 To listFileNames.Count - 1
               Dim strFileName As String = listFileNames(intFileIdx)

               ' A missing file is skipped, and indexing by intFileIdx keeps the later files
               ' paired with their own names.
               If SwFile.FileExists(strFileName) = False Then
                  Continue For
               End If

               Dim filinfo As New IO.FileInfo(strFileName)

               Dim entry As New SharpZipLib.Zip.ZipEntry(listFileZipNames(intFileIdx))
               entry.DateTime = filinfo.LastWriteTime
               entry.Size = filinfo.Length

               strm.PutNextEntry(entry)

               Dim aryBuffer(4095) As Byte
               Using strm1 As FileStream = IO.File.OpenRead(strFileName)
                  SharpZipLib.Core.StreamUtils.Copy(strm1, strm, aryBuffer)
               End Using
               strm.CloseEntry()
            Next
            ' Closes the archive and, as stream owner, the FileStream under it.
            strm.IsStreamOwner = True
            strm.Close()
         End Using
      Catch ex As Exception
         strError = ex.Message
      End Try
   End Sub
End Class
