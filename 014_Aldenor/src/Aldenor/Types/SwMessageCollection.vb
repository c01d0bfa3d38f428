' Keeps a log of SwMessage items in the order they were added and reports on it. Every adding
' method ends in Add(msg), which adds the collection's current IndentLevel to the message's own
' level, so raising IndentLevel before a block of adds nests that block. AddList copies another
' log's messages, with their codes and time stamps, through the same Add path and merges its Flags
' bit by bit. The reporting methods only read the list: counts, the first error, a text log, and
' that log written to a file for Notepad or as CSV.
Namespace Aldenor.Types

    ''' <summary>
    ''' A message log. Add indents each message by the collection's IndentLevel; Add(Nothing) adds
    ''' a blank line. AddList also takes over the other list's Flags.
    ''' </summary>
    Public Class SwMessageCollection
        Inherits List(Of SwMessage)

        ''' <summary>
        ''' AddMarker writes these names as text, so the log reads "Start" and "End".
        ''' </summary>
        Public Enum MarkerType
            Start
            [End]
        End Enum

        Public Property Flags As SwMessageCollectionFlags = SwMessageCollectionFlags.None
        ''' <summary>
        ''' Applied once, when a message is added, so changing it later leaves earlier messages as
        ''' they were.
        ''' </summary>
        Public Property IndentLevel As Integer

        ''' <summary>
        ''' Shadows hides List.Add without overriding it, so calls through a List(Of SwMessage)
        ''' reference, or through AddRange and Insert, add messages without this indenting.
        ''' </summary>
        Public Shadows Sub Add(ByVal msg As SwMessage)
            If msg Is Nothing Then msg = New SwMessage(String.Empty)
            ' The passed message itself is changed, so adding the same instance again raises its
            ' level again.
            msg.IndentLevel += IndentLevel
            MyBase.Add(msg)
        End Sub

        Public Shadows Sub Add(ByVal msg As SwMessage, ByVal level As SwMessageLevel)
            ' A level-0 message added as Third while IndentLevel is 1 ends at 0 + 2 + 1 = 3;
            ' Nothing skips this step and becomes a blank line at the collection's level.
            If msg IsNot Nothing Then msg.IndentLevel += CInt(level)
            Add(msg)
        End Sub

        Public Shadows Sub Add(ByVal msg As SwMessage, ByVal intLevel As Integer)
            ' The cast does not check the range, so 5 indents five levels.
            Add(msg, CType(intLevel, SwMessageLevel))
        End Sub

        Public Sub AddMessage(ByVal strMessage As String, Optional ByVal msgType As SwMessageType = SwMessageType.Message, Optional ByVal intIndentLevel As Integer = 0, Optional ByVal intMessageCode As Integer = 0)
            ' MessageCode is set after construction because the SwMessage constructor takes no
            ' code.
            Add(New SwMessage(strMessage, msgType, intIndentLevel) With {.MessageCode = intMessageCode})
        End Sub

        Public Sub AddMessage(ByVal strMessage As String, ByVal intIndentLevel As Integer, ByVal intMessageCode As Integer)
            AddMessage(strMessage, SwMessageType.Message, intIndentLevel, intMessageCode)
        End Sub

        Public Sub AddError(ByVal strMessage As String, Optional ByVal intIndentLevel As Integer = 0, Optional ByVal intMessageCode As Integer = 0)
            AddMessage(strMessage, SwMessageType.Error, intIndentLevel, intMessageCode)
        End Sub

        Public Sub AddBlankMessage()
            Add(Nothing)
        End Sub

        ''' <summary>
        ''' Adds "Start: text" or "End: text".
        ''' </summary>
        Public Sub AddMarker(ByVal strMessage As String, ByVal marker As MarkerType, ByVal msgType As SwMessageType, ByVal intIndentLevel As Integer, ByVal intMessageCode As Integer)
            ' AddMarker("Import", MarkerType.Start, ...) stores "Start: Import".
            AddMessage(marker.ToString & ": " & strMessage, msgType, intIndentLevel, intMessageCode)
        End Sub

        Public Sub AddList(ByVal list As SwMessageCollection, Optional ByVal addIndent As SwAddIndent = SwAddIndent.No)
            If list Is Nothing Then Return
            ' Flags merge even when the other list holds no messages.
            Flags = Flags Or list.Flags
            For Each msg As SwMessage In list
                ' New messages are built, so the source log stays unchanged. Each keeps its time
                ' stamp, and its level becomes its old level, plus 1 for SwAddIndent.Yes, plus
                ' this collection's IndentLevel through Add.
                Add(New SwMessage(msg.Message, msg.MessageType, msg.IndentLevel + CInt(addIndent)) With {.MessageCode = msg.MessageCode, .TimeStamp = msg.TimeStamp})
            Next
        End Sub

        ''' <summary>
        ''' As AddList, each message indented intIndentLevel more; returns "" (the error text).
        ''' </summary>
        Public Function AddList(ByVal list As SwMessageCollection, ByVal intIndentLevel As Integer) As String
            ' The cast passes any integer through, so 2 adds two levels, because AddList adds
            ' CInt(addIndent).
            AddList(list, CType(intIndentLevel, SwAddIndent))
            Return String.Empty
        End Function

        Public Function ErrorCount() As Integer
            ' Each call scans the whole list again.
            Return Me.Where(Function(m) m.MessageType = SwMessageType.Error).Count
        End Function

        Public Function WarningCount() As Integer
            Return Me.Where(Function(m) m.MessageType = SwMessageType.Warning).Count
        End Function

        Public Function GetFirstError() As SwMessage
            ' Nothing when the log holds no error.
            Return Me.FirstOrDefault(Function(m) m.MessageType = SwMessageType.Error)
        End Function

        ''' <summary>
        ''' All messages as text, one per strLineSeparator, indented by level plus intIndent.
        ''' </summary>
        Public Function GetMessageLog(ByVal boolIncludeTimeStamp As Boolean, Optional ByVal strLineSeparator As String = vbCrLf, Optional ByVal intIndent As Integer = 0, Optional ByVal boolErrorsAndWarningsOnly As Boolean = False) As String
            Dim sb As New System.Text.StringBuilder
            For Each msg As SwMessage In Me
                If boolErrorsAndWarningsOnly AndAlso msg.MessageType <> SwMessageType.Error AndAlso msg.MessageType <> SwMessageType.Warning Then Continue For
                ' Each line gets intIndent blocks of four spaces, then the message's own indent
                ' and type prefix; the separator follows every line, the last one included.
                sb.Append(SwString.StrRepeat("    ", intIndent) & msg.Format(boolIncludeTimeStamp, True, True) & strLineSeparator)
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Writes strTitle, strHeader and the log to strFileName (a temp file when "") and opens it
        ''' in Notepad.
        ''' </summary>
        Public Sub ShowMessageLog(ByVal strFileName As String, ByVal strHeader As String, Optional ByVal boolIncludeTimeStamp As Boolean = False, Optional ByVal strTitle As String = "", Optional ByVal boolErrorsAndWarningsOnly As Boolean = False)
            ' GetTempFileName creates an empty .tmp file; the log goes to the same name ending in
            ' .txt.
            If strFileName = String.Empty Then strFileName = System.IO.Path.GetTempFileName.Replace(".tmp", ".txt")
            Dim strText As String = String.Empty
            If strTitle <> String.Empty Then strText &= strTitle & vbCrLf & vbCrLf
            If strHeader <> String.Empty Then strText &= strHeader & vbCrLf & vbCrLf
            ' The title and the header come first, each followed by a blank line, then the log
            ' with no indent added.
            SwString.StrShowInNotepad(strText & GetMessageLog(boolIncludeTimeStamp, vbCrLf, 0, boolErrorsAndWarningsOnly), strFileName)
        End Sub

        ''' <summary>
        ''' Writes the log as CSV (time, type, indent, message) to strFileName, a temp file when "",
        ''' and opens it with the program registered for .csv when boolShow.
        ''' </summary>
        Public Sub ToExcel(ByVal strFileName As String, ByVal boolErrorsAndWarningsOnly As Boolean, ByVal boolShow As Boolean, ByVal boolIncludeTimeStamp As Boolean)
            If strFileName = String.Empty Then strFileName = System.IO.Path.GetTempFileName.Replace(".tmp", ".csv")
            Dim sb As New System.Text.StringBuilder
            ' The Time column appears in the header only when each row also writes it, which keeps
            ' the columns aligned.
            sb.AppendLine(If(boolIncludeTimeStamp, "Time,", "") & "Type,Indent,Message")
            For Each msg As SwMessage In Me
                If boolErrorsAndWarningsOnly AndAlso msg.MessageType <> SwMessageType.Error AndAlso msg.MessageType <> SwMessageType.Warning Then Continue For
                ' The time uses the current culture's format; StrCsv quotes it only when it holds
                ' a comma, a quote or a line break.
                If boolIncludeTimeStamp Then sb.Append(SwString.StrCsv(msg.TimeStamp.ToString) & ",")
                ' Type names and indent numbers never hold commas, so only the message text goes
                ' through StrCsv.
                sb.AppendLine(msg.MessageType.ToString & "," & msg.IndentLevel.ToString & "," & SwString.StrCsv(msg.Message))
            Next
            System.IO.File.WriteAllText(strFileName, sb.ToString)
            If boolShow Then Process.Start(strFileName)
        End Sub

    End Class

End Namespace
