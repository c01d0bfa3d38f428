' Static GDI+ drawing helpers that draw on a Graphics supplied and owned by the caller. They cover
' grids, circles, pie slices, rectangles with two border-placement modes, and raised 3D-style
' buttons with an optional centred or stretched image. Helpers that need a pen or brush of a given
' colour create and dispose it themselves, while the shared stock Pens are used without disposal.
' The Rectangle and Single DrawRectangle overloads route their inside-border mode into the Integer
' overload. The path-based DrawButton loads the image and hands it to the Image overload, while
' DrawButton2 loads its image through SwBitmap.LoadFromFile.
Imports System.Drawing
Imports System.Drawing.Text
Namespace Aldenor.Drawing
  Public Class SwGraphics
    ''' <summary>
    ''' Tested as bit flags with And, and only the ImageStretchToRectangle bit is checked. A value
    ''' of zero therefore draws the image centred at its own size; BestFit is another name for the
    ''' stretch value.
    ''' </summary>
    Public Enum DrawButtonFlags As Integer
      ImageFullSize = 0
      ImageStretchToRectangle = 1
      BestFit = ImageStretchToRectangle
    End Enum
    ''' <summary>
    ''' GdiPlus hands the rectangle straight to Graphics.DrawRectangle, whose outline covers one
    ''' pixel more than the width and height. InsideTrueExtents keeps every border pixel within the
    ''' given width and height, growing the border inward.
    ''' </summary>
    Public Enum BorderLocationStyles As Integer
      GdiPlus
      InsideTrueExtents
    End Enum
    Public Shared Sub DrawGrid(ByVal g As Graphics, ByVal intXLeft As Integer, ByVal intYTop As Integer, ByVal intRowCount As Integer, ByVal intColumnCount As Integer, _
                               ByVal intRowHeight As Integer, ByVal intColumnWidth As Integer, ByVal colorLineColor As System.Drawing.Color, ByVal intLineWidth As Integer)
      Dim pen As New Pen(colorLineColor, intLineWidth)
      ' The far grid edges serve as the end point of every line, so no line runs past the grid.
      Dim intX2 As Integer = intXLeft + (intColumnWidth * intColumnCount)
      Dim intY2 As Integer = intYTop + (intRowHeight * intRowCount)
      Dim intRow As Integer
      Dim intY As Integer
      ' The loop draws one more line than there are rows so both outer edges appear. For example,
      ' 2 rows of height 10 starting at y=5 give horizontal lines at y=5, 15 and 25.
      For intRow = 0 To intRowCount
        intY = intYTop + (intRowHeight * intRow)
        g.DrawLine(pen, intXLeft, intY, intX2, intY)
      Next
      Dim intCol As Integer
      Dim intX As Integer
      For intCol = 0 To intColumnCount
        intX = intXLeft + (intColumnWidth * intCol)
        g.DrawLine(pen, intX, intYTop, intX, intY2)
      Next
      pen.Dispose()
    End Sub
    Public Shared Sub DrawCircle(ByVal g As Graphics, ByVal intXCenter As Integer, ByVal intYCenter As Integer, ByVal intRadius As Integer, ByVal colorCircle As System.Drawing.Color)
      Dim pen As New Pen(colorCircle)
      ' The centre and radius become the bounding box DrawEllipse expects: radius 5 at (10,10)
      ' gives a 10 by 10 box at (5,5).
      g.DrawEllipse(pen, intXCenter - intRadius, intYCenter - intRadius, intRadius * 2, intRadius * 2)
      pen.Dispose()
    End Sub
    ''' <summary>
    ''' The whole Graphics surface is cleared to the default control background first, so anything
    ''' already drawn on it is lost. colors must have at least as many entries as percents, because
    ''' each slice takes its colour from the same index.
    ''' </summary>
    Public Shared Sub DrawPieChart(ByVal percents As Integer(), ByVal colors As System.Drawing.Color(), ByVal g As Graphics, ByVal location As Point, ByVal pieSize As Size)
      'http://www.codeproject.com/KB/aspnet/MakeCharts.aspx
      g.Clear(System.Windows.Forms.Control.DefaultBackColor)
      ' This running total is in percent, not degrees. Each slice starts at the total minus 25
      ' percent, which is -90 degrees, so the first slice begins at the top. With percents {50,
      ' 25}, the slices cover -90 to 90 degrees and 90 to 180 degrees, and totals below 100 leave
      ' a gap.
      Dim nextStartAngle As Integer
      For i As Integer = 0 To percents.Length - 1
        Using brush As New SolidBrush(colors(i))
          g.FillPie(brush, New Rectangle(location, pieSize), _
                    CSng((nextStartAngle - 25) * 360 / 100), CSng(percents(i) * 360 / 100))
        End Using
        nextStartAngle += percents(i)
      Next
    End Sub
    Public Shared Sub FillCircle(ByVal g As Graphics, ByVal intXCenter As Integer, ByVal intYCenter As Integer, ByVal intRadius As Integer, ByVal colorFill As System.Drawing.Color)
      Dim brush As New SolidBrush(colorFill)
      g.FillEllipse(brush, intXCenter - intRadius, intYCenter - intRadius, intRadius * 2, intRadius * 2)
      brush.Dispose()
    End Sub
    Public Shared Sub DrawRectangle(ByVal g As Graphics, ByVal intX1 As Integer, ByVal intY1 As Integer, ByVal intX2 As Integer, ByVal intY2 As Integer, ByVal colorCircle As System.Drawing.Color)
      Dim pen As New Pen(colorCircle)
      ' The arguments are two corners rather than a size, so the top-left corner must come first.
      ' The outline covers X1 through X2 inclusive.
      g.DrawRectangle(pen, intX1, intY1, intX2 - intX1, intY2 - intY1)
      pen.Dispose()
    End Sub
    Public Shared Sub FillRectangle(ByVal g As Graphics, ByVal intX1 As Integer, ByVal intY1 As Integer, ByVal intX2 As Integer, ByVal intY2 As Integer, ByVal colorFill As System.Drawing.Color)
      Dim brush As New SolidBrush(colorFill)
      ' A fill spans X1 up to but not including X2, one pixel narrower than the outline drawn from
      ' the same corners.
      g.FillRectangle(brush, intX1, intY1, intX2 - intX1, intY2 - intY1)
      brush.Dispose()
    End Sub
    Public Shared Sub DrawRectangle(ByVal g As Graphics, ByVal pen As Pen, ByVal rect As Rectangle, ByVal intBorderLocationStyle As BorderLocationStyles)
      Select Case intBorderLocationStyle
        Case BorderLocationStyles.GdiPlus
          g.DrawRectangle(pen, rect)
        Case BorderLocationStyles.InsideTrueExtents
          ' The inside mode is handled by the Integer overload, which builds the border from
          ' nested outlines.
          DrawRectangle(g, pen, rect.X, rect.Y, rect.Width, rect.Height, intBorderLocationStyle)
      End Select
    End Sub
    Public Shared Sub DrawRectangle(ByVal g As Graphics, ByVal pen As Pen, ByVal intX As Integer, ByVal intY As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal intBorderLocationStyle As BorderLocationStyles)
      Select Case intBorderLocationStyle
        Case BorderLocationStyles.GdiPlus
          g.DrawRectangle(pen, intX, intY, intWidth, intHeight)
        Case BorderLocationStyles.InsideTrueExtents
          ' The caller's pen is narrowed to one pixel for the loop and set back to its integer
          ' width afterwards, so it is changed while this runs.
          Dim intPenWidth As Integer = CInt(pen.Width)
          pen.Width = 1
          ' Each pass draws a one-pixel outline inset one more pixel, and the number of passes
          ' equals the pen width, capped so insets stop near the middle. For example, pen width 3
          ' on a 20-wide box gives insets 0, 1 and 2, with outlines drawn 19, 17 and 15 wide. The
          ' outermost one covers exactly X through X+19.
          For intWidthAdj As Integer = 0 To CInt(Math.Min(intPenWidth - 1, intWidth / 2 - 2))
            g.DrawRectangle(pen, New Rectangle(intX + intWidthAdj, intY + intWidthAdj, intWidth - (intWidthAdj * 2) - 1, intHeight - (intWidthAdj * 2) - 1))
          Next
          pen.Width = intPenWidth
      End Select
    End Sub
    Public Shared Sub DrawRectangle(ByVal g As Graphics, ByVal pen As Pen, ByVal sngX As Single, ByVal sngY As Single, ByVal sngWidth As Single, ByVal sngHeight As Single, ByVal intBorderLocationStyle As BorderLocationStyles)
      Select Case intBorderLocationStyle
        Case BorderLocationStyles.GdiPlus
          g.DrawRectangle(pen, sngX, sngY, sngWidth, sngHeight)
        Case BorderLocationStyles.InsideTrueExtents
          ' The inside mode rounds the Single coordinates with CInt, so sub-pixel placement only
          ' affects the GdiPlus mode.
          DrawRectangle(g, pen, CInt(sngX), CInt(sngY), CInt(sngWidth), CInt(sngHeight), intBorderLocationStyle)
      End Select
    End Sub

    ''' <summary>
    ''' Returns an error message, or an empty string on success. If the image fails to load, it
    ''' returns at once and nothing is drawn. An empty path draws the button without an image, and a
    ''' loaded bitmap is disposed here after the Image overload has drawn it.
    ''' </summary>
    Public Shared Function DrawButton(ByVal g As System.Drawing.Graphics, ByVal rect As System.Drawing.Rectangle, ByVal strText As String, ByVal strImageFileName As String, ByVal intFlags As DrawButtonFlags) As String
      Dim strError As String = String.Empty
      Dim bmpImage As Bitmap
      bmpImage = Nothing
      If strImageFileName <> String.Empty Then
        Try
          bmpImage = New System.Drawing.Bitmap(strImageFileName)
        Catch ex As Exception
          strError = "Unable to load image file '" & strImageFileName & "': " & ex.Message
          Return strError
        End Try
      End If
      strError = DrawButton(g, rect, strText, bmpImage, intFlags)
      If Not bmpImage Is Nothing Then bmpImage.Dispose()
      Return strError
    End Function
    Public Shared Function DrawButton(ByVal g As System.Drawing.Graphics, ByVal rect As System.Drawing.Rectangle, ByVal strText As String, ByVal image As Image, ByVal intFlags As DrawButtonFlags) As String
      'see: http://www.vbforums.com/showthread.php?490344-vb-net-How-to-create-a-own-button-control
      Dim strError As String = String.Empty
      Dim intX1 As Integer = rect.X
      Dim intY1 As Integer = rect.Y
      ' X2 and Y2 are the last pixel column and row inside rect, since Right and Bottom lie one
      ' past them.
      Dim intX2 As Integer = rect.Right - 1
      Dim intY2 As Integer = rect.Bottom - 1
      ' Draw the top white edge.
      Dim pen As Pen = Pens.White
      g.DrawLine(pen, intX1, intY1, intX2, intY1)
      g.DrawLine(pen, intX1, intY1 + 1, intX2, intY1 + 1)
      ' The top bevel rows shorten by one pixel at the right end each row, leaving room for the
      ' gray right edge to form a diagonal join.
      g.DrawLine(pen, intX1, intY1 + 2, intX2 - 1, intY1 + 2)
      g.DrawLine(pen, intX1, intY1 + 3, intX2 - 2, intY1 + 3)
      ' Draw the left white edge.
      g.DrawLine(pen, intX1, intY1 + 4, intX1, intY2)
      g.DrawLine(pen, intX1 + 1, intY1 + 4, intX1 + 1, intY2)
      g.DrawLine(pen, intX1 + 2, intY1 + 4, intX1 + 2, intY2 - 1)
      g.DrawLine(pen, intX1 + 3, intY1 + 4, intX1 + 3, intY2 - 2)

      ' Draw the right gray edge.
      Dim pen2 As Pen = New Pen(Color.FromArgb(128, 128, 128))
      g.DrawLine(pen2, intX2 - 3, intY1 + 4, intX2 - 3, intY2)
      g.DrawLine(pen2, intX2 - 2, intY1 + 4, intX2 - 2, intY2)
      g.DrawLine(pen2, intX2 - 1, intY1 + 3, intX2 - 1, intY2)
      g.DrawLine(pen2, intX2, intY1 + 2, intX2, intY2)
      ' Draw the bottom gray edge.
      g.DrawLine(pen2, intX1 + 4, intY2 - 3, intX2, intY2 - 3)
      g.DrawLine(pen2, intX1 + 4, intY2 - 2, intX2, intY2 - 2)
      g.DrawLine(pen2, intX1 + 3, intY2 - 1, intX2, intY2 - 1)
      g.DrawLine(pen2, intX1 + 2, intY2, intX2, intY2)

      Dim pen3 As Pen = System.Drawing.Pens.Black
      ' The two black outlines sit 2 pixels and 1 pixel outside rect, so the button draws beyond
      ' the rectangle it was given and needs that margin free.
      g.DrawRectangle(pen3, intX1 - 2, intY1 - 2, intX2 - intX1 + 4, intY2 - intY1 + 4)
      g.DrawRectangle(pen3, intX1 - 1, intY1 - 1, intX2 - intX1 + 2, intY2 - intY1 + 2)

      ' Fill the button.
      Dim brush As New SolidBrush(Color.FromArgb(192, 192, 192))
      ' The face fills the area inside the four-pixel bevels: rect.Width minus 8 across. A 40 by
      ' 30 rect gets a 32 by 22 face starting 4 pixels in.
      g.FillRectangle(brush, intX1 + 4, intY1 + 4, intX2 - intX1 + 1 - 8, intY2 - intY1 + 1 - 8)

      If Not image Is Nothing Then
        ' The stretched image leaves a further 4-pixel margin inside the bevel. For a 40-wide
        ' rect, X2-X1 is 39, so the image is 39-8-8 = 23 pixels wide starting 8 pixels in.
        If (intFlags And DrawButtonFlags.ImageStretchToRectangle) > 0 Then
          Dim intBorder As Integer = 4
          Dim rectImage As System.Drawing.Rectangle = New System.Drawing.Rectangle(intX1 + 4 + intBorder, intY1 + 4 + intBorder, intX2 - intX1 - 8 - (2 * intBorder), intY2 - intY1 - 8 - (2 * intBorder))
          g.DrawImage(image, rectImage)
        Else
          ' The unstretched image is centred by integer division at its own pixel size and is not
          ' clipped, so an image larger than the button spills past it.
          Dim intXCenter As Integer = (intX1 + intX2) \ 2
          Dim intYCenter As Integer = (intY1 + intY2) \ 2
          Dim ptImage As Point = New Point(intXCenter - image.Width \ 2, intYCenter - image.Height \ 2)
          g.DrawImageUnscaled(image, ptImage)
        End If
      End If
      ' Only the pen and brush created here are disposed; the stock white and black pens are
      ' shared and left alone.
      If Not pen2 Is Nothing Then pen2.Dispose()
      If Not brush Is Nothing Then brush.Dispose()
      Return strError
    End Function
    ''' <summary>
    ''' This is a second bevel style. A black outline reaching to Right + 1 and Bottom + 1 is drawn
    ''' first, then light gray and white bevels on the top and left and gray on the bottom and right
    ''' are drawn over it, and the face is filled. A missing or unreadable image file still leaves
    ''' the button drawn and returns the load message.
    ''' </summary>
    Public Shared Function DrawButton2(ByVal g As System.Drawing.Graphics, ByVal rect As System.Drawing.Rectangle, ByVal strText As String, ByVal strImageFullPath As String, ByVal intFlags As DrawButtonFlags) As String
      Dim strError As String = String.Empty
      Dim intX1 As Int32 = rect.X
      Dim intY1 As Int32 = rect.Y
      Dim intX2 As Int32 = rect.Right + 1
      Dim intY2 As Int32 = rect.Bottom + 1
      ' Draw the bottom right black edge.
      ' The white and gray edges are drawn over this edge.
      Dim pen As System.Drawing.Pen = System.Drawing.Pens.Black
      g.DrawRectangle(pen, intX1, intY1, intX2 - intX1, intY2 - intY1)
      Dim pen2 As New System.Drawing.Pen(System.Drawing.Color.FromArgb(192, 192, 192))
      ' Draw the top light gray edge.
      g.DrawLine(pen2, intX1 + 1, intY1 + 1, intX2 - 1, intY1 + 1)
      ' Draw the left light gray edge.
      g.DrawLine(pen2, intX1 + 1, intY1 + 1, intX1 + 1, intY2 - 1)
      pen2.Dispose()
      ' Draw the top white gray edge.
      pen2 = System.Drawing.Pens.White
      g.DrawLine(pen2, intX1 + 2, intY1 + 2, intX2 - 1, intY1 + 2)
      g.DrawLine(pen2, intX1 + 3, intY1 + 3, intX2 - 2, intY1 + 3)
      ' Draw the left white gray edge.
      g.DrawLine(pen2, intX1 + 2, intY1 + 2, intX1 + 2, intY2 - 1)
      g.DrawLine(pen2, intX1 + 3, intY1 + 3, intX1 + 3, intY2 - 2)
      ' Draw the bottom gray edge.
      Dim pen3 As New System.Drawing.Pen(System.Drawing.Color.FromArgb(128, 128, 128))
      g.DrawLine(pen3, intX2 - 1, intY2 - 1, intX2 - 1, intY1 + 3)
      g.DrawLine(pen3, intX2 - 2, intY2 - 2, intX2 - 2, intY1 + 4)
      g.DrawLine(pen3, intX2 - 1, intY2 - 1, intX1 + 3, intY2 - 1)
      g.DrawLine(pen3, intX2 - 2, intY2 - 2, intX1 + 4, intY2 - 2)
      pen3.Dispose()

      ' Fill the button.
      Dim brush As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(192, 192, 192))
      ' With X2 = Right + 1, a 40-wide rect gives X2-X1 = 41, so the face is 34 pixels wide
      ' starting 4 pixels in.
      g.FillRectangle(brush, intX1 + 4, intY1 + 4, intX2 - intX1 - 7, intY2 - intY1 - 7)
      brush.Dispose()

      ' Draw the image in the center of the button.
      If Not strImageFullPath = String.Empty Then
        ' strError receives the load result directly and is what the function returns; a
        ' successful load leaves it empty.
        Dim img As System.Drawing.Bitmap = SwBitmap.LoadFromFile(strImageFullPath, strError)
        If Not img Is Nothing Then
          If (intFlags And DrawButtonFlags.ImageStretchToRectangle) > 0 Then
            Dim intBorder As Integer = 4
            Dim rectImage As System.Drawing.Rectangle = New System.Drawing.Rectangle(intX1 + 4 + intBorder, intY1 + 4 + intBorder, intX2 - intX1 - 8 - (2 * intBorder), intY2 - intY1 - 8 - (2 * intBorder))
            g.DrawImage(img, rectImage)
          Else
            Dim intXCenter As Integer = (intX1 + intX2) \ 2
            Dim intYCenter As Integer = (intY1 + intY2) \ 2
            Dim ptImage As System.Drawing.Point = New System.Drawing.Point(intXCenter - img.Width \ 2, intYCenter - img.Height \ 2)
            g.DrawImageUnscaled(img, ptImage)
          End If
          ' The bitmap was loaded by this function, so it is disposed once drawn.
          img.Dispose()
        End If
      End If
      Return strError
    End Function

  End Class
End Namespace
