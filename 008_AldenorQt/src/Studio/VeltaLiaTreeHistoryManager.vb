' Keeps an ordered list of visited nodes with an index for the current one, -1 when the list is
' empty. AddNode drops the entries ahead of the index before appending. Back and Forward move the
' index and select the node through the tab manager. While MoveTo is selecting a node, the flag
' makes AddNode ignore the visit that selection reports. Every change raises HistoryChanged so the
' buttons can refresh their enabled state.
Imports Aldenor.Qt.Node.Base

''' <summary>The nodes visited in the studio's trees, for its Back and Forward buttons.</summary>
Public Class VeltaLiaTreeHistoryManager
    Private ReadOnly mvarNodes As New List(Of VeltaLiaNode)
    Private mvarIndex As Integer = -1
    Private mvarNavigating As Boolean

    Public Event HistoryChanged As EventHandler

    Public ReadOnly Property BackButtonEnabled As Boolean
        Get
            Return mvarIndex > 0
        End Get
    End Property

    Public ReadOnly Property ForwardButtonEnabled As Boolean
        Get
            Return mvarIndex < mvarNodes.Count - 1
        End Get
    End Property

    ''' <summary>A new visit drops the forward part of the history.</summary>
    Public Sub AddNode(qtNode As VeltaLiaNode)
        If mvarNavigating OrElse qtNode Is Nothing Then Exit Sub
        ' A repeat of the current node is not added twice.
        If mvarIndex >= 0 AndAlso mvarNodes(mvarIndex) Is qtNode Then Exit Sub
        ' Example: A,B,C with the index at 0 after two Backs; adding D removes B and C, leaving
        ' A,D with the index at 1.
        If mvarIndex < mvarNodes.Count - 1 Then mvarNodes.RemoveRange(mvarIndex + 1, mvarNodes.Count - mvarIndex - 1)
        mvarNodes.Add(qtNode)
        mvarIndex = mvarNodes.Count - 1
        RaiseEvent HistoryChanged(Me, EventArgs.Empty)
    End Sub

    Public Sub GoBack()
        If BackButtonEnabled Then MoveTo(mvarIndex - 1)
    End Sub

    Public Sub GoForward()
        If ForwardButtonEnabled Then MoveTo(mvarIndex + 1)
    End Sub

    Private Sub MoveTo(intIndex As Integer)
        mvarIndex = intIndex
        mvarNavigating = True
        Try
            VeltaLiaGlobals.Current.IStudioForm.TabManager.SetCurrentNode(mvarNodes(intIndex))
        Finally
            ' The flag is reset even if selecting the node throws; HistoryChanged is then not
            ' raised.
            mvarNavigating = False
        End Try
        RaiseEvent HistoryChanged(Me, EventArgs.Empty)
    End Sub

    Public Sub Clear()
        mvarNodes.Clear()
        mvarIndex = -1
        RaiseEvent HistoryChanged(Me, EventArgs.Empty)
    End Sub
End Class
