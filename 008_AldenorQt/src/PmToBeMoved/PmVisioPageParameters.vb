Imports Microsoft.Office.Interop

Namespace PmToBeMoved

    ''' <summary>
    ''' Shared layout state. SetPageZoom changes it for every caller.
    ''' </summary>
    Public Class PmVisioPageParameters
        Public Const LeftMargin As Double = 1
        Public Const RightMargin As Double = 2
        Public Const TopMargin As Double = 1
        Public Const BottomMargin As Double = 1
        Public Const MaxColumnsPerSubPage As Integer = 6

        Public Shared PageWidth As Double = 17
        Public Shared PageHeight As Double = 11

        Public Shared PageZoom As Double = 1
        Private Shared mvarBlockVerticalSpacing As Double = 0.25

        Public Shared Property BlockVerticalSpacing() As Double
            Get
                ' Getter scales the stored base value: 0.25 * 1 * 1.25 = 0.3125 at zoom 1, and
                ' 0.625 at zoom 2. The setter stores the unscaled base.
                Return mvarBlockVerticalSpacing * PageZoom * 1.25
            End Get
            Set(ByVal value As Double)
                mvarBlockVerticalSpacing = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the width of the area of the page useable for rungs (or DBS blocks).
        ''' </summary>
        Public Shared Function PageWidthUsable() As Double
            ' Margins do not scale with zoom: 17 - 3 = 14 at zoom 1, 34 - 3 = 31 at zoom 2.
            Return PageWidth - (LeftMargin + RightMargin)
        End Function

        ''' <summary>
        ''' 11 - 2 = 9 at zoom 1.
        ''' </summary>
        Public Shared Function PageHeightUsable() As Double
            Return PageHeight - (TopMargin + BottomMargin)
        End Function

        ''' <summary>
        ''' Returns the vertical position of the pins for connecting flow diagram shapes.
        ''' </summary>
        Public Shared Function PinYTop() As Double
            ' 11 - 1 = 10 at zoom 1.
            Return PageHeight - TopMargin
        End Function

        ''' <summary>
        ''' Sets shared values for page layout for this zoom level.
        ''' </summary>
        ''' <param name="dblPageZoom">
        ''' 1 = default of 17 x 11 inches
        ''' 2 = page twice as big: 34 x 22 inches
        ''' 4 = page four times as big: 68 x 44 inches.
        ''' </param>
        Public Shared Sub SetPageZoom(ByVal dblPageZoom As Double, ByVal visPage As Visio.Page)

            PageZoom = dblPageZoom
            PageWidth = 17 * dblPageZoom
            PageHeight = 11 * dblPageZoom

            ' Writes the new size to the Visio page sheet so the drawing matches the shared
            ' values.
            Office.SwVisioShape.SetCellDoubleValue(visPage.PageSheet(), "PageWidth", PageWidth)
            Office.SwVisioShape.SetCellDoubleValue(visPage.PageSheet(), "PageHeight", PageHeight)
            Office.SwVisioShape.SetCellIntegerValue(visPage.PageSheet(), "DrawingSizeType", 3)
        End Sub

    End Class

End Namespace
