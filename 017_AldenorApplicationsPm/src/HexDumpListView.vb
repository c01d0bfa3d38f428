Imports System.Windows.Forms

''' <summary>
''' A hex dump of the received bytes: 16 to a row, with the offset, the hex values and the
''' printable characters.
''' </summary>
Public Class HexDumpListView
    Inherits ListView

    Private mvarRowBytes As New List(Of Byte)
    Private mvarOffset As Integer

    Public Sub New()
        View = View.Details
        FullRowSelect = True
        Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 9)
        Columns.Add("Offset", 70)
        Columns.Add("Hex", 400)
        Columns.Add("ASCII", 150)
    End Sub

    Public Sub AddBytes(ByVal strBytes As String)
        For Each c As Char In strBytes
            ' The last row is redrawn until it holds 16 bytes; then a new row starts.
            If mvarRowBytes.Count = 16 Then
                mvarRowBytes.Clear()
                mvarOffset += 16
            End If
            mvarRowBytes.Add(CByte(AscW(c) And 255))
            Dim strHex As String = String.Empty
            Dim strAscii As String = String.Empty
            For Each b As Byte In mvarRowBytes
                strHex &= b.ToString("X2") & " "
                strAscii &= If(b >= 32 AndAlso b < 127, ChrW(b), "."c)
            Next
            If mvarRowBytes.Count = 1 Then Items.Add(New ListViewItem(New String() {mvarOffset.ToString("X8"), "", ""}))
            Dim item As ListViewItem = Items(Items.Count - 1)
            item.SubItems(1).Text = strHex
            item.SubItems(2).Text = strAscii
        Next
        If Items.Count > 0 Then EnsureVisible(Items.Count - 1)
    End Sub

End Class
