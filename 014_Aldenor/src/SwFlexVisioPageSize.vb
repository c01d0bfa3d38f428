''' <summary>
''' Holds page width and height, with preset sizes and helpers that return the same size with its
''' sides arranged for portrait or landscape.
''' </summary>
Public Class SwFlexVisioPageSize
    ''' <summary>
    ''' The presets are the ISO A sizes in inches, rounded to 0.1, with the width given first so
    ''' each one is portrait; A4 (210 by 297 mm) becomes 8.3 by 11.7.
    ''' </summary>
    Public Shared ReadOnly Property A0 As New SwFlexVisioPageSize(33.1, 46.8)
    Public Shared ReadOnly Property A1 As New SwFlexVisioPageSize(23.4, 33.1)
    Public Shared ReadOnly Property A2 As New SwFlexVisioPageSize(16.5, 23.4)
    Public Shared ReadOnly Property A3 As New SwFlexVisioPageSize(11.7, 16.5)
    Public Shared ReadOnly Property A4 As New SwFlexVisioPageSize(8.3, 11.7)
    Public Shared ReadOnly Property A5 As New SwFlexVisioPageSize(5.8, 8.3)
    Public Shared ReadOnly Property A6 As New SwFlexVisioPageSize(4.1, 5.8)
    Public Shared ReadOnly Property A7 As New SwFlexVisioPageSize(2.9, 4.1)

    ''' <summary>
    ''' These two differ from the ISO values above; A4Visio is 8.5 by 11.0 instead of 8.3 by 11.7.
    ''' </summary>
    Public Shared ReadOnly Property A3Visio As New SwFlexVisioPageSize(11.0, 16.5)
    Public Shared ReadOnly Property A4Visio As New SwFlexVisioPageSize(8.5, 11.0)

    Public Property Width As Double
    Public Property Height As Double

    Public Sub New(dblWidth As Double, dblHeight As Double)
        Width = dblWidth
        Height = dblHeight
    End Sub

    ''' <summary>
    ''' Puts the shorter side in Width, so (11.7, 8.3) becomes (8.3, 11.7). A new object is returned
    ''' even when no swap is needed, so changing its Width or Height leaves the shared presets
    ''' unchanged.
    ''' </summary>
    Public Function Portrait() As SwFlexVisioPageSize
        If Width > Height Then
            Return New SwFlexVisioPageSize(Height, Width)
        Else
            Return New SwFlexVisioPageSize(Width, Height)
        End If
    End Function

    ''' <summary>
    ''' Puts the longer side in Width, so A4 becomes (11.7, 8.3). A square comes back with equal
    ''' sides either way.
    ''' </summary>
    Public Function Landscape() As SwFlexVisioPageSize
        If Width > Height Then
            Return New SwFlexVisioPageSize(Width, Height)
        Else
            Return New SwFlexVisioPageSize(Height, Width)
        End If
    End Function
End Class
