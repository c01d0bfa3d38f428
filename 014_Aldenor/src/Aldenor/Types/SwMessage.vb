Namespace Aldenor.Types

    ''' <summary>
    ''' How SwMessageCollection.AddList indents the added messages: Yes adds one level.
    ''' </summary>
    Public Enum SwAddIndent
        No = 0
        Yes = 1
    End Enum

    ''' <summary>
    ''' Nesting level of a message added by SwMessageCollection.Add(msg, level): First is not
    ''' indented, Second one level, Third two.
    ''' </summary>
    Public Enum SwMessageLevel
        First = 0
        Second = 1
        Third = 2
    End Enum

    ''' <summary>
    ''' One log line: text, type, indent level and the time it was made.
    ''' </summary>
    Public Class SwMessage

        Public Property Message As String
        Public Property MessageType As SwMessageType
        Public Property IndentLevel As Integer
        Public Property MessageCode As Integer
        Public Property TimeStamp As Date = Now

        Public Sub New(ByVal strMessage As String, Optional ByVal msgType As SwMessageType = SwMessageType.Message, Optional ByVal intIndentLevel As Integer = 0)
            Message = strMessage
            MessageType = msgType
            IndentLevel = intIndentLevel
        End Sub

        ''' <summary>
        ''' "Warning: " or "Error: " by type; "" for plain messages.
        ''' </summary>
        Public ReadOnly Property MessageTypePrefix As String
            Get
                Select Case MessageType
                    Case SwMessageType.Warning : Return "Warning: "
                    Case SwMessageType.Error : Return "Error: "
                    Case Else : Return String.Empty
                End Select
            End Get
        End Property

        Public Function Format(ByVal boolIncludeTimeStamp As Boolean, ByVal boolIncludeTypePrefix As Boolean, ByVal boolIndent As Boolean) As String
            Dim strReturn As String = String.Empty
            If boolIncludeTimeStamp Then strReturn = TimeStamp.ToShortDateString & " " & TimeStamp.ToLongTimeString & ": "
            If boolIndent Then strReturn &= SwString.StrRepeat("    ", IndentLevel)
            If boolIncludeTypePrefix Then strReturn &= MessageTypePrefix
            Return strReturn & Message
        End Function

        Public Overrides Function ToString() As String
            Return Format(False, True, True)
        End Function

    End Class

End Namespace
