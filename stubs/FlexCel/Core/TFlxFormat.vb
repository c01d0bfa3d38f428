' Stand-in for FlexCel's TFlxFormat: a cell format (font, number format, alignment) read from or written to an XlsFile.
Namespace Core

    <Flags>
    Public Enum TFlxFontStyles
        None = 0
        Bold = 1
        Italic = 2
        StrikeOut = 4
    End Enum

    Public Enum THFlxAlignment
        general
        left
        center
        right
        fill
        justify
        center_across_selection
        distributed
    End Enum

    Public Enum TVFlxAlignment
        top
        center
        bottom
        justify
        distributed
    End Enum

    Public Class TFlxFont
        Implements ICloneable

        Public Property Name As String = "Calibri"
        ''' <summary>Size in twentieths of a point.</summary>
        Public Property Size20 As Integer = 220
        Public Property Style As TFlxFontStyles

        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function
    End Class

    Public Class TFlxFormat
        Implements ICloneable

        ''' <summary>Index of the workbook format this one was read from; -1 for none.</summary>
        Friend SourceIndex As Integer = -1

        Public Property Font As New TFlxFont
        Public Property Format As String = "General"
        Public Property Hidden As Boolean
        Public Property HAlignment As THFlxAlignment
        Public Property VAlignment As TVFlxAlignment = TVFlxAlignment.bottom
        Public Property WrapText As Boolean
        ''' <summary>Name of the cell style the format is based on ("Normal" when none).</summary>
        Public Property NotNullParentStyle As String = "Normal"

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim result As TFlxFormat = DirectCast(MemberwiseClone(), TFlxFormat)
            result.Font = DirectCast(Font.Clone(), TFlxFont)
            Return result
        End Function
    End Class
End Namespace
