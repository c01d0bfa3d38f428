' Holds font settings in public fields and builds a System.Drawing.Font from them on demand.
' GetFont creates the Font once, from FontName, FontSize in points and the style flags that
' FontStyle combines. It then caches that Font, and later changes to the fields are ignored until
' DisposeFont clears the cache. The shared helpers swap a caller's Font for a restyled copy and
' dispose the old one. GetStringWidth measures text with a temporary font that it disposes
' straight after.
Imports System.Windows.Forms
Imports System.Drawing

Namespace Aldenor.Drawing

Public Class SwFont
    Implements IDisposable

    Public FontName As String
    Public FontSize As Double
    Public FontBold As Boolean
    Public FontItalics As Boolean
    Public FontUnderline As Boolean

    ''' <summary>
    ''' Cached result of GetFont. It is Nothing before the first call and again after DisposeFont.
    ''' </summary>
    Private mvarFont As Font

#Region "Constructors"

    ''' <summary>
    ''' Leaves FontName as Nothing and FontSize as 0, so callers set the fields before calling
    ''' GetFont.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(strFontName As String, dblFontSize As Double, Optional boolFontBold As Boolean = False _
                   , Optional boolFontItalics As Boolean = False _
                   , Optional boolFontUnderline As Boolean = False)

        FontName = strFontName
        FontSize = dblFontSize
        FontBold = boolFontBold
        FontItalics = boolFontItalics
        FontUnderline = boolFontUnderline

    End Sub

#End Region

    ''' <summary>
    ''' Copies only the settings, not the cached Font, so the copy builds its own Font and can be
    ''' disposed on its own.
    ''' </summary>
    Public Function Clone() As SwFont

        Return New SwFont(FontName, FontSize, FontBold, FontItalics, FontUnderline)

    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.DisposeFont()
    End Sub

    ''' <summary>
    ''' Each flag ORs in one bit, so bold plus underline gives Bold Or Underline, and no flags give
    ''' Regular.
    ''' </summary>
    Public Function FontStyle() As System.Drawing.FontStyle

        Dim style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
        If Me.FontBold Then style = style Or System.Drawing.FontStyle.Bold
        If Me.FontItalics Then style = style Or System.Drawing.FontStyle.Italic
        If Me.FontUnderline Then style = style Or System.Drawing.FontStyle.Underline

        Return style

    End Function

    Public Function GetFont() As Font

        If Me.mvarFont Is Nothing Then
            Me.mvarFont = New Font(Me.FontName, CSng(Me.FontSize), Me.FontStyle, System.Drawing.GraphicsUnit.Point)

        End If

        Return Me.mvarFont

    End Function

    ''' <summary>
    ''' Exceptions from Dispose are swallowed. Resetting the field lets the next GetFont build a
    ''' fresh Font from the current fields.
    ''' </summary>
    Public Sub DisposeFont()

        If Me.mvarFont IsNot Nothing Then
            Try
                Me.mvarFont.Dispose()
            Catch
            End Try
        End If

        Me.mvarFont = Nothing

    End Sub

    Public Shared Sub DisposeFont(f As Font)
        If f IsNot Nothing Then
            Try
                f.Dispose()
            Catch
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Replaces the caller's reference with a new Font. The old Font is disposed unless it is a
    ''' system font, so the caller must not keep using the old reference. If every requested bit is
    ''' already set, nothing changes.
    ''' </summary>
    Public Shared Sub AddFontStyle(ByRef f As Font, style As System.Drawing.FontStyle)
        If f Is Nothing Then Exit Sub
        Dim oldFont As Font = f
        If (oldFont.Style And style) = style Then Exit Sub
        f = New Font(oldFont, oldFont.Style Or style)
        If Not oldFont.IsSystemFont Then DisposeFont(oldFont)

    End Sub

    ''' <summary>
    ''' Exits when none of the bits to remove are set. Removing Bold from Bold Or Italic leaves
    ''' Italic, and the old Font is disposed unless it is a system font.
    ''' </summary>
    Public Shared Sub RemoveFontStyle(ByRef f As Font, style As System.Drawing.FontStyle)

        If f Is Nothing Then Exit Sub

        Dim oldFont As Font = f
        If (oldFont.Style And style) = 0 Then Exit Sub
        f = New Font(oldFont, oldFont.Style And Not style)

        If Not oldFont.IsSystemFont Then DisposeFont(oldFont)

    End Sub

    ''' <summary>
    ''' Uses no instance state. The Font exists only for the measurement and is disposed before the
    ''' width is returned.
    ''' </summary>
    Public Function GetStringWidth(strFontName As String, dblFontSize As Double, strToMeasure As String, Optional style As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular) As Integer

        Dim newFont As New Font(strFontName, CSng(dblFontSize), style, GraphicsUnit.Point)

        Dim intWidth As Integer = TextRenderer.MeasureText(strToMeasure, newFont).Width

        SwFont.DisposeFont(newFont)

        Return intWidth

    End Function

End Class

End Namespace
