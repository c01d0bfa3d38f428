' Reads and writes values in Windows INI files through the kernel32 private-profile API, and can
' fall back to up to two further SwIniFile objects when a key is missing here. Every read goes
' through IniReadEntry, which detects absence by passing a marker default and comparing the text
' that comes back. Every write goes through IniWriteEntry, and the two together store '=' as ':::'
' and reverse it on reading. Typed readers parse the raw string and report problems through
' ErrorMsg rather than exceptions. Each public call records the section and entry it used, so
' ErrorMsgFull can describe the last failure. Long values are split by WriteDetailedEntry into
' numbered keys that ReadDetailedEntry joins back together.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' Contains Routines for INI File Access
''' </summary>
Namespace Aldenor.IO
    Public Class SwIniFile
        ''' <summary>
        ''' Uses the ANSI export. lpReturnedString must be a buffer that is already allocated, since
        ''' the call writes the text into it, limited by nSize, and returns the number of characters
        ''' copied.
        ''' </summary>
        Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpdefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
        ''' <summary>
        ''' Returns zero on failure, which IniWriteEntry turns into False.
        ''' </summary>
        Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32
        ' A null lpString removes the entry.
        Private Declare Function DeletePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As IntPtr, ByVal lpFileName As String) As Int32

        ''' <summary>
        ''' Path passed to every API call made by this object; it is empty until the constructor or
        ''' FileName sets it.
        ''' </summary>
        Private mvarFileName As String = String.Empty
        ''' <summary>
        ''' Section and entry of the most recent public read or write on this object, kept so
        ''' ErrorMsgFull can name them.
        ''' </summary>
        Private mvarSection As String = String.Empty
        Private mvarEntry As String = String.Empty
        Private mvarValue As String = String.Empty
        ''' <summary>
        ''' Cleared by a successful WriteEntry or typed read and filled with a message when one
        ''' fails.
        ''' </summary>
        Private mvarErrorMsg As String = String.Empty
        ''' <summary>
        ''' Fallback files that IniReadEntry searches in order, 2 then 3, when a key is absent from
        ''' this file; writes never go to them.
        ''' </summary>
        Private Property CascadedIniFile2 As SwIniFile = Nothing
        Private Property CascadedIniFile3 As SwIniFile = Nothing
        Public Sub New()
        End Sub
        Public Sub New(strIniFileName As String)
            Me.New()
            FileName = strIniFileName
        End Sub
        ''' <summary>
        ''' Fills the first free fallback slot. A third call without ClearCascadedIniFiles in
        ''' between throws, since this file plus two fallbacks is the limit.
        ''' </summary>
        Public Sub AddCascadedIniFile(iniFile As SwIniFile)
            If CascadedIniFile2 Is Nothing Then
                CascadedIniFile2 = iniFile
            ElseIf CascadedIniFile3 Is Nothing Then
                CascadedIniFile3 = iniFile
            Else
                Throw New Exception("Trying to cascade more than 3 Ini Files")
            End If
        End Sub
        Public Sub ClearCascadedIniFiles()
            CascadedIniFile2 = Nothing
            CascadedIniFile3 = Nothing
        End Sub
        Public Property Value() As String
            Get
                Return mvarValue
            End Get
            Set(ByVal Value As String)
                mvarValue = Value
            End Set
        End Property
        Public Property Entry() As String
            Get
                Return mvarEntry
            End Get
            Set(ByVal Value As String)
                mvarEntry = Value
            End Set
        End Property
        Public Property Section() As String
            Get
                Return mvarSection
            End Get
            Set(ByVal Value As String)
                mvarSection = Value
            End Set
        End Property
        Public Property FileName() As String
            Get
                Return mvarFileName
            End Get
            Set(ByVal Value As String)
                mvarFileName = Value
            End Set
        End Property
        Public Property ErrorMsg() As String
            Get
                Return mvarErrorMsg
            End Get
            Set(ByVal Value As String)
                mvarErrorMsg = Value
            End Set
        End Property
        ''' <summary>
        ''' Uses an improbable marker as the default, so the result differs from it only when the
        ''' key is found here or in a fallback file. An entry that is present with an empty value
        ''' still counts as existing.
        ''' </summary>
        Public Function EntryExists(ByVal strSection As String, ByVal strEntry As String) As Boolean
            Dim strDefault As String = "#$*&%" & vbTab & "%^'"";:"
            Return ReadEntry(strSection, strEntry, strDefault) <> strDefault
        End Function
        ''' <summary>
        ''' Read a multi-line entry. It is stored in several parts separated by an index integer
        ''' </summary>
        ''' <param name="strSection">Section name</param>
        ''' <param name="strEntry">Base entry name</param>
        ''' <param name="strDefault">Optional default value</param>
        ''' <returns>Read string</returns>
        Public Function ReadDetailedEntry(ByVal strSection As String, ByVal strEntry As String, Optional ByVal strDefault As String = "") As String
            Dim value As String = String.Empty
            Dim found As Boolean = False
            Dim count As Int32 = 0
            ' Reads Entry, Entry.1, Entry.2 and so on in turn, and stops at the first part that
            ' equals strDefault. Example: Path=abc, Path.1=def and no Path.2 give 'abcdef'. With
            ' the default '' an empty stored part also ends the read.
            While Not found
                Dim name As String = strEntry
                If count > 0 Then name = name & "." & CStr(count)
                Dim part As String = ReadEntry(strSection, name, strDefault)
                found = (part = strDefault)
                If found Then
                    ' The caller gets strDefault back when the base entry itself is missing, or
                    ' when every part read so far was empty.
                    If value = String.Empty Then value = strDefault
                Else
                    value = value & part
                End If
                count += 1
            End While
            Return value
        End Function

        ''' <summary>
        ''' Sets the recorded section and entry even when the value comes from a fallback file. The
        ''' marker default tells a real empty value apart from a missing one, so strDefault is used
        ''' only when the key is absent from every file searched.
        ''' </summary>
        Public Function ReadEntry(ByVal strSection As String, ByVal strEntry As String, Optional ByVal strDefault As String = "", Optional ByVal boolWriteDefaultIfNotFound As Boolean = False) As String
            Dim strValue As String
            Const strNotFound As String = "#$*&%" & vbTab & "%^'"";:"
            mvarSection = strSection
            mvarEntry = strEntry
            ' Read the entry
            strValue = IniReadEntry(mvarFileName, strSection, strEntry, strNotFound)
            If strValue = strNotFound Then
                ' If the entry is not found, read the default one
                strValue = strDefault
                ' If the default entry is read and if the 
                ' "WriteDefaultIfNotFound flag is set to true, then 
                ' we write the default value into the file
                If boolWriteDefaultIfNotFound Then
                    ' Writes only to this file, so a later read finds the default here before any
                    ' fallback is consulted.
                    WriteEntry(strSection, strEntry, strValue)
                End If
            End If
            Return strValue
        End Function

        ''' <summary>
        ''' Write a multi-line entry. It is stored in several parts separated by an index integer
        ''' </summary>
        ''' <param name="strSection">Section name</param>
        ''' <param name="strEntry">Base entry name</param>
        ''' <param name="strValue">Value to write</param>
        ''' <returns>Success</returns>
        Public Function WriteDetailedEntry(ByRef strSection As String, ByRef strEntry As String, ByRef strValue As String) As Boolean
            ' This keeps each part short enough for the 255-character read buffer in IniReadEntry,
            ' counted as stored, where each "=" takes three characters.
            ' For the entry "Path", the limit is 255 - (4 + 5) = 246 characters.
            Dim maxValueLength As Integer = 255 - (strEntry.Length + 5)
            ' A 500-character value with limit 246 gives parts of 246, 246 and 8 characters. A
            ' value of exactly 492 characters writes an empty third part. An empty value writes
            ' one empty base entry.
            Dim valuePos As Int32 = 0
            Dim count As Int32 = 0
            Dim partLen As Int32
            Dim success As Boolean = True
            ' Each pass writes Entry, then Entry.1, Entry.2 and so on, and advances valuePos by
            ' the number of characters actually written.
            Do
                Dim name As String = strEntry
                If count > 0 Then name = name & "." & CStr(count)
                partLen = Math.Min(maxValueLength, strValue.Length - valuePos)
                ' A part holding "=" is shortened until its stored form fits.
                While strValue.Substring(valuePos, partLen).Replace("=", ":::").Length > maxValueLength
                    ' Each dropped character shortens the stored form by 1, or by 3 if it was '='.
                    ' Example with limit 246: 246 characters holding two '=' store as 250, so
                    ' trailing characters are dropped until the stored length is 246 or less.
                    partLen -= 1
                End While
                If Not WriteEntry(strSection, name, strValue.Substring(valuePos, partLen)) Then success = False
                valuePos += partLen
                count += 1
            Loop While valuePos < strValue.Length OrElse partLen = maxValueLength
            ' Removes numbered parts left over from an earlier, longer value, so ReadDetailedEntry
            ' does not append them. It stops at the first missing number and is skipped once any
            ' write has failed. IniKeyExists looks at this file only.
            While success AndAlso IniKeyExists(strSection, strEntry & "." & CStr(count))
                ' Passes a null value pointer, which removes the key instead of writing an empty
                ' one.
                If DeletePrivateProfileString(strSection, strEntry & "." & CStr(count), IntPtr.Zero, mvarFileName) = 0 Then success = False
                count += 1
            End While
            Return success
        End Function

        ''' <summary>
        ''' Always writes to this file, never to a fallback, and records the outcome in ErrorMsg.
        ''' </summary>
        Public Function WriteEntry(ByRef strSection As String, ByRef strEntry As String, ByRef strValue As String) As Boolean
            mvarSection = strSection
            mvarEntry = strEntry
            Dim success As Boolean = IniWriteEntry(mvarFileName, strSection, strEntry, strValue)
            If success Then
                mvarErrorMsg = ""
            Else
                mvarErrorMsg = "Unable to write value"
            End If
            Return success
        End Function

        ''' <summary>
        ''' Existence includes fallback files, so a key found only in a fallback is not copied here.
        ''' When the entry already exists nothing is written and the unassigned result returns
        ''' False.
        ''' </summary>
        Public Function WriteEntryIfNotFound(ByRef strSection As String, ByRef strEntry As String, ByRef strValue As String) As Boolean
            If Not EntryExists(strSection, strEntry) Then
                Return WriteEntry(strSection, strEntry, strValue)
            End If
        End Function

        ''' <summary>
        ''' IniReadBoolean leaves ErrorMsg non-empty when the text is missing or is not 'true' or
        ''' 'false' (trimmed, any case). In that case boolNotFound replaces the False it returned.
        ''' </summary>
        Public Function ReadBoolean(ByRef strSection As String, ByRef strEntry As String, Optional ByVal boolNotFound As Boolean = False) As Boolean
            mvarSection = strSection
            mvarEntry = strEntry
            ReadBoolean = IniReadBoolean(mvarFileName, strSection, strEntry, mvarErrorMsg)
            If mvarErrorMsg <> "" Then ReadBoolean = boolNotFound
        End Function

        ''' <summary>
        ''' IniReadInteger returns intDefault and sets ErrorMsg when the value is missing, empty or
        ''' not an Integer. For example '12' gives 12, while '1.5' gives intDefault.
        ''' </summary>
        Public Function ReadInteger(ByRef strSection As String, ByRef strEntry As String, Optional ByVal intDefault As Integer = 0) As Integer
            mvarSection = strSection
            mvarEntry = strEntry
            ReadInteger = IniReadInteger(mvarFileName, strSection, strEntry, intDefault, mvarErrorMsg)
        End Function

        ''' <summary>
        ''' Read a Long from an Ini File
        ''' </summary>
        ''' <param name="strSection"></param>
        ''' <param name="strEntry"></param>
        ''' <param name="lngDefault"></param>
        ''' <returns></returns>
        Public Function ReadLong(ByRef strSection As String, ByRef strEntry As String, Optional ByVal lngDefault As Long = 0) As Long
            mvarSection = strSection
            mvarEntry = strEntry
            ReadLong = IniReadLong(mvarFileName, strSection, strEntry, lngDefault, mvarErrorMsg)
        End Function

        ''' <summary>
        ''' IsNumeric screens the text first. The conversion itself, and what happens to sngDefault
        ''' there, is left to SwSingle.Parse.
        ''' </summary>
        Public Function ReadSingle(ByRef strSection As String, ByRef strEntry As String, Optional ByVal sngDefault As Single = 0) As Single
            mvarSection = strSection
            mvarEntry = strEntry
            ReadSingle = IniReadSingle(mvarFileName, strSection, strEntry, mvarErrorMsg, sngDefault)
        End Function

        ''' <summary>
        ''' Same screening as ReadSingle, with the conversion done by SwDouble.Parse.
        ''' </summary>
        Public Function ReadDouble(ByRef strSection As String, ByRef strEntry As String, Optional ByVal dblDefault As Double = 0) As Double
            mvarSection = strSection
            mvarEntry = strEntry
            ReadDouble = IniReadDouble(mvarFileName, strSection, strEntry, mvarErrorMsg, dblDefault)
        End Function

        ''' <summary>
        ''' IniReadDate returns Nothing, the zero Date, and sets ErrorMsg when the text is missing
        ''' or is not a date. The result is replaced by dtDefault whenever SwDate.IsEmptyDate
        ''' accepts it.
        ''' </summary>
        Public Function ReadDate(ByRef strSection As String, ByRef strEntry As String, Optional ByVal dtDefault As Date = Nothing) As Date
            mvarSection = strSection
            mvarEntry = strEntry
            ReadDate = IniReadDate(mvarFileName, strSection, strEntry, mvarErrorMsg)
            If Types.SwDate.IsEmptyDate(ReadDate) Then ReadDate = dtDefault
        End Function

        ''' <summary>
        ''' Read a Datetime written as ticks (we are reading back the value returned by dt.ticks, which is a Long)
        ''' </summary>
        ''' <param name="strSection"></param>
        ''' <param name="strEntry"></param>
        ''' <param name="dtDefault"></param>
        ''' <returns></returns>
        Public Function ReadDateTicks(ByRef strSection As String, ByRef strEntry As String, Optional ByVal dtDefault As Date = Nothing) As Date
            mvarSection = strSection
            mvarEntry = strEntry
            Dim lngDefault As Long = IniReadLong(mvarFileName, strSection, strEntry, 0, mvarErrorMsg)
            If lngDefault > 0 Then
                ReadDateTicks = New Date(lngDefault)
            Else
                ReadDateTicks = dtDefault
            End If
        End Function

        ''' <summary>
        ''' Returns the full path of an existing file, or String.Empty with ErrorMsg set.
        ''' </summary>
        Public Function ReadFileName(ByRef strSection As String, ByRef strEntry As String) As String
            mvarSection = strSection
            mvarEntry = strEntry
            ReadFileName = IniReadFileName(mvarFileName, strSection, strEntry, mvarErrorMsg)
        End Function

        ''' <summary>
        ''' Built from the fields left by the most recent public call on this object, so it
        ''' describes only that call.
        ''' </summary>
        Public Function ErrorMsgFull() As String
            ErrorMsgFull = "Error reading configuration file '" & mvarFileName & "', section [" & mvarSection & "], entry '" & mvarEntry & "': " & mvarErrorMsg
        End Function

        ''' <summary>
        ''' When the key is absent, GetPrivateProfileString copies its default into the buffer, so
        ''' getting the marker '{&amp;^$#@!}' back means missing. Fallback files are asked through
        ''' their own ReadEntry with the same marker as default, so a miss there also returns the
        ''' marker. Any exception yields strDefault.
        ''' </summary>
        Private Function IniReadEntry(ByVal strFileName As String, ByVal strSection As String, ByVal strEntry As String, Optional ByVal strDefault As String = "") As String
            Try
                Dim c As String
                Dim d As Int32
                Dim s As String

                Try
                    ' The 255-character buffer is all that can be read. A longer stored value is
                    ' cut short, which is why WriteDetailedEntry splits long values.
                    c = Space(255)
                    d = GetPrivateProfileString(strSection, strEntry, "{&^$#@!}", c, 255, strFileName)
                Catch ex As Exception
                    IniReadEntry = strDefault
                    Exit Function
                End Try
                ' d is the number of characters copied, so taking the left d characters drops the
                ' unused rest of the buffer.
                s = Left(c, d)
                If s <> "{&^$#@!}" Then
                    IniReadEntry = s.Replace(":::", "=")
                    Exit Function
                Else
                    If CascadedIniFile2 IsNot Nothing Then
                        s = CascadedIniFile2.ReadEntry(strSection, strEntry, "{&^$#@!}")
                        If s <> "{&^$#@!}" Then
                            IniReadEntry = s.Replace(":::", "=")
                            Exit Function
                        End If
                    End If
                    If CascadedIniFile3 IsNot Nothing Then
                        s = CascadedIniFile3.ReadEntry(strSection, strEntry, "{&^$#@!}")
                        If s <> "{&^$#@!}" Then
                            IniReadEntry = s.Replace(":::", "=")
                            Exit Function
                        End If
                    End If
                    IniReadEntry = strDefault
                End If
            Catch ex As Exception
                IniReadEntry = strDefault
            End Try
        End Function

        ''' <summary>
        ''' Encoding '=' as ':::' keeps '=' out of the stored value. Reading turns every ':::' back
        ''' into '=', so a literal ':::' in a value also reads back as '='.
        ''' </summary>
        Private Function IniWriteEntry(ByRef strFileName As String, ByRef strSection As String, ByRef strEntry As String, ByRef strValue As String) As Boolean
            Dim ret As Int32
            Dim v As Boolean
            v = True
            ret = WritePrivateProfileString(strSection, strEntry, strValue.Replace("=", ":::"), strFileName)
            If ret = 0 Then
                v = False
            End If
            Return v
        End Function

        ''' <summary>
        ''' Unlike IniReadEntry, this ignores fallback files, so WriteDetailedEntry deletes only
        ''' parts stored in this file.
        ''' </summary>
        Private Function IniKeyExists(ByVal strSection As String, ByVal strEntry As String) As Boolean
            Dim c As String = Space(255)
            Dim d As Int32 = GetPrivateProfileString(strSection, strEntry, "{&^$#@!}", c, 255, mvarFileName)
            Return Left(c, d) <> "{&^$#@!}"
        End Function

        Private Sub IniDisplayError(ByRef strFileName As String, ByRef strSection As String, ByRef strEntry As String, ByRef strError As String)
            If MsgBox("Error in configuration file '" & strFileName & "', section [" & strSection & "], entry '" & strEntry & "': " & strError, MsgBoxStyle.OkOnly, "Error in Configuration File") = MsgBoxResult.Cancel Then
            End If
        End Sub

        ''' <summary>
        ''' Returns False when no valid value is found, because the function result is never
        ''' assigned on the error paths.
        ''' </summary>
        Private Function IniReadBoolean(ByRef strFileName As String, ByRef strSection As String, ByRef strEntry As String, ByRef strError As String) As Boolean
            Dim strValue As String
            Dim boolValue As Boolean

            strError = ""

            strValue = IniReadEntry(strFileName, strSection, strEntry)
            ' An empty stored value and a missing key look the same here, since IniReadEntry is
            ' called with its '' default.
            If strValue = "" Then
                strError = "Expecting 'true' or 'false', found nothing"
            Else
                Select Case Trim(LCase(strValue))
                    Case "true"
                        boolValue = True
                        Return boolValue
                    Case "false"
                        boolValue = False
                        Return boolValue
                    Case Else
                        strError = "Expecting 'true' or 'false', found '" & strValue & "'"
                End Select
            End If
        End Function

        Private Function IniReadInteger(ByRef strFileName As String, ByRef strSection As String, ByRef strEntry As String, ByVal intDefault As Integer, ByRef strError As String) As Integer
            Dim strValue As String

            strError = ""

            strValue = IniReadEntry(strFileName, strSection, strEntry)
            If strValue = "" Then
                strError = "Expecting numeric value, found nothing"
            Else
                Dim intValue As Integer = 0
                If Not Integer.TryParse(strValue, intValue) Then
                    strError = "Expecting numeric value, found '" & strValue & "'"
                Else
                    Return intValue
                End If
            End If

            Return intDefault
        End Function

        Private Function IniReadLong(ByRef strFileName As String, ByRef strSection As String, ByRef strEntry As String, lngDefault As Long, ByRef strError As String) As Long
            Dim strValue As String

            strError = ""

            strValue = IniReadEntry(strFileName, strSection, strEntry)
            If strValue = "" Then
                strError = "Expecting numeric value, found nothing"
            Else
                Dim lngValue As Long
                If Long.TryParse(strValue, lngValue) Then
                    Return lngValue
                Else
                    strError = "Expecting numeric value, found '" & strValue & "'"
                End If
            End If

            Return lngDefault
        End Function

        Private Function IniReadSingle(ByRef strFileName As String, ByRef strSection As String, ByRef strEntry As String, ByRef strError As String, Optional ByVal sngDefault As Single = 0) As Single
            Dim strValue As String

            strError = ""

            strValue = IniReadEntry(strFileName, strSection, strEntry)
            If strValue = "" Then
                strError = "Expecting numeric value, found nothing"
            Else
                If Not IsNumeric(strValue) Then
                    strError = "Expecting numeric value, found '" & strValue & "'"
                Else
                    Return Types.SwSingle.Parse(strValue, sngDefault)
                End If
            End If

            Return sngDefault
        End Function

        Private Function IniReadDouble(ByRef strFileName As String, ByRef strSection As String, ByRef strEntry As String, ByRef strError As String, Optional ByVal dblDefault As Double = 0) As Double
            Dim strValue As String

            strError = ""

            strValue = IniReadEntry(strFileName, strSection, strEntry)
            If strValue = "" Then
                strError = "Expecting numeric value, found nothing"
            Else
                If Not IsNumeric(strValue) Then
                    strError = "Expecting numeric value, found '" & strValue & "'"
                Else
                    Return Types.SwDouble.Parse(strValue, dblDefault, False)
                End If
            End If

            Return dblDefault
        End Function

        Private Function IniReadDate(ByRef strFileName As String, ByRef strSection As String, ByRef strEntry As String, ByRef strError As String) As Date
            Dim strValue As String

            strError = ""

            strValue = IniReadEntry(strFileName, strSection, strEntry)
            If strValue = "" Then
                strError = "Expecting numeric value, found nothing"
            Else
                ' IsDate and CDate both parse with the current culture, so the same text can be
                ' accepted or rejected depending on regional settings.
                If Not IsDate(strValue) Then
                    strError = "Expecting date value, found '" & strValue & "'"
                Else
                    Return CDate(strValue)
                End If
            End If

            Return Nothing
        End Function

        Private Function IniReadFileName(ByRef strFileName As String, ByRef strSection As String, ByRef strEntry As String, ByRef strError As String) As String
            Dim strValue As String

            strError = ""

            strValue = IniReadEntry(strFileName, strSection, strEntry)
            If strValue = "" Then
                strError = "Expecting file name, found nothing"
            Else
                ' A value whose second character is ':', a drive-letter path such as
                ' 'D:\data.csv', is used as it is. Anything else, for example 'data\x.csv', is
                ' placed under the directory returned by SwFile.ApplicationPath(2).
                If Mid(strValue, 2, 1) <> ":" Then                  ' Add path to file name if not on C:\blah kind of format
                    strValue = SwFile.ApplicationPath(2) & "\" & strValue
                End If
                ' The file must exist; otherwise the error names the full path that was tried.
                If Not System.IO.File.Exists(strValue) Then
                    strError = "Cannot find file: " & strValue
                Else
                    Return strValue
                End If
            End If

            Return String.Empty
        End Function
    End Class

	''' <summary>
	''' A plain list of SwIniFile objects with no added behavior.
	''' </summary>
	Public Class SwIniFileCollection
		Inherits List(Of SwIniFile)
		Public Sub New()
            MyBase.New()
		End Sub
    End Class
End Namespace
