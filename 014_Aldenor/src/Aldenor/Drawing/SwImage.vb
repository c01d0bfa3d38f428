' Static helpers for loading and recolouring images. Images load from files through an in-memory
' copy of their bytes, or from embedded manifest resources searched across several assemblies,
' with failures reported as a ByRef message and a Nothing result. The recolouring functions visit
' every pixel with GetPixel and SetPixel and write into a new Bitmap, leaving the source
' unchanged. MakeTransparent likewise works on a clone.
Imports System.IO
Imports System.Reflection
Imports System.Drawing.Imaging
Imports System.Drawing

Namespace Aldenor.Drawing
  Public Class SwImage
    Public Shared Function IsValidImageFile(ByVal strFileName As String) As Boolean
      Return Aldenor.IO.SwFile.FileSpecIsFileExt(strFileName, {"gif", "png", "bmp", "jpg"})
    End Function
    Public Shared Function LoadFromFile(ByVal strFileName As String, ByRef strError As String) As Image
      Try
        strError = String.Empty
        ' The image reads from its stream for as long as it lives, so the stream is kept open.
        Dim stream As Stream = New MemoryStream(File.ReadAllBytes(strFileName))
        Return Image.FromStream(stream)
      Catch ex As Exception
        strError = ex.Message
        Return Nothing
      End Try
    End Function
    ''' <summary>
    ''' The executing assembly is searched first, then the calling one, then the entry one, and the
    ''' first match is returned. strError holds only the last attempt's message, so when all three
    ''' fail it describes the entry assembly search.
    ''' </summary>
    Public Shared Function LoadImageFromAssembly(ByVal strResourceName As String, Optional ByRef strError As String = "") As Image
      Dim img As Image = LoadImageFromAssembly(Assembly.GetExecutingAssembly(), strResourceName, strError)
      If Not img Is Nothing Then _
        Return img

      img = LoadImageFromAssembly(Assembly.GetCallingAssembly(), strResourceName, strError)
      If Not img Is Nothing Then _
        Return img

      img = LoadImageFromAssembly(Assembly.GetEntryAssembly(), strResourceName, strError)
      If Not img Is Nothing Then _
        Return img

      Return Nothing
    End Function
    Public Shared Function LoadImageFromAssembly(ByVal assem As Assembly, ByVal strResourceName As String, Optional ByRef strError As String = "") As Image
      strError = String.Empty
      Try
        Dim resourceStrings As String() = assem.GetManifestResourceNames
        Dim a() As String = assem.GetManifestResourceNames()
        For Each name As String In a
          ' Matching ignores case. A resource matches if its full name equals strResourceName or
          ' ends with a dot followed by it, so "logo.png" finds "Root.Images.logo.png", and the
          ' first matching name found wins.
          If name.ToLower.EndsWith(("." & strResourceName).ToLower) OrElse name.ToLower = strResourceName.ToLower Then
            Dim s As Stream = assem.GetManifestResourceStream(name)
            Return New Bitmap(s)
          End If
        Next
      Catch ex As Exception
        strError = ex.Message
        Return Nothing
      End Try
      ' This is reached only when no resource name matched; an exception returns earlier with its
      ' own message.
      strError = "Unable to find resource '" & strResourceName & "'"
      Return Nothing
    End Function
    Public Shared Function ConvertToGrayscale(ByVal source As Bitmap, ByVal colorTransparent As Color, ByVal dblExtraLighten As Double) As Bitmap
      ' Create the new bitmap and associated graphics object
      Dim intColorTransparent = colorTransparent.ToArgb
      Dim bmp As New Bitmap(source.Width, source.Height)
      ' Loop through the images pixels to reset color.
      Dim intY As Integer
      Dim intX As Integer
      For intY = 0 To bmp.Height - 1
        For intX = 0 To bmp.Width - 1
          Dim c As Color = source.GetPixel(intX, intY)
          ' Pixels whose full ARGB value, alpha included, equals the key colour keep that colour.
          ' Other pixels come out opaque, because FromArgb with three components sets alpha to
          ' 255.
          If c.ToArgb = intColorTransparent Then
            bmp.SetPixel(intX, intY, colorTransparent)
          Else
            ' The gray level is weighted luminance, and the weights sum to 1, so it stays within 0
            ' to 255.
            Dim intgray As Integer = CType(((c.R * 0.3) + (c.G * 0.59) + (c.B * 0.11)), Integer)
            ' The pixel is pushed toward white by dblExtraLighten times its remaining headroom.
            ' For example, gray 100 with 0.5 becomes 100 + CInt(0.608 * 0.5 * 255) = 100 + 78 =
            ' 178. Values above 1 can exceed 255, which FromArgb rejects.
            intgray += CInt((1 - (intgray / 255)) * dblExtraLighten * 255)
            bmp.SetPixel(intX, intY, Color.FromArgb(intgray, intgray, intgray))
          End If
        Next
      Next
      Return bmp
    End Function

    Public Shared Function MakeTransparent(img As Bitmap) As Image
      ' The default key colour is opaque white.
      Return MakeTransparent(img, Color.FromArgb(255, 255, 255, 255))
    End Function
    Public Shared Function MakeTransparent(img As Bitmap, transparentColor As Color) As Image
      If img Is Nothing Then Return Nothing
      ' Working on a clone keeps the caller's bitmap unchanged.
      Dim clone = CType(img.Clone(), Bitmap)
      clone.MakeTransparent(transparentColor)
      Return clone
    End Function
    Public Shared Function FindAndReplaceColor( _
      ByVal source As Bitmap, _
      ByVal colorFind As Color, _
      ByVal colorReplace As Color) As Bitmap

      ' Create the new bitmap and associated graphics object
      Dim bmp As New Bitmap(source.Width, source.Height)

      Dim intColorToFind = colorFind.ToArgb

      ' Loop through the images pixels to reset color.
      Dim intY As Integer
      Dim intX As Integer
      For intY = 0 To (bmp.Height - 1)
        For intX = 0 To (bmp.Width - 1)
          Dim c As Color = source.GetPixel(intX, intY)
          ' The whole ARGB value is compared, so a pixel matching in colour but differing in alpha
          ' is copied unchanged.
          If c.ToArgb = intColorToFind Then
            bmp.SetPixel(intX, intY, colorReplace)
          Else
            bmp.SetPixel(intX, intY, c)
          End If
        Next
      Next

      Return bmp
    End Function
    Public Shared Function FileSystemIconToBitmap(ByVal iconSource As Icon, ByVal colorFind As Color, ByVal colorReplace As Color) As Bitmap
      Return iconSource.ToBitmap()
    End Function
  End Class
End Namespace
