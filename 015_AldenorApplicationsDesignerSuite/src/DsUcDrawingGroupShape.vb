' Keeps a Visio drawing group shape under a parent shape and tells registered observers whenever a
' new group replaces it. The parent shape's ShapeAdded events are counted, and every hundredth
' addition starts a new group. A caller can also start one directly through
' DrawingGroupShapeChanged. Each new group is created first and observers are notified after, so
' every observer receives the group that was just created.
Imports Aldenor.Office.SwVisioDrawingGroupShape
Imports Microsoft.Office.Interop.Visio

Public Class DsUcDrawingGroupShape
    Implements IDsUcSubject_DrawingGroupShape

#Region " Constructors "

    ''' <summary>
    ''' Parent is both the shape new groups are created under and the shape whose ShapeAdded events
    ''' are counted. Height and Width set the size of every group created later. No group exists
    ''' until DrawingGroupShapeChanged runs, so GetDrawingGroupShape returns Nothing until then.
    ''' </summary>
    Public Sub New(ByVal Page As Microsoft.Office.Interop.Visio.Page, _
                   ByVal Parent As Microsoft.Office.Interop.Visio.Shape, _
                   ByVal Height As Double, _
                   ByVal Width As Double)
        mvarPage = Page
        mvarParentShape = Parent
        mvarObsShape = Parent
        mvarHeight = Height
        mvarWidth = Width
    End Sub
#End Region

#Region " Private Member Variables "
    Private lstObservers As New List(Of IDsUcObserver_DrawingGroupShape)
    Private mvarDrawingGroupShape As Aldenor.Office.SwVisioDrawingGroupShape
    Private WithEvents mvarObsShape As Shape
    Private mvarPage As Page
    Private mvarParentShape As Shape
    Private mvarParams As Aldenor.Office.SwVisioDrawingGroupShape.CreateParameters = New Aldenor.Office.SwVisioDrawingGroupShape.CreateParameters()
    Private mvarGeoSectCount As Integer = 0
    ''' <summary>
    ''' Starts at 1 and is incremented before each use, so the first generated name is
    ''' DrawingGroup2, then DrawingGroup3.
    ''' </summary>
    Private mvarDrawGrpCount As Integer = 1
    Private mvarHeight As Double
    Private mvarWidth As Double
    Private mvarDrawingGroupName As String = String.Empty

#End Region

#Region " Public Properties "

    Public ReadOnly Property GetDrawingGroupShape() As Aldenor.Office.SwVisioDrawingGroupShape
        Get
            Return mvarDrawingGroupShape
        End Get
    End Property

    Public ReadOnly Property GetParentShape() As Microsoft.Office.Interop.Visio.Shape
        Get
            Return mvarParentShape
        End Get
    End Property

#End Region

#Region " Implements Subject_DrawingGroupShape "
    Public Sub registerObserver(ByVal observer As IDsUcObserver_DrawingGroupShape) Implements IDsUcSubject_DrawingGroupShape.registerObserver
        lstObservers.Add(observer)
    End Sub

    Public Sub removeObserver(ByVal observer As IDsUcObserver_DrawingGroupShape) Implements IDsUcSubject_DrawingGroupShape.removeObserver
        lstObservers.Remove(observer)
    End Sub

    ''' <summary>
    ''' Observers are called in registration order with the current group, which is Nothing if no
    ''' group has been created yet.
    ''' </summary>
    Public Sub notifyObservers() Implements IDsUcSubject_DrawingGroupShape.notifyObservers
        For Each observer As IDsUcObserver_DrawingGroupShape In lstObservers
            observer.update(mvarDrawingGroupShape)
        Next observer
    End Sub

    ''' <summary>
    ''' The stored name is overwritten on every call, so an empty argument produces a fresh numbered
    ''' name instead of reusing the previous one. The new group is returned to the caller and also
    ''' passed to the observers.
    ''' </summary>
    Public Function DrawingGroupShapeChanged(Optional ByVal DrawingGroupName As String = "") As Aldenor.Office.SwVisioDrawingGroupShape

        mvarDrawingGroupName = DrawingGroupName

        CreateNewDrawingGroupShape()

        notifyObservers()

        Return mvarDrawingGroupShape

    End Function
#End Region

#Region " Public/Friend Properties - Visio Events "

    Public Sub mvarObsShape_ShapeAdded(ByVal Shape As Microsoft.Office.Interop.Visio.IVShape) Handles mvarObsShape.ShapeAdded
        ' Counts every shape added under the watched parent. On the 100th addition a new group is
        ' created and the count is reset, so this repeats every 100 additions.
        mvarGeoSectCount += 1

        If mvarGeoSectCount = 100 Then
            DrawingGroupShapeChanged("")

            mvarGeoSectCount = 0
        End If

    End Sub

#End Region

#Region " Private Functions "

    Private Sub CreateNewDrawingGroupShape()

        mvarDrawGrpCount += 1

        If String.IsNullOrEmpty(mvarDrawingGroupName) Then
            mvarDrawingGroupName = String.Format("DrawingGroup{0}", mvarDrawGrpCount)
        End If

        Dim params As Aldenor.Office.SwVisioDrawingGroupShape.CreateParameters
        params = New Aldenor.Office.SwVisioDrawingGroupShape.CreateParameters(mvarWidth, mvarHeight, 0, 0, mvarDrawingGroupName)

        mvarDrawingGroupShape = Aldenor.Office.SwVisioDrawingGroupShape.CreateDrawingGroupShape(mvarParentShape, params)

    End Sub

#End Region

End Class
