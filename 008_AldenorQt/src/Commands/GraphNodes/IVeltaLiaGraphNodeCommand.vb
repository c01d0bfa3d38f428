' Contract for an undoable graph node command: Execute acts on a given node, and Undo reverses it;
' both return a String.
Imports Aldenor.Qt.Node.Graph

Namespace Commands.GraphNodes

    Public Interface IVeltaLiaGraphNodeCommand

        Function Execute(ByVal qtn As VeltaLiaGraphNode) As String

        Function Undo() As String

    End Interface

End Namespace
