' Holds the inputs and tunable dimensions for routing blocks onto a Visio page. The constructor
' sets the page, the blocks to place, the layout table, the zoom and the stencil document. The
' configuration fields and FailureCode are public and are set after construction. The shape widths
' and margins have built-in defaults, which each instance can override.
Imports Microsoft.Office.Interop
Imports Aldenor.Qt.Node.Devices

Namespace PmToBeMoved
    Public Class PmRouterParameters

        Public VisioPage As Visio.Page
        Public PageBlocks As Asd.AsdBlocks.VeltaLiaAsdBlockList
        Public LayoutTable As PmAsdBlockLayoutTable
        Public PageZoom As Double
        Public VisioStencil As Visio.Document

#Region "Pm Configuration Variables!"

        Public SubPage As PmVisioDocument.LayoutVisioPageSubPage
        Public ColorStreetsAndAvenues As Boolean
        Public ReserveRightColumnCount As Integer
        Public ShowDiagnosticLineNumbers As Boolean

#End Region

        ''' <summary>
        ''' The constructor does not set this field, so it keeps its type's default value until it
        ''' is assigned.
        ''' </summary>
        Public FailureCode As PmRouterFailureCode

        ''' <summary>
        ''' These defaults come from field initializers, so every new instance starts with them
        ''' before any caller changes them.
        ''' </summary>
        Public PmBlockShapeWidth As Double = 0.75
        Public PmBlockShapeInputWidth As Double = 1.0
        Public PmBlockShapeOutputWidth As Double = 0.375
        Public PmBlockShapeLeftMargin As Double = 0.1
        Public PmBlockShapeRightMargin As Double = 0.1
        Public PmBlockShapeTopMargin As Double = 0.1
        Public PmBlockShapeBottomMargin As Double = 0.0

        Public PmBlockExtPtrShapeLeftSideWidth As Double = 0.75
        Public PmBlockExtPtrShapeRightSideWidth As Double = 0.6
        Public PmTitleBlockLeftMargin As Double = 0.5
        Public PmTitleBlockBottomMargin As Double = 0.5
        Public PmPageClientMargin As Double = 0.25
        Public PmAvenueMinimumWidthPerVLane As Double = 0.05

        Public Sub New(ByVal visPage As Visio.Page, ByVal collPageBlocks As Asd.AsdBlocks.VeltaLiaAsdBlockList, ByVal tblLayout As PmAsdBlockLayoutTable, ByVal dblPageZoom As Double, ByVal visStencil As Visio.Document)
            VisioPage = visPage
            PageBlocks = collPageBlocks
            LayoutTable = tblLayout
            PageZoom = dblPageZoom
            VisioStencil = visStencil
        End Sub

    End Class
End Namespace

Namespace PmToBeMoved
    Public Class PmDelegates
        ''' <summary>
        ''' The callback receives the acknowledgement text as its only argument.
        ''' </summary>
        Public Delegate Sub DroneProcessAckCallback(ByVal strAckMessage As String)
    End Class
End Namespace
