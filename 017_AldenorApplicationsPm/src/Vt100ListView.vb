' Keeps a 24 by 80 character grid that mirrors a VT100 screen, and shows each grid row as one row
' of a details-view list. WriteBytes runs each character through a small state machine. Printable
' characters go at the cursor and control characters move the cursor. An escape sequence is
' collected in mvarEscape until it is complete and is then handed to DoEscape. LineFeed scrolls
' the grid when the cursor is on the last row, and each WriteBytes call ends by copying changed
' grid rows into the list items.
Imports System.Windows.Forms

''' <summary>
''' A 24 x 80 VT100 screen shown as one list row per screen line. WriteBytes applies text and the
''' escape codes the controller sends; GetLine reads a screen line back (1-based, trimmed).
''' </summary>
Public Class Vt100ListView
    Inherits ListView

    Public Const ScreenRows As Integer = 24
    Public Const ScreenColumns As Integer = 80

    ''' <summary>
    ''' Each row is its own char array, so scrolling moves row references instead of copying
    ''' characters. The rows stay Nothing until Initialize runs.
    ''' </summary>
    Private mvarScreen(ScreenRows - 1)() As Char
    ''' <summary>
    ''' Keeps a partial escape sequence between WriteBytes calls, so a sequence split across two
    ''' reads is still recognised. Empty means no sequence is in progress.
    ''' </summary>
    Private mvarEscape As String = String.Empty

    Public Property CursorColumn As Integer
    Public Property CursorRow As Integer
    ''' <summary>
    ''' Escape sequences the screen does not know are written here, when set.
    ''' </summary>
    Public Property DebugLog As TextBox

    ''' <summary>
    ''' Clears the grid and the list items together so their indexes match row for row.
    ''' </summary>
    Public Sub Initialize()
        View = View.Details
        FullRowSelect = True
        Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 9)
        Columns.Clear()
        Columns.Add("Screen", 8 * ScreenColumns)
        Items.Clear()
        For intRow As Integer = 0 To ScreenRows - 1
            mvarScreen(intRow) = New String(" "c, ScreenColumns).ToCharArray
            Items.Add(String.Empty)
        Next
        CursorRow = 0
        CursorColumn = 0
    End Sub

    Public Function GetLine(ByVal intLine As Integer) As String
        ' A line outside 1 to 24, or a screen not yet initialized, gives an empty string instead
        ' of an exception. Example: GetLine(1) reads grid row 0.
        If intLine < 1 OrElse intLine > ScreenRows OrElse mvarScreen(intLine - 1) Is Nothing Then Return String.Empty
        Return New String(mvarScreen(intLine - 1)).Trim
    End Function

    Public Sub WriteBytes(ByVal strBytes As String)
        If mvarScreen(0) Is Nothing Then Initialize()
        For Each c As Char In strBytes
            If mvarEscape <> String.Empty Then
                mvarEscape &= c
                ' A sequence ends at its first letter after ESC[ (or at once after a lone ESC).
                If mvarEscape.Length = 2 AndAlso c <> "["c Then
                    mvarEscape = String.Empty
                ElseIf mvarEscape.Length > 2 AndAlso Char.IsLetter(c) Then
                    ' The parameters are the text between "ESC[" and the final letter. Example:
                    ' ESC[12;5H passes "12;5" and 'H'.
                    DoEscape(mvarEscape.Substring(2, mvarEscape.Length - 3), c)
                    mvarEscape = String.Empty
                End If
                Continue For
            End If
            Select Case c
                Case ChrW(27) : mvarEscape = c
                Case ChrW(13) : CursorColumn = 0
                Case ChrW(10) : LineFeed()
                Case ChrW(8) : CursorColumn = Math.Max(0, CursorColumn - 1)
                Case ChrW(7)
                Case Else
                    ' Wrapping is deferred. Writing column 79 leaves CursorColumn at 80, and the
                    ' wrap only happens when the next printable character arrives.
                    If CursorColumn >= ScreenColumns Then
                        CursorColumn = 0
                        LineFeed()
                    End If
                    mvarScreen(CursorRow)(CursorColumn) = c
                    CursorColumn += 1
            End Select
        Next
        For intRow As Integer = 0 To ScreenRows - 1
            Dim strLine As String = New String(mvarScreen(intRow)).TrimEnd
            ' Rows are compared before assignment so unchanged rows are not set again.
            If Items(intRow).Text <> strLine Then Items(intRow).Text = strLine
        Next
    End Sub

    Private Sub LineFeed()
        If CursorRow < ScreenRows - 1 Then
            CursorRow += 1
        Else
            For intRow As Integer = 0 To ScreenRows - 2
                ' After the shift, row 0's old array is dropped and the bottom row gets a fresh
                ' array, so no two rows share one array.
                mvarScreen(intRow) = mvarScreen(intRow + 1)
            Next
            mvarScreen(ScreenRows - 1) = New String(" "c, ScreenColumns).ToCharArray
        End If
    End Sub

    Private Sub DoEscape(ByVal strParams As String, ByVal chCommand As Char)
        Dim astrParams() As String = strParams.Split(";"c)
        ' A parsed count below 1 is raised to 1.
        Dim intCount As Integer = Math.Max(1, Types.SwInteger.Parse(astrParams(0), 1))
        Select Case chCommand
            Case "A"c : CursorRow = Math.Max(0, CursorRow - intCount)
            Case "B"c : CursorRow = Math.Min(ScreenRows - 1, CursorRow + intCount)
            Case "C"c : CursorColumn = Math.Min(ScreenColumns - 1, CursorColumn + intCount)
            Case "D"c : CursorColumn = Math.Max(0, CursorColumn - intCount)
            Case "H"c, "f"c
                ' ESC[row;colH is 1-based; ESC[H is the home position.
                CursorRow = Math.Min(ScreenRows, Math.Max(1, Types.SwInteger.Parse(astrParams(0), 1))) - 1
                ' Both values are clamped to the screen. Example: ESC[30;100H puts the cursor at
                ' row 23, column 79 (0-based).
                CursorColumn = Math.Min(ScreenColumns, Math.Max(1, If(astrParams.Length > 1, Types.SwInteger.Parse(astrParams(1), 1), 1))) - 1
            Case "J"c
                ' Only the whole-screen erase is handled, and the cursor does not move.
                If strParams = "2" Then
                    For intRow As Integer = 0 To ScreenRows - 1
                        mvarScreen(intRow) = New String(" "c, ScreenColumns).ToCharArray
                    Next
                End If
            Case "K"c
                ' Blanks from the cursor to the end of its row; the cursor does not move.
                For intColumn As Integer = CursorColumn To ScreenColumns - 1
                    mvarScreen(CursorRow)(intColumn) = " "c
                Next
            Case Else
                If DebugLog IsNot Nothing Then DebugLog.AppendText("VT100: unknown sequence ESC[" & strParams & chCommand & vbCrLf)
        End Select
    End Sub

End Class
