''' <summary>
''' Holds the shared Move and None drag cursors. Setting either property disposes the cursor it held
''' before, so the class owns the cursors stored in it, and a cursor passed in must not be disposed
''' elsewhere while stored. GetCursorImage draws a cursor into a bitmap of the cursor's size and
''' takes the top-left pixel as the background colour. It then finds the smallest rectangle holding
''' every pixel of another colour and copies that area into a new bitmap. For a 32x32 cursor whose
''' drawn pixels span x 4 to 15 and y 2 to 20, the result is 12x19.
''' </summary>
Public Class VeltaLiaCursor

    'Cursors
    Private Shared curMove As System.Windows.Forms.Cursor
    Public Shared Property CursorMove() As System.Windows.Forms.Cursor
        Get
            Return curMove
        End Get
        Set(ByVal value As System.Windows.Forms.Cursor)
            If Not curMove Is Nothing Then
                curMove.Dispose()
            End If
            curMove = value
        End Set
    End Property

    Private Shared curNone As System.Windows.Forms.Cursor
    Public Shared Property CursorNone() As System.Windows.Forms.Cursor
        Get
            Return curNone
        End Get
        Set(ByVal value As System.Windows.Forms.Cursor)
            If Not curNone Is Nothing Then
                curNone.Dispose()
            End If
            curNone = value
        End Set
    End Property

    'Icons used in cursors
    Private Shared iconMove As System.Drawing.Icon
    Private Shared iconNone As System.Drawing.Icon

    Public Shared Sub CreateCursors(ByVal imgBase As Bitmap, ByVal ptItemPosition As Point, ByVal ptMousePosition As Point)

    End Sub

    Private Shared Function GetCursorImage(ByVal baseCursor As System.Windows.Forms.Cursor) As Bitmap
        Dim clrBase As Color
        Dim intBottom As Integer
        Dim gfxBitmap As Graphics
        Dim intHeight As Integer, intWidth As Integer
        Dim intLeft As Integer, intRight As Integer, intTop As Integer
        Dim baseSize As Size
        Dim baseBitmap As Bitmap
        Dim bmpReturn As Bitmap
        Dim gfxTrim As Graphics
        Dim intX As Integer, intY As Integer

        baseSize = New Size

        baseSize = baseCursor.Size

        baseBitmap = New Bitmap(baseSize.Width, baseSize.Height)
        gfxBitmap = Graphics.FromImage(baseBitmap)
        Dim rectFull As New Rectangle(0, 0, baseSize.Width, baseSize.Height)
        baseCursor.Draw(gfxBitmap, rectFull)

        clrBase = baseBitmap.GetPixel(0, 0)

        'Find the boundaries of the cursor
        intTop = baseBitmap.Height
        intRight = 0
        intLeft = baseBitmap.Width
        intBottom = 0

        For intY = 0 To baseSize.Height - 1
            For intX = 0 To baseSize.Width - 1
                If Not baseBitmap.GetPixel(intX, intY).Equals(clrBase) Then
                    If intX < intLeft Then intLeft = intX
                    If intX > intRight Then intRight = intX
                    If intY < intTop Then intTop = intY
                    If intY > intBottom Then intBottom = intY
                End If
            Next
        Next

        intWidth = intRight - intLeft + 1
        intHeight = intBottom - intTop + 1

        Dim rectTrim As New Rectangle(0, 0, intWidth, intHeight)

        bmpReturn = New Bitmap(intWidth, intHeight)

        gfxTrim = Graphics.FromImage(bmpReturn)

        gfxTrim.DrawImage(baseBitmap, rectTrim, intLeft, intTop, intWidth, intHeight, Global.System.Drawing.GraphicsUnit.Pixel)

        gfxTrim.Dispose()
        gfxBitmap.Dispose()
        baseBitmap.Dispose()

        Return bmpReturn
    End Function

End Class
