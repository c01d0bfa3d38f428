Option Strict Off
Imports Aldenor.Types

''' <summary>
''' Tracks the SUBST drive letters this process has made or reused in MappedDriveLetters, so they
''' can be removed together by RemoveAllSubstDrivesFromThisProcess.
''' </summary>
Public Class SwDriveMappings

    ''' <summary>
    ''' The ANSI entry point fills the caller's string buffer. A return of 0 means success, and
    ''' cbRemoteName passes in the buffer size.
    ''' </summary>
    Public Declare Function WNetGetConnection Lib "mpr.dll" Alias "WNetGetConnectionA" _
                                                   (ByVal lpszLocalName As String,
                                                   ByVal lpszRemoteName As String,
                                                   ByRef cbRemoteName As Integer) As Integer

    ''' <summary>
    ''' Holds letters in the form they were passed, such as "X" rather than "X:". Removal matches on
    ''' that exact string, so callers must use the same form.
    ''' </summary>
    Public Shared MappedDriveLetters As New List(Of String)

    ''' <summary>
    ''' Checks to see if a string has a drive prefix and maps it as necessary
    ''' </summary>
    ''' <param name="strPath"></param>
    ''' <returns></returns>
    Public Shared Function GetUncPathFromPath(strPath As String) As String

        ' Empty input, and input with no colon, cannot name a drive, so it comes back unchanged.
        If strPath = String.Empty Then
            Return strPath
        End If

        If strPath.Contains(":") = False Then Return strPath

        ' Only the text before the first colon is looked up, with ":" added, as in "X:". The rest
        ' of the path is appended after the UNC root.
        Dim driveLetter = SwString.StrLeftBeforeString(strPath, ":", "")
        Dim uncFolderFromDrive As String = SwDriveMappings.GetUncPathFromDriveMapping(driveLetter + ":")

        ' An empty result means the drive is not a network connection or the lookup failed, so
        ' local paths pass through unchanged.
        If uncFolderFromDrive = String.Empty Then
            Return strPath
        End If

        uncFolderFromDrive = Aldenor.IO.SwFile.FileSpecWithoutTrailingSlash(uncFolderFromDrive)
        uncFolderFromDrive &= SwString.StrRightAfterString(strPath, ":", "")

        Return uncFolderFromDrive

    End Function

    ''' <summary>
    ''' Returns the UNC path from a drive letter
    ''' </summary>
    ''' <param name="strDrive"></param>
    ''' <returns></returns>
    Public Shared Function GetUncPathFromDriveMapping(ByVal strDrive As String) As String

        Dim intResult As Integer
        ' A 260-character buffer of spaces, with its size passed by reference in intLen.
        Dim strNetPath As String = Space(260)

        Dim intLen As Integer = 260
        intResult = WNetGetConnection(strDrive, strNetPath, intLen)

        If intResult = 0 Then
            ' Trim removes the space padding, and then the last remaining character is dropped.
            ' This assumes the API left a single terminator right after the path.
            strNetPath = strNetPath.Trim()
            strNetPath = strNetPath.Substring(0, strNetPath.Length - 1)
            Return strNetPath
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Maps the path passed in to an available drive letter and returns the drive letter and filespec as a string
    ''' </summary>
    ''' <param name="strPath"></param>
    ''' <param name="boolReuseMapping"></param>
    ''' <param name="strError"></param>
    ''' <returns></returns>
    Public Shared Function MapPath(strPath As String, boolReuseMapping As Boolean, ByRef strError As String, Optional listDriveLettersToIgnore As List(Of String) = Nothing) As String

        ' The trailing slash is stripped so the path compares equal to the targets that SUBST
        ' lists, and is passed to SUBST in the same form.
        strPath = Aldenor.IO.SwFile.FileSpecWithoutTrailingSlash(strPath)

        Dim strDriveLetter As String = String.Empty

        ' Check to see if a drive mapping already exists
        If boolReuseMapping = True Then

            Dim strModifiedPath As String = strPath
            ' SUBST lists network targets as "UNC\server\share". Dropping one leading backslash
            ' turns "\\srv\x" into "UNC\srv\x" so the two can be compared.
            If strModifiedPath.StartsWith("\\") Then
                strModifiedPath = "UNC" + strModifiedPath.Substring(1)
            End If

            Dim varMappings As String() = GetSubstMappings(strError)

            If varMappings Is Nothing Then
                strError = "Unable to use the SUBSTR command to map drive letters.  Please contact Aldenor Technologies."
                Return String.Empty
            End If

            For intCtr As Integer = 0 To varMappings.Length - 1

                If strModifiedPath = varMappings(intCtr) Then
                    ' Slot 1 is "A" (64 + 1 = 65), and slot 26 is "Z".
                    strDriveLetter = ChrW(intCtr + 64)

                    ' A reused letter is recorded too, so the process-wide cleanup will also
                    ' remove it, even if it was created outside this process.
                    If Not MappedDriveLetters.Contains(strDriveLetter) Then
                        MappedDriveLetters.Add(strDriveLetter)
                    End If

                    Dim strDrivePath As String = strDriveLetter & ":\"

                    Return strDrivePath
                End If

            Next

        End If

        ' Find a drive letter to map the directory
        strDriveLetter = FindLastAvailableDriveLetter(listDriveLettersToIgnore)
        If strDriveLetter = String.Empty Then
            strError = "No mappings available"
            Return String.Empty
        End If

        ' Map a drive to the directory
        AddSubstDrive(strDriveLetter, strPath, strError)
        ' Success is judged by strError alone, not by the command's return code.
        If strError <> String.Empty Then
            Return String.Empty
        End If

        ' Check to verify drive mapping is available
        strDriveLetter = Aldenor.IO.SwFile.FileSpecWithTrailingSlash(strDriveLetter & ":")

        ' If the new drive cannot be reached, the mapping is undone. Any error from that removal
        ' is overwritten by the message below.
        If Not Aldenor.IO.SwDirectory.DirectoryExists(strDriveLetter) Then
            RemoveSubstDrive(SwString.StrLeft(strDriveLetter, 1), strError)
            strError = "Unable to access mapped drive"
            Return String.Empty
        End If

        Return strDriveLetter

    End Function


    ''' <summary>
    ''' Returns TRUE or FALSE indicating if the drive number passed in is in use
    ''' </summary>
    ''' <param name="intDriveNumber"></param>
    ''' <returns></returns>
    Public Shared Function DriveInUse(intDriveNumber As Integer) As Boolean

        ' 1 maps to "A" and 26 maps to "Z".
        Dim strDriveLetter As String = Chr(64 + intDriveNumber)

        Return DriveInUse(strDriveLetter)

    End Function

    ''' <summary>
    ''' Returns TRUE or FALSE indicating if the drive letter passed in is in use
    ''' </summary>
    ''' <param name="strDriveLetter"></param>
    ''' <returns></returns>
    Public Shared Function DriveInUse(ByVal strDriveLetter As String) As Boolean

        ' Only the first character of strDriveLetter is compared, and the comparison is
        ' case-sensitive. The argument must be non-empty and uppercase.
        Dim objDriveInfo As IO.DriveInfo

        For Each objDriveInfo In My.Computer.FileSystem.Drives

            Dim strDriveName As String = objDriveInfo.Name
            If strDriveName(0) >= "A" AndAlso strDriveName(0) <= "Z" Then
                If strDriveName.Length >= 2 AndAlso Mid(strDriveName, 2, 1) = ":" Then
                    If strDriveName(0) = strDriveLetter(0) Then
                        Return True
                    End If
                End If
            End If

        Next

        Return False

    End Function

    ''' <summary>
    ''' Finds the last drive that is not mapped or in use
    ''' </summary>
    ''' <param name="listDriveLettersToIgnore"></param>
    Public Shared Function FindLastAvailableDriveLetter(Optional listDriveLettersToIgnore As List(Of String) = Nothing) As String

        ' The search runs from Z down to A. Letters in the ignore list must be single uppercase
        ' letters to match.
        For intCtr As Integer = 26 To 1 Step -1

            If DriveInUse(intCtr) = False Then
                Dim driveLetter As String = Chr(64 + intCtr)
                If listDriveLettersToIgnore IsNot Nothing AndAlso listDriveLettersToIgnore.Contains(driveLetter) Then
                    ' we are working with a reference collection and need to ignore this one
                    Continue For
                End If
                Return driveLetter
            End If

        Next

        Return String.Empty

    End Function

    Public Shared Function GetSubstMappings(ByRef strError As String) As String()

        ' Holds 27 slots, 0 to 26. Slot n holds the target of drive letter Chr(64 + n), and slot 0
        ' is never filled. Unfilled slots stay Nothing, which compares equal to String.Empty.
        Dim strArr(26) As String
        Dim strResults As String = String.Empty

        Aldenor.Windows.SwShell.RunCommandLineCommand("SUBST", 10, strResults, strError)
        If strError <> String.Empty Then
            Return Nothing
        End If

        Dim strLines() As String = strResults.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        For Each strLine As String In strLines

            Dim strDriveLetterPartWithColon As String = SwString.StrLeft(strLine, 1)
            Dim intIndex As Integer = Asc(SwString.StrLeft(strDriveLetterPartWithColon, 1)) - 64
            ' For an output line such as "Z:\: => C:\Long\Path", the text after ">" is trimmed and
            ' stored in slot 26. Lines with no ">" are skipped.
            Dim strDrivePath As String = SwString.StrRightAfterString(strLine, ">", "").Trim()
            If strDrivePath <> String.Empty Then
                strArr(intIndex) = strDrivePath
            End If

        Next

        Return strArr

    End Function


    ''' <summary>
    ''' Adds a drive mapping for the path passed in and returns the result code
    ''' </summary>
    ''' <param name="strDriveLeter"></param>
    ''' <param name="strMappedPath"></param>
    ''' <param name="strError"></param>
    ''' <returns></returns>
    Public Shared Function AddSubstDrive(strDriveLeter As String, strMappedPath As String, ByRef strError As String) As Integer

        Dim strDrive As String = String.Empty

        ' Accepts "X", "X:" or a longer form such as "X:\", of which only the first two characters
        ' are used. Anything else leaves strDrive empty and fails the check below.
        If strDriveLeter.Length = 1 Then
            strDrive = strDriveLeter + ":"
        ElseIf strDriveLeter.Length = 2 Then
            strDrive = strDriveLeter
        ElseIf strDriveLeter.Length > 2 Then
            strDrive = SwString.StrLeft(strDriveLeter, 2)
        End If

        strMappedPath = Aldenor.IO.SwFile.FileSpecWithoutTrailingSlash(strMappedPath)

        ' The path is wrapped in double quotes on the command line, so a path that contains a
        ' quote is rejected.
        If Not (strDrive Like "[A-Za-z]:") OrElse InStr(strMappedPath, """") > 0 Then
            strError = "Invalid drive letter or path"
            Return -1
        End If

        Dim strCmd As String = "SUBST " + strDrive & " """ + strMappedPath & """"
        Dim intReturn As Integer = Aldenor.Windows.SwShell.RunCommandLineCommand(strCmd, 10, "", strError)

        If intReturn = 0 Then
            ' The letter is stored as passed, so it must be removed later in the same form.
            If Not MappedDriveLetters.Contains(strDriveLeter) Then
                MappedDriveLetters.Add(strDriveLeter)
            End If
        End If

        Return intReturn

    End Function
    Public Shared Function RemoveSubstDrive(intDriveNumber As Integer, ByRef strError As String) As Integer

        Dim strDriveLetter As String = Chr(64 + intDriveNumber)

        Return RemoveSubstDrive(strDriveLetter, strError)

    End Function

    ''' <summary>
    ''' Reversal of the SUBST command
    ''' </summary>
    ''' <param name="strDriveLeter"></param>
    ''' <param name="strError"></param>
    ''' <returns></returns>
    Public Shared Function RemoveSubstDrive(strDriveLeter As String, ByRef strError As String) As Integer

        Dim strDrive As String = String.Empty

        If strDriveLeter.Length = 1 Then
            strDrive = strDriveLeter + ":"
        ElseIf strDriveLeter.Length = 2 Then
            strDrive = strDriveLeter
        ElseIf strDriveLeter.Length > 2 Then
            strDrive = SwString.StrLeft(strDriveLeter, 2)
        End If

        If Not (strDrive Like "[A-Za-z]:") Then
            strError = "Invalid drive letter"
            Return -1
        End If

        Dim strCmd As String = "SUBST " + strDrive & " /D"
        Dim intReturn As Integer = Aldenor.Windows.SwShell.RunCommandLineCommand(strCmd, 10, "", strError)

        If intReturn = 0 Then
            If MappedDriveLetters.Contains(strDriveLeter) Then
                MappedDriveLetters.Remove(strDriveLeter)
            End If
        End If

        Return intReturn

    End Function

    ''' <summary>
    ''' The drive mappings are created by the current process to help make longer path names accessible by other programs. These
    ''' mappings need to be removed when the current process is completed.
    ''' </summary>
    Public Shared Sub RemoveAllSubstDrivesFromThisProcess()

        ' ToList takes a copy, because RemoveSubstDrive removes entries from MappedDriveLetters
        ' during the loop. Failures are ignored, and Clear forgets every letter even if its
        ' removal failed.
        For Each substDriveLetter As String In MappedDriveLetters.ToList()
            Dim strError As String = String.Empty
            RemoveSubstDrive(substDriveLetter, strError)
        Next

        MappedDriveLetters.Clear()

    End Sub

    ''' <summary>
    ''' Replaces owerdriveletters with their uncmapped filespec
    ''' </summary>
    ''' <param name="strFileSpec"></param>
    ''' <param name="strError"></param>
    ''' <returns></returns>
    Public Shared Function ExpandPathToRemoveMappedDrive(strFileSpec As String, ByRef strError As String) As String

        Try
            Dim strSubstMappings As String() = GetSubstMappings(strError)
            If strError <> String.Empty Then
                Return strFileSpec
            End If
            Dim strUpdateFileSpec As String = strFileSpec
            Dim boolAnyUpdatesNecessary As Boolean = False

            ' The loop repeats because a SUBST target can itself be on a SUBST drive. For example,
            ' if Y: maps to "Z:\a" and Z: maps to "C:\long", then "Y:\f" becomes "Z:\a\f" and then
            ' "C:\long\a\f". The loop stops at the first drive that has no mapping.
            Do

                Dim strDrivePrefix As String = Aldenor.IO.SwFile.FileSpecDrive(strUpdateFileSpec)
                If strDrivePrefix = String.Empty Then
                    Exit Do
                End If
                ' A lowercase drive letter gives an index above 26, so it is not expanded.
                Dim intIndex As Integer = Asc(strDrivePrefix) - 64
                If intIndex < 1 OrElse intIndex > 26 Then
                    Exit Do
                End If
                Dim strMappedPath As String = strSubstMappings(intIndex)
                If strMappedPath = String.Empty Then
                    Exit Do
                End If
                ' Mid(..., 3) keeps everything after the "X:" prefix.
                strUpdateFileSpec = strMappedPath & Mid(strUpdateFileSpec, 3)

            Loop

            Return strUpdateFileSpec

        Catch ex As Exception
            ' On any failure the input is returned unchanged, as it is when SUBST reports an
            ' error.
            Return strFileSpec
        End Try

    End Function


End Class
