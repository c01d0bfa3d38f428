Imports System
Imports System.Diagnostics
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Reflection
Imports System.Configuration
Imports System.Drawing.Graphics
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices
Imports System.Text

Imports Aldenor.DataCs.DataCs
Imports Aldenor.Types

Namespace Aldenor.IO
''' <summary>
''' All members are Shared. Most report failure by returning the exception message, with the empty
''' string meaning success; Boolean ones pass the message back through a ByRef strError.
''' </summary>
Public Class SwFile
    ' Returns full path to windows directory
    Private Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

    ' Returns fill path to windows (system) directory
    Private Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal uSize As Integer) As Integer

    Private Const CSIDL_PROGRAM_FILES As Integer = &H26
    Private Const SHGFP_TYPE_CURRENT As Integer = &H0
    Private Const S_OK As Integer = &H0
    Private Declare Function SHGetFolderPath Lib "shfolder" Alias "SHGetFolderPathA" ( _
    ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByVal hToken As Integer, _
    ByVal dwFlags As Integer, ByVal pszPath As String) As Integer
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" ( _
    ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, _
    ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    ''' <summary>
    ''' length is passed by reference and carries the buffer size in characters on the way in.
    ''' </summary>
    Public Declare Function WNetGetConnection Lib "mpr.dll" Alias "WNetGetConnectionA" ( _
    ByVal localName As String, _
    ByVal remoteName As StringBuilder, _
    ByRef length As Integer) As Integer

    ' If a file is expected to exceed the .net framework limit of 2 gig then set datatype to this delegate when making a call
    Public Delegate Function FileSaveCallback(intBytesRead As Long) As String

    ''' <summary>
    ''' The Integer count limits the running total to Int32.MaxValue bytes. A callback returns "" to
    ''' continue and any other text to stop, and that text is returned as the error.
    ''' </summary>
    Public Delegate Function BinaryFileSaveCallback(intBytesRead As Integer) As String

    ' character checks
    Public Shared IllegalFilenameChars() As String = New String() {"\", "/", ":", Chr(34), "?", "<", ">", "|", "*"}
    ''' <summary>
    ''' These hold the illegal characters as display text and as a plain set. Unlike
    ''' IllegalFilenameChars, neither includes "*".
    ''' </summary>
    Public Shared IllegalCharacters As String = "\ / : " & Chr(34) & " ? < > |"
    Public Shared IllegalCharacterSet As String = "\/:" & Chr(34) & "?<>|"

#Region "File Functions"

    Public Shared Function FileExists(ByVal strFileName As String) As Boolean
        Return System.IO.File.Exists(strFileName)
    End Function

    Public Shared Function FileSize(ByVal strFileName As String) As Long
        ' A missing file and a read error both return 0, which cannot be told apart from an empty
        ' file.
        If Not FileExists(strFileName) Then Return 0

        Try
            Dim fi As New System.IO.FileInfo(strFileName)
            Return fi.Length
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Shared Function FileCopy(ByVal strSourceFileName As String, ByVal strDestFileName As String, Optional ByVal boolOverwrite As Boolean = False) As String
        Try
            ' Both paths are limited to 260 characters before any file is touched. A 275-character
            ' source gives "... is 15 characters longer ...".
            If strSourceFileName.Length > 260 Then Return "The length of the full path of the file is " & strSourceFileName.Length - 260 & " characters longer then the maximun of 260 characters."
            If strDestFileName.Length > 260 Then Return "The length of the full path of the file is " & strDestFileName.Length - 260 & " characters longer then the maximun of 260 characters."
            If boolOverwrite Then
                ' A read-only destination would make File.Copy fail even with overwrite set, so
                ' the attribute is cleared first.
                If FileExists(strDestFileName) Then FileSetReadOnly(strDestFileName, False)
            End If

            System.IO.File.Copy(strSourceFileName, strDestFileName, boolOverwrite)
            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Shared Function FileCopyWithCallback(ByVal strSourceFileName As String, ByVal strDestFileName As String, ByVal boolOverwrite As Boolean,
        callback As FileSaveCallback, Optional intBlockSize As Integer = 33536) As String

        Dim strError As String = String.Empty

        ' An existing destination with boolOverwrite False is left as is, and the empty string,
        ' the same value as success, is returned.
        If FileExists(strDestFileName) AndAlso Not boolOverwrite Then Return strError

        Dim intFileSize As Long
        Dim boolIsComplete As Boolean

        Dim fromStream As System.IO.FileStream = Nothing
        Dim reader As BinaryReader = Nothing
        Dim toStream As System.IO.FileStream = Nothing
        Dim writer As BinaryWriter = Nothing

        Try
            fromStream = New System.IO.FileStream(strSourceFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            reader = New BinaryReader(fromStream)

            toStream = New System.IO.FileStream(strDestFileName, System.IO.FileMode.Create)
            writer = New BinaryWriter(toStream)

            ' VB array bounds are upper indexes, so this buffer holds intBlockSize + 1 bytes and
            ' only the first intBlockSize are ever filled.
            Dim bytBuffer(intBlockSize) As Byte
            While Not boolIsComplete
                Dim intBytesRead = reader.Read(bytBuffer, 0, intBlockSize)
                If intBytesRead > 0 Then
                    writer.Write(bytBuffer, 0, intBytesRead)

                    If Not callback Is Nothing Then
                        ' The callback gets a running byte count, kept only when a callback is
                        ' given. With the default 33536-byte block and a 100000-byte file it is
                        ' called with 33536, 67072 and 100000.
                        intFileSize += intBytesRead
                        strError = callback.Invoke(intFileSize)

                        ' Stopping here leaves the partly written destination in place and does
                        ' not copy the source's last write time.
                        If strError <> "" Then
                            ' returning an error message from a callback indicates that we should stop processing
                            Return strError
                        End If
                    End If
                Else
                    boolIsComplete = True
                End If
            End While

        Catch ex As Exception
            strError = ex.Message
            Return strError
        Finally
            If Not writer Is Nothing Then
                writer.Close()
            End If
            If Not toStream Is Nothing Then
                toStream.Close()
            End If

            If Not reader Is Nothing Then
                reader.Close()
            End If
            If Not fromStream Is Nothing Then
                fromStream.Close()
            End If
        End Try

        ' This runs only after the Finally block has closed both streams, so no later write can
        ' change the timestamp again. It is skipped when the callback stops the copy or an
        ' exception occurs, because those paths return from inside the Try.
        FileSetLastWriteTime(strDestFileName, FileGetLastWriteTime(strSourceFileName))
        Return strError
    End Function

    Public Shared Function FileMove(ByVal strSourceFileName As String, ByVal strDestFileName As String, Optional boolOverwrite As Boolean = False) As String
        Try
            If FileExists(strDestFileName) Then
                If boolOverwrite Then
                    FileSetReadOnly(strDestFileName, False)
                    ' If FileDelete fails, File.Move below fails on the existing file and its
                    ' message is returned.
                    FileDelete(strDestFileName)
                Else
                    ' An existing destination without boolOverwrite means nothing moves and the
                    ' empty string is returned, so the source stays where it was.
                    Return String.Empty
                End If
            End If

            System.IO.File.Move(strSourceFileName, strDestFileName)
        Catch ex As Exception
            Return ex.Message
        End Try
        Return String.Empty
    End Function

    Public Shared Function FileDelete(ByVal strFileName As String, Optional ByVal boolConfirm As Boolean = False, Optional ByRef strError As String = "") As Boolean
        ' Cancel returns False without touching strError.
        If boolConfirm Then
            If MessageBox.Show("Are you sure you want to permanently delete the file '" & FileSpecFileName(strFileName) & "' ?",
                        "Confirm File Delete", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
                Return False
            End If
        End If

        Try
            ' A missing file counts as deleted and returns True.
            If Not FileExists(strFileName) Then
                Return True
            End If
            ' File.Delete refuses read-only files, so the attribute is cleared first.
            FileSetReadOnly(strFileName, False)
            System.IO.File.Delete(strFileName)
            Return True
        Catch ex As Exception
            strError = ex.Message
            Return False
        End Try
    End Function

    Public Shared Function FileDeleteToRecycleBin(ByVal strFileName As String, ByRef strError As String) As Boolean
        Try
            ' OnlyErrorDialogs hides progress and confirmation UI but can still show an error
            ' dialog. A user cancelling throws OperationCanceledException, which returns False
            ' with its message.
            My.Computer.FileSystem.DeleteFile(strFileName, _
                Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
            Return True
        Catch ex As Exception
            strError = ex.Message
            Return False
        End Try
    End Function

    Public Shared Function FileRename(ByVal strOldFileName As String, ByVal strNewFileName As String, ByVal boolOverwrite As Boolean) As String
        Dim strError As String = String.Empty
        If System.IO.File.Exists(strNewFileName) Then
            If Not boolOverwrite Then
                strError = "Destination file already exists."
            Else
                ' If this delete fails, File.Move below fails on the existing file and its message
                ' is returned with the prefix.
                FileDelete(strNewFileName)
            End If
        End If

        If strError = "" Then
            Try
                System.IO.File.Move(strOldFileName, strNewFileName)
            Catch ex As Exception
                strError = ex.Message
            End Try
        End If

        ' Every failure message is prefixed with both names, e.g. "Unable to move file 'a.txt' to
        ' 'b.txt': Destination file already exists."
        If strError <> "" Then strError = "Unable to move file '" & strOldFileName & "' to '" & strNewFileName & "': " & strError
        Return strError
    End Function

    Public Shared Function FileReadAll(ByVal strFileName As String, Optional ByRef strError As String = "") As String
        '
        ' Reads the entire contents of a file and returns a string containing the file contents
        ' return empty string if file does not exist or if there was an error reading the file
        ' optional error string will return error if file does not exist or if there was an error reading the file
        ' 

        If Not FileExists(strFileName) Then
            strError = String.Format("{0} does not exist", strFileName)
            Return String.Empty
        End If

        Try
            strError = String.Empty
            Return System.IO.File.ReadAllText(strFileName)
        Catch ex As Exception
            strError = ex.Message
            Return String.Empty
        End Try
    End Function

    Public Shared Function FileReadAllLines(ByVal strFileName As String, Optional ByRef strError As String = "") As String()
        '
        ' Reads the entire contents of a text file intor lines , populates an array with those strings
        ' optional error string will return error if file does not exist or if there was an error reading the file
        ' 

        Try
            Return System.IO.File.ReadAllLines(strFileName)
        Catch ex As Exception
            strError = ex.Message
            Return New String() {}
        End Try
    End Function

    ''' <summary>
    ''' strError is written only on failure, so the caller must clear it before the call in order to
    ''' test it afterwards.
    ''' </summary>
    Public Shared Function FileReadBytes(ByVal strFileName As String, ByVal intChunkSize As Integer, ByRef intPos As Long, ByRef intRead As Long, ByRef strError As String) As Byte()
        '
        ' Read a 'chunk' of bytes from a file
        ' Returns a byte array of bytes read from the file
        ' Set intPos to tell function where in the file to start reading
        ' Parameter intPos is incremented by the number of bytes read
        ' Parameter intRead tells how many bytes were actually read from the file. 
        '     Note - if you've tried to read from last position of file, then intRead = 0 is returned and a value of 0 for LBound(ReadBytes) 
        '     is returned which will causes an error when processing the array in a for next loop, so calling functions may need to trap for this
        '     intRecs = 0, and act appropriately
        ' Paramater strError contains any error message, check against empty string to check for errors

        Try
            Dim fromStream As System.IO.FileStream = New System.IO.FileStream(strFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            fromStream.Seek(intPos, System.IO.SeekOrigin.Begin)
            ' Example: with a 100-byte file, intPos 80 and intChunkSize 50, this reads 20 bytes
            ' and leaves intPos at 100. The next call reads 0 bytes.
            Dim intBytesToRead As Integer = Math.Min(intChunkSize, fromStream.Length - intPos)
            ' An upper bound of intBytesToRead - 1 gives exactly intBytesToRead elements. When
            ' nothing is left the bound is -1 and the array is empty.
            Dim ReadBytes(intBytesToRead - 1) As Byte
            fromStream.Read(ReadBytes, 0, intBytesToRead)
            fromStream.Close()

            intPos += intBytesToRead
            intRead = intBytesToRead

            Return ReadBytes
        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        End Try
    End Function

    Public Shared Function FileIsAlreadyOpen(strFileName As String) As Boolean
        If Not FileExists(strFileName) Then Return False

        Try
            ' Read access with FileShare.None fails while any other handle is open. Any failure,
            ' including access denied, counts as open.
            Dim strm As System.IO.FileStream = System.IO.File.Open(strFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None)
            strm.Close()
            strm.Dispose()
            Return False
        Catch ex As Exception
            Return True
        End Try
    End Function

    Public Shared Function OpenFileAsStream(strFileName As String, ByRef strError As String, Optional boolLoadAsSeperateByteStream As Boolean = False) As System.IO.Stream
        If Not FileExists(strFileName) Then
            strError = "File not found"
        Else
            Try
                Dim ris As System.IO.Stream = Nothing
                If boolLoadAsSeperateByteStream Then
                    Dim bytBinaryFile() As Byte = BinaryFileLoad(strFileName, strError)
                    ' Exit Function here returns Nothing, with the load error left in strError.
                    If Not strError = String.Empty Then Exit Function

                    ris = New MemoryStream
                    ' After Write the memory stream's position is set back to 0, so a caller can
                    ' read it from the start.
                    ris.Write(bytBinaryFile, 0, bytBinaryFile.Length)
                    ris.Position = 0
                Else
                    ' The file is opened read-write with FileShare.None. The caller owns the
                    ' stream, and the lock lasts until the stream is disposed.
                    ris = New FileStream(strFileName, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                End If
                Return ris
            Catch ex As Exception
                strError = ex.Message
            End Try
        End If

        Return Nothing
    End Function

    Public Shared Function FileWriteAll(ByVal strFileName As String, ByVal strFileContents As String) As String
        '
        ' Write the string contents to the specified file object
        ' Return error message or empty string (check against empty string to check for errors)
        '
        Try
            ' Append False truncates any existing file. StreamWriter's default encoding is UTF-8
            ' without a byte-order mark.
            Using strfile As New StreamWriter(strFileName, False)     ' overwrite any file that is there
                strfile.Write(strFileContents)
                strfile.Close()
            End Using
            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Shared Function FileWriteAppend(ByVal strFileName As String, ByVal strFileContents As String) As String
        '
        ' If the file does not exist, create it
        ' Appends contents to end of file specified, 
        ' adds a carriage-return <CR> and linefeed <LF> to the end of string.
        ' Returns empty string if no error; else returns error message
        '
        Dim objFileStream As FileStream = Nothing
        Dim objStreamWriter As StreamWriter = Nothing

        Try
            If Not FileExists(strFileName) Then
                objFileStream = New System.IO.FileStream(strFileName, FileMode.CreateNew)
            Else
                objFileStream = New System.IO.FileStream(strFileName, FileMode.Append)
            End If

            objStreamWriter = New StreamWriter(objFileStream)

            ' Write file contents, add CR-LF at the end (if your program needs it)
            objStreamWriter.WriteLine(strFileContents)
        Catch ex As Exception
            Return ex.Message
        Finally
            ' The writer is closed first so its buffered text is flushed into the file stream
            ' before the stream closes.
            If Not objStreamWriter Is Nothing Then objStreamWriter.Close()
            If Not objFileStream Is Nothing Then objFileStream.Close()
        End Try

        Return String.Empty
    End Function

    Public Shared Function FileWriteBytes(ByVal strDestFileName As String, intBytes() As Byte, ByVal intPos As Long,
                                          ByVal boolOverwrite As Boolean) As String
        ' save array of bytes 
        ' if intPos > 0 then append to existing file

        Dim strError As String = String.Empty

        ' Only the first chunk (intPos 0) respects boolOverwrite. Later chunks always append.
        If FileExists(strDestFileName) AndAlso Not boolOverwrite AndAlso intPos = 0 Then Return String.Empty

        Dim fs As System.IO.FileStream = Nothing
        Dim bw As BinaryWriter = Nothing

        Try
            Dim fmMode As FileMode = FileMode.Append
            ' intPos is only a mode switch. 0 creates or truncates the file; any other value
            ' appends at the current end, whatever the number.
            If intPos = 0 Then fmMode = FileMode.Create

            fs = New System.IO.FileStream(strDestFileName, fmMode)
            bw = New BinaryWriter(fs)
            bw.Write(intBytes)
        Catch ex As Exception
            Return ex.Message
        Finally
            Try
                If Not fs Is Nothing Then fs.Close()
                If Not bw Is Nothing Then bw.Close()
            Catch ex As Exception
                strError = ex.Message
            End Try
        End Try

        Return strError
    End Function

    Public Shared Function FileWriteBytesWithCallback(ByVal intSourceBytes As Byte(), ByVal strDestFileName As String,
        ByVal intPos As Long, ByVal boolOverwrite As Boolean, dtLastWriteTime As DateTime,
        callback As FileSaveCallback, Optional intBlockSize As Integer = 33536) As String
        ' write out file bytes from request

        Dim strError As String = String.Empty

        If FileExists(strDestFileName) AndAlso Not boolOverwrite AndAlso intPos = 0 Then Return strError

        Dim fs As System.IO.FileStream = Nothing
        Dim bw As BinaryWriter = Nothing

        Try
            Dim intPosTemp As Long = intPos
            Dim fmMode As FileMode = FileMode.Append
            If intPos = 0 Then fmMode = FileMode.Create
            fs = New System.IO.FileStream(strDestFileName, fmMode)
            bw = New BinaryWriter(fs)

            Dim inx As Integer = 0
            While inx < intSourceBytes.Length
                Dim intRequestBytesCount = Math.Min(intBlockSize, intSourceBytes.Length - inx)
                If intRequestBytesCount > 0 Then
                    bw.Write(intSourceBytes, inx, intRequestBytesCount)

                    If Not callback Is Nothing Then
                        intPosTemp += intRequestBytesCount
                        ' The callback gets the absolute position. With intPos 65536, 100000
                        ' source bytes and the default block, it is called with 99072, 132608 and
                        ' 165536.
                        strError = callback.Invoke(intPosTemp)

                        If strError <> "" Then
                            ' returning an error message from a callback indicates that we should stop processing
                            Return strError
                        End If
                    End If
                    inx += intRequestBytesCount
                End If
            End While
        Catch ex As Exception
            Return ex.Message
        Finally
            Try
                If Not bw Is Nothing Then bw.Close()
            Catch ex As Exception
            End Try

            Try
                If Not fs Is Nothing Then fs.Close()
            Catch ex As Exception
            End Try
        End Try

        ' This runs after both streams are closed and is skipped when the callback stops the write
        ' or an exception is returned. It also runs for an empty intSourceBytes, after the file
        ' has been created or truncated.
        FileSetLastWriteTime(strDestFileName, dtLastWriteTime)

        Return strError
    End Function

    ''' <summary>
    ''' Same chunk rules as FileReadBytes, but the chunk is read in blocks of intBlockSize and the
    ''' absolute file position is reported after each block.
    ''' </summary>
    Public Shared Function FileReadBytesWithCallback(strSourceFileName As String, ByVal intChunkSize As Integer, ByRef intPos As Long,
                                                     ByRef intRead As Long, callback As FileSaveCallback, ByRef strError As String,
                                                     Optional intBlockSize As Integer = 33536) As Byte()
        '
        ' Read a 'chunk' of bytes from a file
        ' Returns a byte array of bytes read from the file
        ' Set intPos to tell function where in the file to start reading
        ' Parameter intPos is incremented by the number of bytes read
        ' Parameter intRead tells how many bytes were actually read from the file. 
        '     Note - if you've tried to read from last position of file, then intRead = 0 is returned and a value of 0 for LBound(ReadBytes) 
        '     is returned which will causes an error when processing the array in a for next loop, so calling functions may need to trap for this
        '     intRecs = 0, and act appropriately
        ' Paramater strError contains any error message, check against empty string to check for errors

        'read file bytes
        Dim l As New List(Of Byte)

        Dim fromStream As System.IO.FileStream = Nothing
        Dim reader As BinaryReader = Nothing
        Try
            Dim intPosTemp As Long = intPos

            ' The source is opened for read access only, so the caller needs only read permission
            ' on the source.
            fromStream = New System.IO.FileStream(strSourceFileName, FileMode.Open, FileAccess.Read)
            fromStream.Seek(intPos, System.IO.SeekOrigin.Begin)
            reader = New BinaryReader(fromStream)

            Dim inx As Integer = 0
            Dim intBytesToRead As Integer = Math.Min(intChunkSize, fromStream.Length - intPos)
            While inx < intBytesToRead
                Dim intRequestBytesCount = Math.Min(intBlockSize, intBytesToRead - inx)
                If intRequestBytesCount > 0 Then
                    Dim bytes() As Byte = reader.ReadBytes(intRequestBytesCount)
                    l.AddRange(bytes)

                    If Not callback Is Nothing Then
                        intPosTemp += intRequestBytesCount
                        ' The callback gets the absolute position. With intPos 1000 and the
                        ' default block, the first call reports 34536.
                        strError = callback.Invoke(intPosTemp)

                        ' A stop returns the bytes gathered so far but leaves intPos and intRead
                        ' unchanged, so a caller resuming from intPos starts the chunk over.
                        If strError <> "" Then
                            ' returning an error message from a callback indicates that we should stop processing
                            Return l.ToArray
                        End If
                    End If
                    inx += intRequestBytesCount
                End If
            End While

            intRead = intBytesToRead

            intPos += intRead
        Catch ex As Exception
            strError = ex.Message
            Return l.ToArray
        Finally
            If Not reader Is Nothing Then reader.Close()
            If Not fromStream Is Nothing Then fromStream.Close()
        End Try

        Return l.ToArray
    End Function

    Public Shared Function FileSetLastWriteTime(ByVal strFileName As String, ByVal dtLastWriteTime As DateTime) As String
        '
        ' Sets the date and time a file was last written
        ' Returns empty string if no error; else returns error message
        '
        Try
            ' A missing file is not an error and returns the empty string.
            If Not FileExists(strFileName) Then Return String.Empty

            System.IO.File.SetLastWriteTime(strFileName, dtLastWriteTime)
            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Shared Function FileGetLastWriteTime(ByVal strFileName As String) As DateTime
        '
        ' Gets the date and time a file was last written
        ' Returns an empty date if the file does not exist or there was an error
        '
        If Not FileExists(strFileName) Then Return SwDate.EmptyDate

        Try
            Return System.IO.File.GetLastWriteTime(strFileName)
        Catch ex As Exception
            Return SwDate.EmptyDate
        End Try
    End Function

    Public Shared Function FileSetReadOnly(ByVal strFileName As String, ByVal boolReadOnly As Boolean) As String
        '
        ' Set a file to read-only
        ' Returns empty string if no error; else returns error message
        '

        Try
            ' There is no existence check. On a missing file, setting IsReadOnly throws and the
            ' message is returned; callers such as FileCopy ignore this result.
            Dim fi As New System.IO.FileInfo(strFileName)
            fi.IsReadOnly = boolReadOnly
            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Shared Function FileSetHidden(ByVal strFileName As String, ByVal boolHidden As Boolean) As String
        ' Set a file's hidden attribute

        If Not FileExists(strFileName) Then Return String.Empty

        Try
            Dim fa As FileAttribute = FileAttribute.Hidden
            Dim fi As FileInfo = New FileInfo(strFileName)
            If boolHidden Then
                fi.Attributes = fi.Attributes Or FileAttributes.Hidden
            Else
                ' Attributes are written only when the flag is actually set, so clearing a visible
                ' file does no write.
                If (fi.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden Then
                    fi.Attributes = fi.Attributes And Not FileAttributes.Hidden
                End If
            End If
        Catch ex As Exception
            Return ex.Message
        End Try

        Return String.Empty
    End Function

    Public Shared Function FileIsHidden(ByVal strFileName As String) As Boolean
        '
        ' Check hidden attribute of file
        ' Returns true if file exists and its hidden attribute is checked on
        '
        Try
            Dim fi As New System.IO.FileInfo(strFileName)
            If (fi.Attributes And System.IO.FileAttributes.Hidden) = System.IO.FileAttributes.Hidden Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function FileIsReadOnly(ByVal strFileName As String) As Boolean
        '
        ' Check read-only status of file
        ' Returns true if file is read-only; else returns false
        '
        Try
            Dim fi As New System.IO.FileInfo(strFileName)
            Return fi.IsReadOnly
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function FileIsInUse(ByVal strFileName As String) As Boolean
        Dim objStream As FileStream = Nothing

        If Not System.IO.File.Exists(strFileName) Then Return False

        Try
            ' Asking for read-write access with no sharing fails while any other handle is open.
            ' It also fails on a read-only file or one the user cannot write, and all of these
            ' report True.
            objStream = New FileStream(strFileName, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Return False
        Catch ex As Exception
            Return True
        Finally
            If Not objStream Is Nothing Then
                objStream.Close()
                objStream.Dispose()
            End If
        End Try
    End Function

    Public Shared Function FileLaunch(ByVal strFileName As String, Optional ByVal strArguments As String = "") As String
        '
        ' Launch a file
        ' Returns empty string if no error; else returns error message
        '
        Try
            If Not FileExists(strFileName) Then
                Return "The file does not exist"
            End If
            ' In .NET Framework, Process.Start with a file name goes through the shell, so
            ' documents open in their associated program. Mono does not hand a document on:
            ' there "\" becomes "/" and xdg-open gets the document.
            If Path.DirectorySeparatorChar = "/"c Then
                strFileName = strFileName.Replace("\", "/")
                If Not strFileName.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then strArguments = """" & strFileName & """" : strFileName = "xdg-open"
            End If
            Process.Start(strFileName, strArguments)
            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Returns true if the file extension is one of the known image types
    ''' </summary>
    Public Shared Function FileIsImageType(ByVal strFileName As String) As Boolean
        Dim strExt As String = FileSpecFileExt(strFileName).ToLower
        Dim arrExt() As String = {
            "bmp", "jpg", "png", "gif", "wmf", "tiff", "svg"}
        ' Extensions are compared lower-case against this list only. "Photo.JPG" is an image;
        ' "photo.jpeg" and "scan.tif" are not.
        Return Array.IndexOf(arrExt, strExt) >= 0
    End Function

#End Region

#Region "File Name & Path Functions"

    Public Shared Function FileSpecCleanFileName(ByVal strFileName As String, Optional ByVal strReplacementChar As String = "_", Optional ByVal strAdditionalIllegalChars() As String = Nothing) As String
        '
        ' Replace any illegal characters in a file name
        '
        Dim strBuf As String = String.Empty

        For Each c As Char In strFileName.ToCharArray()
            ' "*" is in IllegalFilenameChars, so with the default replacement "a:b*c" becomes
            ' "a_b_c".
            If SwString.StrCharInSet(c, IllegalFilenameChars) Then
                strBuf &= strReplacementChar
            ElseIf strAdditionalIllegalChars IsNot Nothing AndAlso SwString.StrCharInSet(c, strAdditionalIllegalChars) Then
                strBuf &= strReplacementChar
            Else
                strBuf &= c
            End If
        Next

        Return strBuf
    End Function

    Public Shared Function FileSpecIsSafeFileName(ByVal strFileName As String,
            Optional ByVal strAdditionalIllegalChars() As String = Nothing, Optional ByRef strOtherBadCharFound As String = "") As Boolean
        '
        ' Check if there are any illegal characters in a file name
        '
        For Each strIllegalChar In IllegalFilenameChars
            If strFileName.Contains(strIllegalChar) Then Return False
        Next

        If Not strAdditionalIllegalChars Is Nothing Then
            For Each strIllegalChar In strAdditionalIllegalChars
                If strFileName.Contains(strIllegalChar) Then Return False
            Next
        End If

        For Each c As Char In strFileName.ToCharArray
            ' Characters below space and above Chr(127) fail, so a non-ASCII name such as
            ' "résumé.txt" is rejected. Only this check fills strOtherBadCharFound, and it runs
            ' after the listed characters.
            If c < " "c OrElse c > Chr(127) Then
                strOtherBadCharFound = c
                Return False
            End If
        Next
        Return True
    End Function

    Public Shared Function FileSpecSanitizeFileName(ByVal strFileName As String, Optional ByVal strAdditionalIllegalChars() As String = Nothing) As String
        '
        ' strip out any illegal characters in a file name
        '
        If strFileName Is Nothing Then strFileName = String.Empty

        For Each strIllegalChar In IllegalFilenameChars
            ' Characters are removed rather than replaced, so "a:b?.txt" becomes "ab.txt".
            strFileName = strFileName.Replace(strIllegalChar, "")
        Next

        If Not strAdditionalIllegalChars Is Nothing Then
            For Each strIllegalChar In strAdditionalIllegalChars
                strFileName = strFileName.Replace(strIllegalChar, "")
            Next
        End If

        Return strFileName
    End Function

    Public Shared Function FileSpecEqual(ByVal strFileSpec1 As String, ByVal strFileSpec2 As String) As Boolean
        '
        ' Checks to see if two file specs are equal
        ' Check for trailing slash - fxn assumes you are comparing a file spec to a path, so path must have trailing slash
        '
        Return FileSpecWithoutTrailingSlash(strFileSpec1.ToLower) = FileSpecWithoutTrailingSlash(strFileSpec2.ToLower)
    End Function

    Public Shared Function FileSpecNoTrailingSlash(ByVal strFileSpec As String) As String
        '
        ' Strips the trailing slash from a path name and returns the file spec
        ' Returns path name with trailing slash removed, otherwise just return the original path
        '

        If strFileSpec Is Nothing Then strFileSpec = String.Empty
        ' Only one trailing backslash or slash is removed, the same result as FileSpecWithoutTrailingSlash.
        If strFileSpec.EndsWith("\") OrElse strFileSpec.EndsWith("/") Then
            Return Left(strFileSpec, strFileSpec.Length - 1)
        Else
            Return strFileSpec
        End If
    End Function

    Public Shared Function FileSpecWithTrailingSlash(ByVal strFileSpec As String, ByVal boolWithTrailingSlash As Boolean) As String
        '
        ' Ensures that if a file path ends with a trailing slash, then it adds a backslash or removes the trailing backslash depending 
        ' on the state of parameter boolWithTrailingSlash. Call this function if you want to pass in a specific string and ensure file path has 
        ' trailing slash or no trailing slash
        ' Note: assumes that if filespec is passed in that it does not have a trailing slash, so if you want to ensure that a filespec is absolute
        ' without determining what the fully qualified path is first, then just call FileSpecWithoutTrailingSlash(filespec) to strip off the trailing backslash
        ' Returns path name with trailing slash added or removed, depending on boolWithTrailingSlash, otherwise just return the original path
        '
        If boolWithTrailingSlash Then
            Return FileSpecWithTrailingSlash(strFileSpec)
        Else
            Return FileSpecWithoutTrailingSlash(strFileSpec)
        End If
    End Function

    Public Shared Function FileSpecWithTrailingSlash(ByVal strFileSpec As String) As String
        '
        ' Ensures that if a file path ends with a trailing slash, then it adds a backslash
        ' Returns path name with trailing slash, otherwise just return the original path
        '
        If strFileSpec Is Nothing Then strFileSpec = String.Empty

        ' An empty or null spec becomes "\", the root of the current drive. This is why some
        ' callers test for empty before calling it.
        If Not strFileSpec.EndsWith("\") AndAlso Not strFileSpec.EndsWith("/") Then
            Return strFileSpec & "\"
        Else
            Return strFileSpec
        End If
    End Function

    Public Shared Function FileSpecWithoutTrailingSlash(ByVal strFileSpec As String) As String
        '
        ' Ensures that if a file path ends with a trailing backslash, then it strips it off
        ' Returns path name without trailing backslash, otherwise just return the original path
        '
        If strFileSpec Is Nothing Then strFileSpec = String.Empty

        If Not strFileSpec.EndsWith("\") AndAlso Not strFileSpec.EndsWith("/") Then
            Return strFileSpec
        Else
            Return SwString.StrLeft(strFileSpec, strFileSpec.Length - 1)
        End If
    End Function

    Public Shared Function FileSpecWithLeadingSlash(ByVal strFileSpec As String) As String
        '
        ' Ensures that if a file path ends with a leading slash, then it adds a backslash
        ' Returns path name with leading slash, otherwise just return the original path
        '
        If strFileSpec Is Nothing Then strFileSpec = String.Empty

        ' Only a backslash is tested here, while FileSpecWithoutLeadingSlash also strips "/".
        If Not strFileSpec.StartsWith("\") Then
            Return "\" & strFileSpec
        Else
            Return strFileSpec
        End If
    End Function

    Public Shared Function FileSpecWithoutLeadingSlash(ByVal strFileSpec As String) As String
        '
        ' Ensures that if a file path ends with a leading slash, then it strips it off
        ' Returns path name without leading backslash, otherwise just return the original path
        '
        If strFileSpec Is Nothing Then strFileSpec = String.Empty

        If strFileSpec.StartsWith("\") OrElse strFileSpec.StartsWith("/") Then
            Return Mid(strFileSpec, 2)
        Else
            Return strFileSpec
        End If
    End Function

    Public Shared Function FileSpecPath(ByVal strFileSpec As String, Optional ByVal boolIncludeTrailingSlash As Boolean = True) As String
        '
        ' Extracts the file path from a file spec
        '
        Dim intLoc As Integer
        Dim strReturnVal As String

        If strFileSpec Is Nothing Then strFileSpec = String.Empty
        ' A spec ending in "\" is treated as a folder and returned whole.
        If (Right(strFileSpec, 1) = "\" OrElse Right(strFileSpec, 1) = "/") Then
            strReturnVal = strFileSpec
        Else
            ' Find the last 'backslash' (or slash, the form Mono returns) in the name.
            intLoc = Math.Max(InStrRev(strFileSpec, "\"), InStrRev(strFileSpec, "/"))
            If (intLoc = 0) Then
                strReturnVal = ""
            Else
                strReturnVal = Left(strFileSpec, intLoc)
            End If
        End If

        ' add trailing or leading slash if param intIncludeTrailingSlash = TRUE
        If boolIncludeTrailingSlash Then
            ' A spec with no backslash gives "", which becomes "\" when boolIncludeTrailingSlash
            ' is True. "file.txt" gives "\"; "C:\dir\file.txt" gives "C:\dir\".
            If Right(strReturnVal, 1) <> "\" AndAlso Right(strReturnVal, 1) <> "/" Then
                strReturnVal = strReturnVal & "\"
            End If
        Else
            If Right(strReturnVal, 1) = "\" OrElse Right(strReturnVal, 1) = "/" Then strReturnVal = Left(strReturnVal, strReturnVal.Length - 1)
        End If

        Return strReturnVal
    End Function

    Public Shared Function FileSpecDrive(ByVal strFileSpec As String) As String
        '
        ' Extracts a the disk drive from a file spec
        '
        If strFileSpec Is Nothing Then strFileSpec = String.Empty
        ' check for : in second character
        If Mid(strFileSpec, 2, 1) = ":" Then
            ' Only the second character is tested, so the first is returned upper-cased even if it
            ' is not a letter. FileSpecHasDriveLetter adds the letter check.
            Return UCase(Left(strFileSpec, 1))
        ElseIf Left(strFileSpec, 1) = "/" Then
            ' A Unix path has no drive letter: its disk is the longest mount point that holds it.
            Dim strRoot As String = "/"
            For Each objDrive As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives()
                If (strFileSpec.Replace("\", "/") & "/").StartsWith(objDrive.Name.TrimEnd("/"c) & "/") AndAlso objDrive.Name.Length > strRoot.Length Then strRoot = objDrive.Name
            Next
            Return strRoot
        Else
            Return ""
        End If
    End Function

    Public Shared Function FileSpecHasDriveLetter(ByVal strFileSpec As String) As Boolean
        '
        ' Determines if a file spec has a drive letter specified, does not check to see if it is valid drive letter
        '
        If strFileSpec Is Nothing Then
            Return False
        ElseIf strFileSpec.Length < 2 Then
            Return False
        ElseIf Mid(strFileSpec, 2, 1) <> ":" Then
            Return False
        ElseIf Char.IsLetter(strFileSpec.Chars(0)) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function FileSpecFileName(ByVal strFileSpec As String) As String
        '
        ' Extracts the file name from a file spec (includes any file extension, but does NOT include trailing dot "." if file name does not have an extension)
        '
        Dim intLoc As Integer

        If strFileSpec Is Nothing Then strFileSpec = String.Empty
        ' Backslash and slash (the form Mono returns) separate folders. "C:\dir\" gives "".
        If (Right(strFileSpec, 1) = "\" OrElse Right(strFileSpec, 1) = "/") Then
            Return ""
        Else
            ' Find the last 'backslash' in the name.
            intLoc = Math.Max(InStrRev(strFileSpec, "\"), InStrRev(strFileSpec, "/"))
            If (intLoc = 0) Then
                Return strFileSpec
            Else
                Return Mid(strFileSpec, intLoc + 1)
            End If
        End If
    End Function

    Public Shared Function FileSpecFileExt(ByVal strFileSpec As String) As String
        '
        ' Extracts the file extension from a file spec
        '
        Dim intLoc As Integer

        If strFileSpec Is Nothing Then strFileSpec = String.Empty
        If (Right(strFileSpec, 1) = "\" OrElse Right(strFileSpec, 1) = "/") Then
            Return ""
        Else
            ' Find the last 'dot' in the name.
            intLoc = InStrRev(strFileSpec, ".")
            ' This is the text after the last dot, without the dot: "archive.tar.gz" gives "gz",
            ' and no dot gives "".
            If (intLoc = 0) Then
                Return ""
            Else
                Return Mid(strFileSpec, intLoc + 1)
            End If
        End If
    End Function

    Public Shared Function FileSpecIsFileExt(ByVal strFileSpec As String, ByVal strExt As String) As Boolean
        '
        ' Extracts the file extension from a file spec and compares it to the one provided
        '
        Dim strFileExt As String = FileSpecFileExt(strFileSpec).ToLower

        ' Pass the extension without a leading dot ("pdf", not ".pdf"). The match ignores case.
        Return strFileExt.Equals(strExt.ToLower)
    End Function

    Public Shared Function FileSpecIsFileExt(ByVal strFileSpec As String, ByVal strExts() As String) As Boolean
        '
        ' Extracts the file extension from a file spec and compares it to the ones provided, returns true if match
        '
        For Each strExt As String In strExts
            If FileSpecIsFileExt(strFileSpec, strExt) Then Return True
        Next

        Return False
    End Function

    Public Shared Function FileSpecWithoutExt(ByVal strFileSpec As String) As String
        '
        ' Extracts file name from the file spec, peels off the file extension part
        '
        Dim intLoc1 As Integer
        Dim intLoc2 As Integer

        If strFileSpec Is Nothing Then strFileSpec = String.Empty
        intLoc1 = InStrRev(strFileSpec, ".")

        If intLoc1 > 0 Then
            intLoc2 = Math.Max(InStrRev(strFileSpec, "\"), InStrRev(strFileSpec, "/"))
            ' A dot counts only if it comes after the last backslash or slash. "C:\dir\file.txt" gives
            ' "C:\dir\file"; "C:\v1.2\file" is unchanged.
            If intLoc2 = 0 OrElse intLoc2 < intLoc1 Then
                Return Left(strFileSpec, intLoc1 - 1)
            Else
                Return strFileSpec
            End If
        Else
            Return strFileSpec
        End If
    End Function

    Public Shared Function FileSpecFilePrefix(ByVal strFileSpec As String) As String
        '
        ' Extracts the file name prefix from a file name (the name without the extension)
        '
        Dim intLoc As Integer
        Dim strName As String

        If strFileSpec Is Nothing Then strFileSpec = String.Empty
        strName = FileSpecFileName(strFileSpec)

        If strName = "" Then
            Return ""
        Else
            ' Find the last 'dot' in the name.
            intLoc = InStrRev(strName, ".")
            If (intLoc = 0) Then
                Return strName
            Else
                ' Only the last extension is cut: "C:\dir\report.v2.pdf" gives "report.v2".
                Return Left(strName, intLoc - 1)
            End If
        End If
    End Function

    Public Shared Function FileSpecAbsolute(ByVal strFileSpec As String, ByVal strDefaultPath As String) As String
        '
        ' Creates the full path filename using a path and a name. Properly inserts a backslash
        ' between the path and name.
        '
        If strFileSpec Is Nothing Then strFileSpec = String.Empty
        If strFileSpec = "" Then
            Return ""
        ElseIf FileSpecDrive(strFileSpec) <> "" OrElse strFileSpec.StartsWith("\\") Then
            ' return if file spec is full path (determined by checking for presence of drive letter)
            Return strFileSpec
        Else
            Return FileSpecWithTrailingSlash(strDefaultPath) & strFileSpec
        End If
    End Function

    ''' <summary>
    ''' The file spec with / separators, each part that exists on disk only in another case under the
    ''' case it has there: "/APP/DB/PARTS.MDB" gives "/app/Db/Parts.mdb" on a case-sensitive file system,
    ''' the file Windows would open. Parts found in no case stay as given.
    ''' </summary>
    Public Shared Function FileSpecRealCase(ByVal strFileSpec As String) As String
        Dim strReal As String = Nothing
        For Each strPart As String In strFileSpec.Replace("\", "/").Split("/"c)
            Dim strDir As String = If(strReal Is Nothing, ".", If(strReal = "", "/", strReal))
            Dim strFound As String = strPart
            If strPart <> "" AndAlso Not File.Exists(Path.Combine(strDir, strPart)) AndAlso Not Directory.Exists(Path.Combine(strDir, strPart)) AndAlso Directory.Exists(strDir) Then
                strFound = If(Directory.GetFileSystemEntries(strDir).Select(Function(s) Path.GetFileName(s)).FirstOrDefault(Function(s) String.Equals(s, strPart, StringComparison.OrdinalIgnoreCase)), strPart)
            End If
            strReal = If(strReal Is Nothing, strFound, strReal & "/" & strFound)
        Next
        Return strReal
    End Function

    Public Shared Function FileSpecRelativeTo(ByVal strFileSpec As String, ByVal strFileSpecAncestor As String, Optional ByRef boolIsValidAncestor As Boolean = False) As String
        '
        ' Returns the the relative path of a file, given an "ancestor" path. For example,
        '     FileSpecRelativeTo("a:\dir1\dir2\file.txt", "a:\dir1 ) returns  "dir2\file.txt"
        '     FileSpecRelativeTo("a:\dir1\dir2\file.txt", "a:\dir1\" ) returns  "dir2\file.txt"
        ' If the the strFileSpecAncestor is not an "ancestor" of strFileSpec, then boolIsValidAncestor is 
        ' set to FALSE and the return value is undefined. For example,
        '     FileSpecRelativeTo("a:\dir1\dir2\file.txt", "a:\dir2 ) returns <return value undefined> AND boolIsValidAncestor = false
        '     FileSpecRelativeTo("a:\dir1\dir2\file.txt", "b:\dir1" ) returns  <return value undefined> AND boolIsValidAncestor = false
        '
        If strFileSpec Is Nothing Then strFileSpec = String.Empty
        strFileSpec = FileSpecNoTrailingSlash(strFileSpec)
        strFileSpecAncestor = FileSpecNoTrailingSlash(strFileSpecAncestor)

        If Left(strFileSpec.ToLower, strFileSpecAncestor.Length) <> strFileSpecAncestor.ToLower OrElse
            (strFileSpec.Length > strFileSpecAncestor.Length AndAlso Not "\/".Contains(Mid(strFileSpec, strFileSpecAncestor.Length + 1, 1))) Then
            boolIsValidAncestor = False
            Return String.Empty
        ElseIf strFileSpec.Length = strFileSpecAncestor.Length Then
            ' file spec is the ancestor, relative path is ""
            boolIsValidAncestor = True
            Return String.Empty
        Else
            boolIsValidAncestor = True
            ' Adding 2 skips the ancestor and its separating backslash. "C:\a\b\f.txt" relative to
            ' "C:\a" starts at character 6, giving "b\f.txt". The prefix test ignores case.
            Return Mid(strFileSpec, strFileSpecAncestor.Length + 2)
        End If
    End Function

    Public Shared Function FileSpecGetParent(strFileSpec As String, Optional intLevelsUp As Integer = 1, Optional boolIncludeTrailingSlash As Boolean = False) As String
        ' Returns the parent directory of the path given in strDirectory.
        Dim intLoc As Integer
        If strFileSpec Is Nothing Then strFileSpec = String.Empty
        For inx As Integer = 1 To intLevelsUp
            intLoc = Math.Max(InStrRev(strFileSpec, "\"), InStrRev(strFileSpec, "/"))
            If intLoc = 0 Then
                Return String.Empty
            End If
            ' Each level cuts at the last backslash or slash. "C:\a\b\c" up 2 gives "C:\a"; "C:\a" up 2
            ' gives "C:" and then "", because no separator remains. IIf returns Object, hence
            ' CInt.
            strFileSpec = Left(strFileSpec, intLoc - CInt(IIf(boolIncludeTrailingSlash, 0, 1)))
        Next
        Return strFileSpec
    End Function

    Public Shared Function FileSpecDepth(ByVal strFileSpec As String) As Integer
        '
        ' Returns the number of folders in a full path name
        '
        If strFileSpec Is Nothing Then strFileSpec = String.Empty

        If strFileSpec.StartsWith("\\") Then
            strFileSpec = Mid(strFileSpec, 3)
            ' remove drive letter
        ElseIf Mid(strFileSpec, 2, 2) = ":\" Then
            strFileSpec = Mid(strFileSpec, 4)
        End If

        ' remove trailing backslash
        If strFileSpec.EndsWith("\") Then
            strFileSpec = Left(strFileSpec, strFileSpec.Length - 1)
        End If

        Dim intLevels As Integer = 0
        For Each ch As Char In strFileSpec.ToCharArray
            If ch = "\"c Then intLevels += 1
        Next

        ' The file name counts as a level. "C:\a\b\file.txt" becomes "a\b\file.txt" with two
        ' backslashes, giving 3. "\\server\share\x" also gives 3, and an empty spec gives 1.
        Return intLevels + 1
    End Function

    Public Shared Function FileSpecVersionNumber(ByVal strFileSpec As String, Optional ByVal strVersionPrefix As String = "_v") As String
        ' Returns file version number if file name has "_v" followed by a timestamp,
        ' otherwise return an empty string 
        '
        If strFileSpec Is Nothing Then strFileSpec = String.Empty
        strFileSpec = FileSpecFileName(strFileSpec)
        Dim strTemp As String = SwString.StrRightAfterString(strFileSpec.ToLower, strVersionPrefix.ToLower, "")

        ' The trailing extension is cut, so "1.2.3.msi" after the prefix becomes "1.2.3". The
        ' result is lower-case.
        Return FileSpecFilePrefix(strTemp)
    End Function

    Public Shared Function FileSpecMatchesPattern(ByVal strFileSpec As String, ByVal strPattern As String) As Boolean
        ' pattern can be an exact match or contain wildcards, i.e. *, ?
        '
        If strFileSpec Is Nothing Then strFileSpec = String.Empty

        strFileSpec = FileSpecFileName(strFileSpec)

        ' Regex characters are escaped first, so the "." made from "?" and the ".*" made from "*"
        ' keep their regex meaning. For example, "rep?rt*.txt" becomes "rep.rt.*\.txt". Other regex
        ' characters such as "+", "(" or "[" are escaped and match literally.
        strPattern = Regex.Escape(strPattern).Replace("\?", ".").Replace("\*", ".*")
        Dim regexPattern As Regex = New Regex(strPattern)

        Dim m As Match = Regex.Match(strFileSpec, strPattern, RegexOptions.IgnoreCase Or RegexOptions.ExplicitCapture)
        ' Regex.Match accepts a match anywhere in the name, so a match counts only when its length
        ' equals the whole file name, which means it must start at the first character. "*.txt"
        ' therefore rejects "notes.txt.bak".
        Return m.Success AndAlso m.Length = strFileSpec.Length
    End Function

    Public Shared Function FileSpecFitControlWidth(ByVal strFileSpec As String, ByVal ctl As System.Windows.Forms.Control,
        Optional ByVal strExtraText As String = "", Optional ByVal dblWidth As Double = -1.0) As String
        ' Given file fitSpec, control, and optional extra text to accompany file spec, trims 
        ' long file path to fit within width of control
        ' ex: .Text = FileSpecFitControlWidth(strFileSpec, lblControl, "File title: ")
        '

        Dim g As System.Drawing.Graphics = Nothing
        Dim strRet As String = String.Empty

        Try
            If strFileSpec Is Nothing Then strFileSpec = String.Empty
            ' The default of -1 means the control's own width is used.
            If dblWidth < 0.0 Then dblWidth = ctl.Width
            strRet = strFileSpec

            g = ctl.CreateGraphics
            Dim dblWidthAvailableForFileSpec As Double = dblWidth
            dblWidthAvailableForFileSpec -= g.MeasureString(strExtraText, ctl.Font).Width
            ' If the extra text alone fills the width, the spec is returned unchanged.
            If dblWidthAvailableForFileSpec <= 0 Then Exit Try

            If strFileSpec = String.Empty Then Exit Try

            Dim arr As String() = strFileSpec.Split(New Char() {"\"c})
            ' Specs with fewer than three segments, such as "C:\f.txt", are returned unchanged.
            If arr.Length < 3 Then Exit Try

            Dim strNewFileSpec As String = String.Empty
            Dim ifrom As Integer = arr.Length - 1
            ' Each pass replaces one more leading folder with "..". For "C:\a\b\c\f.txt" the
            ' candidates are "C:\a\b\c\f.txt", "C:\..\b\c\f.txt", "C:\..\..\c\f.txt" and
            ' "C:\..\..\..\f.txt"; the first that fits wins.
            For i As Integer = 1 To ifrom
                ' start with this
                ' C:\directory\..\..\filename.ext
                strNewFileSpec = arr(0)
                For j As Integer = 1 To i - 1
                    ' then produce these
                    ' C:\directory\..\filename.ext
                    strNewFileSpec &= "\.."
                Next
                ' or these
                ' C:\directory\..\..\..\filename.ext
                For k As Integer = i To ifrom
                    strNewFileSpec &= "\" & arr(k)
                Next

                If g.MeasureString(strNewFileSpec, ctl.Font).Width <= dblWidthAvailableForFileSpec Then
                    strRet = strNewFileSpec
                    Exit Try
                End If
            Next

            ' If no candidate fits, the last and shortest one is returned even though it is still
            ' too wide.
            Return strNewFileSpec
        Catch ex As Exception
        Finally
            ' Graphics from CreateGraphics must be disposed, and Finally covers every exit,
            ' including the Return inside the Try.
            If Not g Is Nothing Then g.Dispose()
        End Try
        Return strRet
    End Function

    Public Shared Function FilePathEnsureExtension(ByVal strPath As String, ByVal strExt As String) As String
        '
        ' check that the extension specified is at the end of the file path
        If strExt = String.Empty Then
            Return strPath
        Else
            ' add extension if does not exist
            Dim strReturn As String = FileSpecWithoutExt(strPath)
            strReturn = strReturn & "." & SwString.StrRightAfterLastString(strExt, ".", strExt)
            Return strReturn
        End If
    End Function

    Public Shared Function FileFind(ByVal strFileName As String, ByVal strRootPath As String) As String
        '
        ' Returns full path of given file name as soon as first occurrence of name is found, starting with given root path
        '
        strRootPath = FileSpecWithTrailingSlash(strRootPath)
        ' The search is depth-first. The root is checked before any subfolder, the first hit in
        ' enumeration order is returned, and there is no depth limit.
        If FileExists(strRootPath & strFileName) Then Return (strRootPath & strFileName)

        For Each strFullDirectory In SwDirectory.DirectoryGetDirectories(strRootPath)
            Dim strFileFullPath As String = FileFind(strFileName, strFullDirectory)
            If strFileFullPath <> String.Empty Then Return strFileFullPath
        Next

        Return String.Empty
    End Function

    Public Shared Function FileFindLatestMsiVersion(strRootPath As String, strMsiPrefix As String, ByRef verLatest As Version) As String
        '
        ' return latest msi based on version stamp
        ' 
        Dim strLatestMsi As String = String.Empty
        ' verLatest is left unchanged when no file is found.
        If strRootPath = System.String.Empty OrElse Not SwDirectory.DirectoryExists(strRootPath) Then Return strLatestMsi

        Dim arrMsi() As String = SwDirectory.DirectoryGetFiles_DEPRECATED(strRootPath, strMsiPrefix & "*.msi")
        If arrMsi Is Nothing OrElse arrMsi.Length = 0 Then Return strLatestMsi

        For Each strMsiFile In arrMsi
            Dim verThis As New Version("0.0.0")
            Try
                ' Names without a parseable version count as 0.0.0, because Version needs at least
                ' major.minor. The first file sets the baseline, and ties keep the earlier file.
                verThis = New Version(FileSpecVersionNumber(strMsiFile, "_v"))
            Catch ex As Exception
            End Try

            If strLatestMsi = String.Empty Then
                strLatestMsi = strMsiFile
                verLatest = verThis
            ElseIf verThis.CompareTo(verLatest) > 0 Then
                ' verthis is > verlatest
                strLatestMsi = strMsiFile
                verLatest = verThis
            End If
        Next

        Return strLatestMsi
    End Function

    Public Shared Function GetLatestFileVersion(strRootPath As String, strFileNamePrefix As String, strFileNameExt As String) As String
        Dim strVersionLatest As String = "0.0.0"
        Dim strFoundMsi As String = String.Empty

        Dim arrMsi() As String = SwDirectory.DirectoryGetFiles_DEPRECATED(strRootPath, strFileNamePrefix & "*." & strFileNameExt)
        If arrMsi Is Nothing OrElse arrMsi.Length = 0 Then Return String.Empty

        For Each strMsiFile In arrMsi
            Dim strVersionThis As String = FileSpecVersionNumber(strMsiFile, "_v")
            ' Starting from "0.0.0", a file is picked only if its version is later than that. With
            ' no such file the result is empty.
            If SwString.StrVersionNumberBIsLaterThanA(strVersionLatest, strVersionThis) Then
                strVersionLatest = strVersionThis
                strFoundMsi = strMsiFile
            End If
        Next

        Return strFoundMsi
    End Function

    Public Shared Function FileCompareLastWriteTime(strFileName1 As String, strFileName2 As String) As Integer
        ' -1 = file 1 older than file 2
        ' 0 = files entry dates equal 
        ' 1 = file 1 newer than file 2
        Dim dt1 As DateTime = SwDate.RoundDownToNearestSecond(FileGetLastWriteTime(strFileName1))
        Dim dt2 As DateTime = SwDate.RoundDownToNearestSecond(FileGetLastWriteTime(strFileName2))
        Return SwLong.Compare(dt1.Ticks, dt2.Ticks)
    End Function

    Public Shared Function PathListFindFile(ByVal strFileSpec As String, ByVal strPathList As String, Optional ByVal boolRecurse As Boolean = False) As String
        '
        ' Searches for strFileSpec along a list of paths (strPathList). The paths are separated by semicolons. If strFileSpec
        ' is an absolute path (hard drive or UNC), then strPathList is ignored. If bRecurse = True, then paths are recursively
        ' searched, otherwise each paths are searched only for the filename itself. Ex: wave files are in C:\sounds, myfile.txt
        ' is in C:\, myprogram.exe is in C:\program\games and C:\dir1\dir2. If strPathList = C:\;C:\program\games;c:\dir1, then
        ' FindFile(sndWhistle.wav, strPathList, false) = C:\sounds\wave.txt, Findfile(wave.txt, strPathList, false) = C:\wave.txt, but 
        ' Findfile(myprogram.exe, strPathList, false) returns an empty string. However, if the recursion flag is set to true, then 
        ' Findfile(myprogram.exe, strPathList, true) will return the first occurrence - C:\program\game\myprogram.exe. Function returns empty string if not
        ' found.
        '
        If strPathList = "" Then
            ' An empty list becomes an empty array, so the result is empty unless strFileSpec has
            ' a drive letter and boolRecurse is False.
            Return PathListFindFile(strFileSpec, New String() {}, boolRecurse)
        Else
            Return PathListFindFile(strFileSpec, strPathList.Split(New Char() {";"c}), boolRecurse)
        End If
    End Function

    Public Shared Function PathListFindFile(ByVal strFileSpec As String, ByVal strPathList() As String, Optional ByVal boolRecurse As Boolean = False) As String
        '
        ' Same as previous function but array of strings is passed in rather than a semicolon-delimited list, e.g. 
        ' Instead of: FindFile(name, "c:\path1;c:\path2"), where returned value is separated by semicolons), 
        ' you would pass in an array of strings({"c:\path1", "c:\path2"}).
        ' 
        If Not boolRecurse Then
            If strFileSpec = "" Then
                Return String.Empty
            ElseIf FileSpecDrive(strFileSpec) <> "" Then
                ' Specified file name contains drive letter, so it is absolute filespec
                If System.IO.File.Exists(strFileSpec) Then
                    Return strFileSpec
                Else
                    Return String.Empty
                End If
            Else
                For Each strPath In strPathList
                    ' The trailing backslash is trimmed so exactly one separator is used when
                    ' joining.
                    If strPath.EndsWith("\") Then strPath = Left(strPath, strPath.Length - 1)
                    If System.IO.File.Exists(strPath & "\" & strFileSpec) Then
                        Return strPath & "\" & strFileSpec
                    End If
                Next
                Return String.Empty
            End If
        Else
            For Each strPath As String In strPathList
                ' Each listed path is searched in full, subfolders included, before the next one.
                Dim strFileFound As String = FileFind(strFileSpec, strPath)
                If strFileFound <> String.Empty Then Return (strFileFound)
            Next
            Return String.Empty
        End If
    End Function

    Public Shared Function PathListAddPath(ByVal strPathList As String, ByVal strNewPath As String, Optional ByVal boolInsertAtFront As Boolean = False) As String
        ' Adds paths to a semicolon-separated list of paths. By default, paths are added to the end of the list, unless
        ' boolInsertAtFront = TRUE. Method checks to make sure that the new path is NOT already present in the list BEFORE adding

        strNewPath = FileSpecWithTrailingSlash(strNewPath)
        For Each strPath As String In strPathList.Split(New Char() {";"c})
            ' The duplicate test ignores case and a trailing backslash. The added entry always
            ' ends with "\".
            If FileSpecWithTrailingSlash(strPath.ToLower) = strNewPath.ToLower Then Return strPathList
        Next

        If boolInsertAtFront Then
            Return strNewPath & ";" & strPathList
        Else
            Return strPathList & ";" & strNewPath
        End If
    End Function

    Public Shared Function PathListGetPath(ByVal strPathList As String, ByVal intIndex As Integer) As String
        ' If given a list of semicolon-delimited paths, returns the one at given intIndex
        ' return empty string if error
        Try
            ' intIndex is 1-based: "a;b;c" with 2 gives "b". An index of 0 or one past the end
            ' gives the empty string through the exception.
            Return (strPathList.Split(New Char() {";"c})(intIndex - 1))
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Set by ApplicationPathSet. When non-empty, ApplicationPath returns it as given, with no
    ''' folder stripping.
    ''' </summary>
    Private Shared mstrApplicationPathOverride As String

    Public Shared Sub ApplicationPathSet(strApplicationPath As String)
        mstrApplicationPathOverride = strApplicationPath
    End Sub

    Public Shared Function ApplicationPathWithTrailingSlash() As String
        '
        ' See ApplicationPath
        '
        Return FileSpecWithTrailingSlash(ApplicationPath(2))
    End Function

    Public Shared Function ApplicationPath(Optional ByVal intDevLevelsUp As Integer = 2) As String
        ' Same as application path, except:
        ' if current working directory is at drive:\path\bin\debug, will strip off the last 2 levels from drive:\path\
        ' if current working directory is at drive:\path\bin, will strip off the last level from drive:\path\
        ' else, just return drive:\path\
        '
        ' Note - standard VB.NET Environment.CurrentDirectory does not work for Web if run under ASPX, it returns the directory 
        '        of the aspx.exe file, which is C:\Windows\System32 or C:\Windows\SysWOW64, but this changes depending on the context.
        '        However it probably works in a normal windows application
        '        System.Windows.Forms.Application.StartupPath fails in an ASP.NET project (Server Error - The given path's format is not supported.)

        ' This returns the path of the object that calls the function, not the ApplicationPath function itself.

        If Not mstrApplicationPathOverride = "" Then Return mstrApplicationPathOverride

        Dim strPath As String
        Try
            strPath = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
        Catch ex As Exception
            Dim ass As System.Reflection.Assembly = System.Reflection.Assembly.GetCallingAssembly
            Dim strCodeBase As String = ass.CodeBase
            Dim intLoc As Integer = InStr(strCodeBase, "///")
            If intLoc = -1 Then Throw New ApplicationException("Unable to determine Application Path")
            strPath = System.IO.Path.GetDirectoryName(Mid(strCodeBase, intLoc + 3).Replace("/", "\"))
            ' In this branch only one level is stripped, whatever the caller passed.
            intDevLevelsUp = 1
        End Try

        If Right(strPath, 4).ToLower = "\bin" OrElse strPath.ToLower.EndsWith("\bin-profiled") Then Return FileSpecGetParent(strPath, intDevLevelsUp)
        ' With intDevLevelsUp 1, "C:\site\bin" gives "C:\site", and so does "C:\site\bin\debug".
        If strPath.ToLower.EndsWith("\bin\debug") Then Return FileSpecGetParent(strPath, intDevLevelsUp + 1)
        Return strPath
    End Function

    Public Enum ApplicationPathType
        ExcludingDelimiterEnd = 0
        CommonAppData = 1
        AppPathMachineEnvironmentWindows = 2
    End Enum

    ''' <summary>
    ''' The application's folder (ExcludingDelimiterEnd: with no trailing "\"), the machine's common
    ''' application data folder, or the Windows folder.
    ''' </summary>
    Public Shared Function ApplicationPath(pathType As ApplicationPathType) As String
        Select Case pathType
            Case ApplicationPathType.CommonAppData : Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            Case ApplicationPathType.AppPathMachineEnvironmentWindows : Return Environment.GetFolderPath(Environment.SpecialFolder.Windows)
        End Select
        Return ApplicationPath()
    End Function

    ''' <summary>
    ''' Data: the machine's common application data folder.
    ''' </summary>
    Public Enum Folder
        Data = ApplicationPathType.CommonAppData
    End Enum

    Public Shared Function ApplicationPath(folderType As Folder) As String
        Return ApplicationPath(CType(folderType, ApplicationPathType))
    End Function

#End Region

#Region "AppSetting Functions"

    Public Shared Function AppSetting(strSetting As String, Optional strKey As String = "") As String
        Dim strReturn As String = ConfigurationManager.AppSettings.Item(strSetting)
        ' A missing key gives the empty string.
        If strReturn Is Nothing Then strReturn = String.Empty
        If strKey = String.Empty Then Return strReturn

        Try
            ' Any decryption failure gives the empty string, the same as a missing setting.
            Return SwString.DecryptTripleDes(strReturn, strKey, "")
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function AppSettingBoolean(ByVal strSetting As String) As Boolean
        Dim strValue As String = AppSetting(strSetting)
        Try
            ' CBool accepts "True" or "False" in any case and numeric text, where "0" is False and
            ' other numbers are True. Empty or other text throws and gives False.
            Return CBool(strValue)
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Save and Load Functions"

    Public Shared Function BinaryFileLoad(ByVal strFileName As String, ByRef strError As String) As Byte()
        '
        ' Load a binary file into an array of bytes
        ' Code found online at http://www.visual-basic-tutorial.com/visual-basic-binary-file-buffer.htm
        '
        Dim buf() As Byte
        Dim fromStream As System.IO.FileStream = Nothing

        Try
            ' strError is cleared first so callers such as BinaryFilesAreTheSame and
            ' OpenFileAsStream can test it right after the call.
            strError = String.Empty

            fromStream = New System.IO.FileStream(strFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim reader As System.IO.BinaryReader = New System.IO.BinaryReader(fromStream)

            ' FileSize returns Long. Narrowing it to Integer throws OverflowException above
            ' 2,147,483,647 bytes, which is returned as the error.
            Dim intLen As Integer = FileSize(strFileName)
            ' An empty file gives buf(-1), an empty array.
            ReDim buf(intLen - 1)
            reader.Read(buf, 0, intLen)

            reader.Close()
            fromStream.Close()

            Return buf
        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        Finally
            If fromStream IsNot Nothing Then fromStream.Close()
        End Try
    End Function

    Public Shared Function BinaryFileLoadAsCharArray(ByVal strFileName As String, ByRef strError As String) As Char()
        '
        ' Load a binary file into an array of chars
        ' Code found online at http://www.visual-basic-tutorial.com/visual-basic-binary-file-buffer.htm
        '
        Dim buf() As Char
        Dim fromStream As System.IO.FileStream = Nothing

        Try
            ' The file is opened for read access only. strError is written only on failure.
            fromStream = New System.IO.FileStream(strFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim reader As System.IO.BinaryReader = New System.IO.BinaryReader(fromStream)

            Dim intLen As Integer = FileSize(strFileName)
            ReDim buf(intLen - 1)
            Dim intCharsRead As Integer = reader.Read(buf, 0, intLen)
            ReDim Preserve buf(intCharsRead - 1)

            reader.Close()

            Return buf
        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        Finally
            If fromStream IsNot Nothing Then fromStream.Close()
        End Try
    End Function

    Public Shared Function BinaryFileSave(ByVal strFileName As String, ByVal strContents As String) As String
        '
        ' Save a file as binary
        ' Code found online at http://www.visual-basic-tutorial.com/visual-basic-binary-file-buffer.htm
        '
        Dim bufContents() As Char = strContents.ToCharArray()
        ' The string goes through a Char array because BinaryWriter.Write(String) would add a
        ' length prefix, while Write(Char()) writes only the encoded characters.
        Return BinaryFileSave(strFileName, bufContents)
    End Function

    Public Shared Function BinaryFileSave(ByVal strFileName As String, ByVal bufContents() As Char) As String
        '
        ' Save a file as binary
        ' Code found online at http://www.visual-basic-tutorial.com/visual-basic-binary-file-buffer.htm
        '
        Dim writer As BinaryWriter = Nothing
        Try
            Dim toStream As FileStream = New System.IO.FileStream(strFileName, System.IO.FileMode.Create)
            writer = New System.IO.BinaryWriter(toStream)
            ' Characters are encoded as UTF-8 by default, so any non-ASCII character takes more
            ' than one byte.
            writer.Write(bufContents)

            writer.Close()

            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        Finally
            If writer IsNot Nothing Then writer.Close()
        End Try
    End Function

    Public Shared Function BinaryFileSave(ByVal strFileName As String, ByVal bufContents() As Byte) As String
        '
        ' Save a file as binary
        ' Code found online at http://www.visual-basic-tutorial.com/visual-basic-binary-file-buffer.htm
        '
        Dim writer As BinaryWriter = Nothing
        Try
            Dim toStream As FileStream = New System.IO.FileStream(strFileName, System.IO.FileMode.Create)
            writer = New System.IO.BinaryWriter(toStream)
            ' The bytes are written exactly as given, with no length prefix.
            writer.Write(bufContents)

            writer.Close()

            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        Finally
            If writer IsNot Nothing Then writer.Close()
        End Try
    End Function

    Public Shared Function BinaryFileSave(ByVal strFileName As String, ByVal stream As System.IO.Stream) As String
        '
        ' Save a file as binary
        ' Code found online at http://www.visual-basic-tutorial.com/visual-basic-binary-file-buffer.htm
        '
        Dim writer As BinaryWriter = Nothing
        Try
            Dim toStream As FileStream = New System.IO.FileStream(strFileName, System.IO.FileMode.Create)
            writer = New System.IO.BinaryWriter(toStream)

            ' Reading starts at the stream's current position, so the caller should position it at
            ' 0; OpenFileAsStream's memory stream is returned at 0. A length over the Integer
            ' range throws.
            Dim intLen As Integer = stream.Length
            Dim bufContents(intLen - 1) As Byte
            stream.Read(bufContents, 0, intLen)
            writer.Write(bufContents)

            writer.Close()

            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        Finally
            If writer IsNot Nothing Then writer.Close()
        End Try
    End Function

    ''' <summary>
    ''' Save to disk a file as binary array of bytes
    ''' </summary>
    ''' <param name="strFileName">Filename to save to, full path with filename</param>
    ''' <param name="stream">stream content will be written to a file</param>
    ''' <param name="intBlockSize">Written to the stream this number of bytes at a time</param>
    ''' <param name="callback">error message returned by callback to indicate if something went wrong with the write and you want to exit</param>
    ''' <returns>if return value is empty string "" then there were no errors</returns>
    Public Shared Function BinaryFileSave(ByVal strFileName As String, stream As System.IO.Stream, intBlockSize As Integer,
                                          Optional callback As BinaryFileSaveCallback = Nothing) As String
        Dim intRecordCount As Integer
        Dim boolHasReachedEOF As Boolean

        ' initialize the streams
        Dim writer As BinaryWriter = Nothing

        Try
            Dim toStream As FileStream = New System.IO.FileStream(strFileName, System.IO.FileMode.Create)
            writer = New BinaryWriter(toStream)

            ' This buffer holds intBlockSize + 1 bytes, and only intBlockSize are read at a time.
            Dim bytBuffer(intBlockSize) As Byte
            While Not boolHasReachedEOF
                Dim intBytesRead As Integer = stream.Read(bytBuffer, 0, intBlockSize)
                If intBytesRead > 0 Then
                    writer.Write(bytBuffer, 0, intBytesRead)

                    If Not callback Is Nothing Then
                        ' The running total is an Integer, so past Int32.MaxValue bytes it throws
                        ' OverflowException and the message is returned.
                        intRecordCount += intBytesRead
                        Dim strError As String = callback.Invoke(intRecordCount)

                        ' A stop from the callback leaves the partly written file in place.
                        If strError <> "" Then
                            ' returning an error message from a callback indicates that we should stop processing
                            Return (strError)
                        End If
                    End If
                Else
                    boolHasReachedEOF = True
                End If
            End While

            ' Finally closes the writer again for paths that return early, and a second Close has
            ' no effect.
            writer.Close()

            Return String.Empty

        Catch ex As Exception
            Return ex.Message
        Finally
            If writer IsNot Nothing Then writer.Close()
        End Try
    End Function

    Public Shared Function BinaryFilesAreTheSame(ByVal strFile1 As String, ByVal strFile2 As String, ByRef strError As String) As Boolean
        '
        ' Compare two files to see if they are the same
        '
        Dim lngSize1 As Long = FileSize(strFile1)
        Dim lngSize2 As Long = FileSize(strFile2)

        ' Sizes are compared first so files of different size are rejected without loading. Two
        ' missing files both have size 0, so the load below fails and False is returned with the
        ' error.
        If Not lngSize1 = lngSize2 Then Return False

        Dim bytArray1() As Byte = BinaryFileLoad(strFile1, strError)
        If Not strError = String.Empty Then Return False

        Dim bytArray2() As Byte = BinaryFileLoad(strFile2, strError)
        If Not strError = String.Empty Then Return False

        ' Two empty files compare equal, because the loop runs from 0 to -1 and never executes.
        For lngSize As Integer = 0 To lngSize1 - 1
            If Not bytArray1(lngSize) = bytArray2(lngSize) Then Return False
        Next

        Return True
    End Function

#End Region

#Region "Open and Save File Dialog Functions"

    Public Shared Function GetFileOpen(Optional ByVal strInitDir As String = ".", Optional ByVal strFileName As String = "", Optional ByVal strDialogTitle As String = "", Optional ByVal strFilter As String = "All Files (*.*)|*.*", Optional ByVal boolCheckFileExists As Boolean = True) As String
        '
        ' Displays Open File Common Dialog
        ' Returns file name selected by user. Returns empty string if user pressed Cancel.
        '
        GetFileOpen = String.Empty

        Using fileDlg As New OpenFileDialog
            fileDlg.CheckFileExists = boolCheckFileExists
            fileDlg.CheckPathExists = True
            fileDlg.FileName = strFileName
            fileDlg.Filter = strFilter
            ' The default "." resolves against the process's current directory.
            fileDlg.InitialDirectory = strInitDir
            fileDlg.Title = strDialogTitle

            If Not fileDlg.ShowDialog = DialogResult.OK OrElse fileDlg.FileName = "" Then Return ""
            Return fileDlg.FileName
        End Using
    End Function

    Public Shared Function GetFileSave(Optional ByVal strInitDir As String = ".", Optional ByVal strFileName As String = "", Optional ByVal strDialogTitle As String = "", Optional ByVal strFilter As String = "All Files (*.*)|*.*", Optional ByVal strDefaultExt As String = ".*") As String
        '
        ' Displays Save File Common Dialog
        ' Returns file name selected by user. Returns empty string if user pressed Cancel.
        '
        GetFileSave = String.Empty

        Using fileDlg As New SaveFileDialog
            fileDlg.CheckFileExists = False
            fileDlg.CheckPathExists = True
            fileDlg.AddExtension = True
            fileDlg.CreatePrompt = False
            ' The dialog itself asks before an existing file is chosen, so callers can overwrite
            ' without asking again.
            fileDlg.OverwritePrompt = True
            fileDlg.ValidateNames = True
            fileDlg.DefaultExt = strDefaultExt
            fileDlg.FileName = strFileName
            fileDlg.Filter = strFilter
            fileDlg.InitialDirectory = strInitDir
            fileDlg.Title = strDialogTitle

            If Not fileDlg.ShowDialog = DialogResult.OK OrElse fileDlg.FileName = "" Then Return ""
            Return fileDlg.FileName
        End Using
    End Function

#End Region

#Region "Temp File Functions"

    Public Shared Function TempFileGetName(strTempPath As String, strFilePrefix As String, Optional strSuffix As String = "") As String
        '
        ' Returns a temp file name using the current date and time, with concatenated suffix
        ' Ex: TempFileGetName the time processing began (12/25/2007 5:30pm) and the file will look 
        '     something like strFilePrefix-12252007-173000strSuffix
        '
        Dim dtNow As DateTime = Now
        Dim strBuf As String = ""
        If strTempPath <> "" Then strBuf = FileSpecWithTrailingSlash(strTempPath)

        ' Names have one-second resolution, so two calls in the same second return the same name.
        Return strBuf & strFilePrefix & "-" & SwDate.Format(dtNow, "MMddyyyy") & "-" & SwDate.Format(dtNow, "HHmmss") & strSuffix
    End Function

    Public Shared Sub TempFileCleanDirectory(ByVal strTempPath As String, ByVal intDeleteIfOlderThanDays As Integer)
        '
        ' Deletes files from directory if they are older than given date
        ' Ex: CleanTempPathFolder("c:\temp_files_for_app", 30)
        '
        Dim astrFiles As List(Of String) = SwDirectory.DirectoryGetFilesAsList(strTempPath, "", "")
        If astrFiles.Count = 0 Then Exit Sub

        ' The cutoff includes the time of day. With 30 at 14:00, files last written before 14:00
        ' thirty days ago are deleted.
        Dim dtDeleteIfOlderThan As DateTime = Now.AddDays(-intDeleteIfOlderThanDays)
        Dim strError As String

        For Each strFileName As String In astrFiles
            If FileGetLastWriteTime(strFileName) < dtDeleteIfOlderThan Then
                ' A failed delete is ignored and the loop moves on to the next file.
                FileDelete(strFileName, False, strError)
            End If
        Next
    End Sub

#End Region

#Region "Get Timestamped File Name"

    Public Shared Function GetTimestampedFileName(ByVal strFilePrefix As String, ByVal strSuffix As String) As String
        ' Returns unique filename appended with filepath
        '
        Return GetTimestampedFileName(String.Empty, strFilePrefix, strSuffix)
    End Function

    Public Shared Function GetTimestampedFileName(ByVal strFilePath As String, ByVal strFilePrefix As String, ByVal strSuffix As String) As String
        ' Returns unique filename like {prefix}-yyyy-MM-dd-HH-mm-ss{suffix}, append with filepath
        ' Example: GetTimestampedFileName("c:\temp", "TestData", ".secret") --> c:\temp\TestData-2013-12-15-16-30-48.secret
        '
        Dim dt As DateTime = Now

        Dim strSuffix1 As String = SwDate.Format(dt, "yyyy-MM-dd-HH-mm-ss")
        ' The slash is added only for a non-empty path, so an empty path yields a bare file name
        ' rather than one under "\".
        If strFilePath <> String.Empty Then strFilePath = FileSpecWithTrailingSlash(strFilePath)
        Return strFilePath & strFilePrefix & "-" & strSuffix1 & strSuffix
    End Function

#End Region

#Region "Standard File Locations"

    Public Shared Function WindowsDirectory() As String
        ' Returns windows path without trailing slash, e.g. C:\Windows
        '
        On Error Resume Next
        Dim lngReturn As Integer
        Dim strReturn As String
        strReturn = Space(255)
        ' The function fills the space-padded buffer and returns the count of characters copied,
        ' without the terminating null; Left uses that count to cut the padding.
        lngReturn = GetWindowsDirectory(strReturn, 255)
        WindowsDirectory = Left(strReturn, lngReturn)
    End Function

    Public Shared Function WindowsSystemDirectory() As String
        ' Returns windows system directory path without trailing slash, e.g. C:\Windows\System32
        '
        On Error Resume Next
        Dim lngReturn As Integer
        Dim strReturn As String
        strReturn = Space(255)
        lngReturn = GetSystemDirectory(strReturn, 255)
        WindowsSystemDirectory = Left(strReturn, lngReturn)
    End Function

    Public Shared Function WindowsProgramFilesDirectory() As String
        ' Returns windows program files directory without trailing slash , e.g. C:\Program Files

        Dim strPath As String = Space(260)
        Dim iOK As Integer
        iOK = SHGetFolderPath(0, CSIDL_PROGRAM_FILES, 0, SHGFP_TYPE_CURRENT, strPath)
        If iOK = S_OK Then
            ' strip off everything after the last non-null character found
            strPath = Left(strPath, InStr(1, strPath, Chr(0)) - 1)
            WindowsProgramFilesDirectory = strPath
        Else
            WindowsProgramFilesDirectory = String.Empty
        End If
    End Function

    Public Shared Function ShowPdfFile(ByVal strPdfFileNameFullPath As String) As String
        Try
            ' fire up Foxit or whatever PDF reader is installed on machine (under Mono through xdg-open)
            If Path.DirectorySeparatorChar = "/"c Then
                Process.Start("xdg-open", """" & strPdfFileNameFullPath.Replace("\", "/") & """")
            Else
                Process.Start(strPdfFileNameFullPath)
            End If
        Catch ex As Exception
            Return ex.Message
        End Try
        Return String.Empty
    End Function

    Public Shared Function PrintPdfFile(ByVal strPdfFileNameFullPath As String) As String
        ' Note - This does not work for PDF files, use PrintPdfFile2
        Try
            ' nShowCmd 0 asks for the application window to be hidden.
            ShellExecute(0, "print", strPdfFileNameFullPath, "", "", 0)
        Catch ex As Exception
            Return ex.Message
        End Try
        Return String.Empty
    End Function

    Public Shared Function PrintPdfFile2(ByVal strPdfFileNameFullPath As String) As String
        Try
            Dim info As New ProcessStartInfo(strPdfFileNameFullPath)
            info.Verb = "Print"
            Dim proc As Process = Process.Start(info)
            ' This blocks the calling thread for up to 30000 ms (30 seconds), then returns the
            ' empty string whether or not printing has finished.
            proc.WaitForExit(30000)
        Catch ex As Exception
            Return ex.Message
        End Try
        Return String.Empty
    End Function

    Public Shared Function FileSpecLocalToUnc(ByVal strLocalPath As String, ByRef strError As String) As String
        '
        ' Get the Universal Naming Convention path. Returns full UNC path.
        ' Win32 APIs provide methods for creating UNCs from mapped network drives (the WNetGetConnection function and the UNC provider in WNet), but no UNC 
        ' providers for local paths. I have reviewed several UNC providers available for download and none of them provide routines for converting a local path 
        ' to its corresponding UNC path. 

        Dim strDrive As String = strLocalPath.Substring(0, strLocalPath.IndexOf(":") + 1)

        ' strDrive is everything up to and including the first colon, so "Z:\docs\a.txt" gives
        ' "Z:". With no colon it is "", and the empty string is returned with strError untouched.
        If strDrive <> "" Then
            Dim drvInfo As New System.IO.DriveInfo(strDrive)
            If drvInfo.DriveType = DriveType.Network Then

                Dim sb As New System.Text.StringBuilder(259)
                ' sb.Capacity (259) is passed as the buffer length in characters. A non-zero
                ' result is a Win32 error code and is reported as a number.
                Dim intError As Integer = WNetGetConnection(strDrive, sb, sb.Capacity)

                If intError = 0 Then
                    Dim strPath As String = sb.ToString
                    ' The drive is replaced by the remote name. "Z:\docs\a.txt" with Z: mapped to
                    ' "\\server\share" gives "\\server\share\docs\a.txt".
                    strLocalPath = strLocalPath.Replace(strDrive, strPath)
                    Return (strLocalPath)
                Else
                    strError = "Unable to get network path (error # " & intError.ToString & ")"
                End If
            Else
                strError = strDrive & " is not a network mapped path."
            End If
        End If

        ' Every failure returns the empty string; only mapped network drives are converted.
        Return String.Empty
    End Function

    Public Shared Function GetMyDocumentsFolder(strDefaultPathIfNotAccessible As String, Optional boolWithTrailingSlash As Boolean = True) As String
        '
        ' note - don't need this in a function, can just use Private variable for myDocuments path
        ' 
        Try
            Return SwFile.FileSpecWithTrailingSlash(My.Computer.FileSystem.SpecialDirectories.MyDocuments, boolWithTrailingSlash)
        Catch ex As Exception
            ' An empty default gives the empty string rather than "\".
            If strDefaultPathIfNotAccessible = String.Empty Then Return String.Empty

            Return SwFile.FileSpecWithTrailingSlash(strDefaultPathIfNotAccessible, boolWithTrailingSlash)
        End Try
    End Function

    Public Shared Function GetMyShapesFolder(Optional boolWithTrailingSlash As Boolean = True) As String
        '
        ' Gets the path for files created for Visio - supercedes GetVisioFlatfilesPath
        '
        Try
            ' Method one - get path from Visio settings, note - that this may not be 
            ' initialized the very first time visio runs

            Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office")
            If key Is Nothing Then Exit Try

            ' Subkeys are tried in registry order, and the first non-empty MyShapesPath wins.
            For Each strRegisteredVisio As String In key.GetSubKeyNames
                Dim keyVisio As Microsoft.Win32.RegistryKey = key.OpenSubKey(strRegisteredVisio & "\Visio\Application")
                If keyVisio Is Nothing Then
                Else
                    ' this key should be installed at installation
                    Dim strMyShapesPath As String = SwString.SafeCast(keyVisio.GetValue("MyShapesPath"), "")
                    If strMyShapesPath = String.Empty Then Continue For
                    Return SwFile.FileSpecWithTrailingSlash(strMyShapesPath, boolWithTrailingSlash)
                End If
            Next
        Catch ex As Exception
        End Try

        ' Method 2 - get path Visio shapes folder in My Documents
        Dim strMyDocsPath As String = GetMyDocumentsFolder(String.Empty, True)
        ' The fallback is My Documents plus "My Shapes", with no trailing slash whatever
        ' boolWithTrailingSlash says.
        If strMyDocsPath = String.Empty Then Return String.Empty

        ' same as My Docs, except less direct access to user - folder is c:\users\<user>\AppData\Roaming\Microsoft\Visio\My Shapes
        Return strMyDocsPath & "My Shapes"
    End Function

#End Region

#Region "Unique File Name Generator"

    Public Shared Function GetUniqueFileNameForSave(strFolderPath As String, strDesiredFileName As String, Optional strNumericSuffixFormat As String = " (0)") As String
        '
        ' Given a file path and proposed file name, checks to see if file name exists; if so, returns a unique file name. 
        ' ex: file   = c:\test\file.txt, if file.txt exists, then will check file (1).txt, file (2).txt, and so on. Returns file without path.
        '
        strFolderPath = FileSpecWithTrailingSlash(strFolderPath)
        ' The returned name never includes the folder.
        If Not FileExists(strFolderPath & strDesiredFileName) Then Return strDesiredFileName

        Dim strFileNamePrefix As String = FileSpecWithoutExt(strDesiredFileName)
        Dim strFileNameExt As String = FileSpecFileExt(strDesiredFileName)

        ' Up to 10000 numbered names are tried in order, and the first free one wins.
        For inxUniqueSuffix As Integer = 1 To 10000
            ' " (0)" is a custom numeric format whose space and parentheses are literal, so 3
            ' becomes " (3)", giving "file (3).txt".
            Dim strTestFileName As String = strFileNamePrefix & inxUniqueSuffix.ToString(strNumericSuffixFormat) & If(strFileNameExt = "", "", "." & strFileNameExt)
            If FileExists(strFolderPath & strTestFileName) Then
            Else
                Return strTestFileName
            End If
        Next

        ' Once all 10000 numbered names are taken, a timestamped name is returned without checking
        ' whether it exists.
        Return strDesiredFileName & " " & Now.ToString("yyyy-MM-dd-HH-mm-ss") & If(strFileNameExt = "", "", "." & strFileNameExt)
    End Function

    Public Shared Function GetUniqueFileNameForSaveFromFullPath(strFullFilePath As String, Optional strNumericSuffixFormat As String = " (0)") As String
        '
        ' Given a full file path, checks to see if file name exists; if so, returns a unique file name. 
        ' ex: file   = c:\test\file.txt, if file.txt exists, then will check file (1).txt, file (2).txt, and so on. Returns file with path.
        '
        Dim strFilePath As String = FileSpecPath(strFullFilePath, True)
        Dim strDesiredFileName As String = FileSpecFileName(strFullFilePath)
        Return strFilePath & GetUniqueFileNameForSave(strFilePath, strDesiredFileName, strNumericSuffixFormat)
    End Function

#End Region

End Class
End Namespace
