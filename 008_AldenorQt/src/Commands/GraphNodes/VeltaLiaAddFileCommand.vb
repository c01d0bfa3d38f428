' Three command objects act on the files of a graph node. Each keeps its file names from the
' constructor and applies them to the VeltaLiaGraphNode given to Execute. Execute returns a
' string: empty after a rename, a not-found message when the named file is absent, or whatever
' AddFile or DeleteFile returned. Undo in every class returns an empty string and changes nothing.
Imports Aldenor.Qt.Node.Graph

Namespace Commands.GraphNodes
Public Class VeltaLiaAddFileCommand
    Implements IVeltaLiaGraphNodeCommand

    Private mvarFilePath As String

    Public Sub New(ByVal strFileToAdd As String)
        mvarFilePath = strFileToAdd
    End Sub

    Public Function Execute(ByVal qtn As VeltaLiaGraphNode) As String Implements IVeltaLiaGraphNodeCommand.Execute
        Dim sRet As String = String.Empty

        ' AddFile gets Nothing and False for its other two arguments, and its result is passed
        ' back unchanged.
        sRet = qtn.AddFile(mvarFilePath, Nothing, False)

        Return sRet

    End Function

    ''' <summary>
    ''' Returns an empty string without removing the file that Execute added.
    ''' </summary>
    Public Function Undo() As String Implements IVeltaLiaGraphNodeCommand.Undo
        Return String.Empty

    End Function

End Class

'Attachment Delete Function
Public Class VeltaLiaDeleteFileCommand
    Implements IVeltaLiaGraphNodeCommand

    Private mvarFileName As String

    Public Sub New(ByVal strFileName As String)
        mvarFileName = strFileName
    End Sub

    Public Function Execute(ByVal qtn As VeltaLiaGraphNode) As String Implements IVeltaLiaGraphNodeCommand.Execute
        Dim sRet As String = String.Empty

        Dim fl As Node.Files.VeltaLiaFileList = qtn.GetFileList(False, "", "")

        ' A missing name leaves fn as Nothing, which becomes the "Unable to find" message instead
        ' of an exception.
        Dim fn As Node.Files.VeltaLiaFileNode = fl.FindByFileName(mvarFileName, False)
        If Not fn Is Nothing Then

            ' Any string DeleteFile returns becomes the command's result.
            sRet = qtn.FileManager.DeleteFile(fn, True)

            If sRet <> String.Empty Then
                Return sRet
            End If

        Else
            sRet = "Unable to find the file " + mvarFileName
        End If

        Return sRet

    End Function

    Public Function Undo() As String Implements IVeltaLiaGraphNodeCommand.Undo
        Return String.Empty
    End Function
End Class

Public Class VeltaLiaRenameFileCommand
    Implements IVeltaLiaGraphNodeCommand

    Private mvarFileName As String
    Private mvarNewFileName As String

    Public Sub New(ByVal strFileName As String, ByVal strNewFileName As String)
        mvarFileName = strFileName
        mvarNewFileName = strNewFileName
    End Sub

    Public Function Execute(ByVal qtn As VeltaLiaGraphNode) As String Implements IVeltaLiaGraphNodeCommand.Execute
        Dim sRet As String = String.Empty

        Dim fl As Node.Files.VeltaLiaFileList = qtn.GetFileList(False, "", "")

        Dim fn As Node.Files.VeltaLiaFileNode = fl.FindByFileName(mvarFileName, False)
        If Not fn Is Nothing Then

            ' The rename sets Name.Value on the existing node in place, and sRet stays empty on
            ' this path.
            fn.Name.Value = mvarNewFileName

        Else
            sRet = "Unable to find the file " + mvarFileName
        End If

        Return sRet

    End Function

    Public Function Undo() As String Implements IVeltaLiaGraphNodeCommand.Undo
        Return String.Empty
    End Function
End Class

End Namespace
