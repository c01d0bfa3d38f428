Namespace Aldenor.Office
    ''' <summary>
    ''' Visio constants typed as Short, so they can be passed to interop members that take Short
    ''' values.
    ''' </summary>
    Public Class SwVisioConstants

        Public Enum Sections As Short
            visSectionTab = 5
            visSectionControls = 9
            ''' <summary>
            ''' The S suffix makes these hex literals Short, matching the enum's base type.
            ''' </summary>
            visSectionAction = &HF0S
            visSectionUser = &HF2S
            visSectionProp = &HF3S
            visSectionParagraph = 4
            visSectionConnectionPts = 7
        End Enum

        Public Enum Selection As Short
            visDeselect = 1
            visSelect = 2
            visSubSelect = 3
            visSelectAll = 4
            visDeselectAll = 256
            visSelectOnly = 258
        End Enum

        Public Enum ShapeTypes As Integer
            visTypePage = 1       ' The shape is a visio page. A page is used as a backdrop for drawing shapes.
            visTypeGroup = 2      ' The shape is a group.
            visTypeShape = 3      ' The shape is an ordinary shape. 
            visTypeForeignObject = 4   ' The shape contains an imported object.
            visTypeGuide = 5     ' The shape is a visio guide-a line used to align objects in a drawing.
            visTypeDoc = 6
        End Enum

        ''' <summary>
        ''' Each open flag is a distinct bit, so the flags combine with Or. For example, visOpenRO
        ''' Or visOpenMinimized gives 18.
        ''' </summary>
        Public Const visOpenCopy As Short = 1
        Public Const visOpenRO As Short = 2
        Public Const visOpenDocked As Short = 4
        Public Const visOpenDontList As Short = 8
        Public Const visOpenMinimized As Short = 16
        Public Const visOpenRW As Short = 32
        Public Const visOpenMacrosDisabled As Short = 128 'SP1
        Public Const visOpenNoWorkspace As Short = 256 'SP2

        ' Text Font Style Cell Constants
        Public Const visBold As Short = 1
        ''' <summary>
        ''' The style bits combine the same way; for example, visBold Or visItalic gives 3.
        ''' </summary>
        Public Const visItalic As Short = 2
        Public Const visUnderLine As Short = 4
        Public Const visSmallCaps As Short = 8
        ' Para Tab Stop Cell Constants
        Public Const visTabStopCount As Short = 0
        Public Const visTabPos As Short = 1
        Public Const visTabAlign As Short = 2
        ' Para Horiz Align Cell Constants
        Public Const visHorzAlign As Short = 6

        ' Other Constants
        Public Const visRowFirst As Short = 0
        Public Const visRowLast As Short = -2
    End Class
End Namespace
