' Reads a binary signal file from the signal system manager's monitor folder and splits it into
' fixed 336-byte blocks, keeping every block whose type is not Unused. It also holds a source and
' a destination screen width, and derives heights and scale factors from them so the blocks can be
' mapped between the two. After construction, callers should check IsValid before using Blocks,
' then query them with UnknownBlocks, ErrorBlocks or FindBlock.
Imports Aldenor
Imports Aldenor.IO
Imports Aldenor.Windows.Forms


Namespace Node.Devices.Signal
    Public Class VeltaLiaSignalSsfFile

        Public Property SignalSystemManager() As VeltaLiaSignalSystemManager
            Get
                Return mvarSignalSystemManager
            End Get
            Set(ByVal value As VeltaLiaSignalSystemManager)
                mvarSignalSystemManager = value
            End Set
        End Property
        Private mvarSignalSystemManager As VeltaLiaSignalSystemManager

        Public Blocks As New List(Of Aldenor.Qt.Node.Devices.Signal.VeltaLiaSignalSsfBlock)

        ''' <summary>
        ''' Set True only once every block has been parsed, so a failed load leaves it False with
        ''' Blocks empty.
        ''' </summary>
        Public IsValid As Boolean = False
        Public ErrorMessage As String = String.Empty
        Public FileNameFullPath As String = String.Empty

        Public Property SourceScreenWidth() As Integer
            Get
                Return mvarSourceScreenWidth
            End Get
            Set(ByVal value As Integer)
                mvarSourceScreenWidth = value
            End Set
        End Property
        Private mvarSourceScreenWidth As Integer

        Public Function SourceScreenHeight() As Integer
            ' Height is always three quarters of the width, so 800 gives 600.
            Return CInt(mvarSourceScreenWidth * 0.75)
        End Function

        Public Function SourceScaleFactor() As Double
            ' Width relative to 1200, so 800 gives about 0.667.
            Return mvarSourceScreenWidth / 1200
        End Function

        Public Property DestScreenWidth() As Integer
            Get
                Return mvarDestScreenWidth
            End Get
            Set(ByVal value As Integer)
                mvarDestScreenWidth = value
            End Set
        End Property
        Private mvarDestScreenWidth As Integer

        Public Function DestScreenHeight() As Integer
            Return CInt(mvarDestScreenWidth * 0.75)
        End Function

        Public Function DestScaleFactor() As Double
            Return mvarDestScreenWidth / 1200
        End Function

        Public Function DestToSourceFactor() As Double
            ' Both widths are Integers but / yields a Double, so 1600 over 800 gives 2.0. A source
            ' width of zero gives Infinity rather than an exception.
            Return DestScreenWidth / SourceScreenWidth
        End Function

        Public Sub New(ByVal strSsfFileName As String, ByVal sigManager As VeltaLiaSignalSystemManager, ByVal intDestScreenWidth As Integer)

            SignalSystemManager = sigManager
            SourceScreenWidth = sigManager.SourceScreenWidth

            DestScreenWidth = intDestScreenWidth

            ' Only the file name part of the argument is kept, so any folder it names is replaced
            ' by the monitor folder.
            FileNameFullPath = sigManager.MonitorFolderWithTrailingSlash() & SwFile.FileSpecFileName(strSsfFileName)

            Dim bytIn() As Byte
            Dim strError As String = String.Empty
            bytIn = SwFile.BinaryFileLoad(FileNameFullPath, strError)
            If strError <> String.Empty Then
                ErrorMessage = strError
                Exit Sub
            End If

            ' Integer division drops a partial trailing block, so a 1000-byte file gives 2 blocks.
            ' The count comes from the size on disk, not from the length of bytIn.
            Dim intBlockCount As Integer = CInt(SwFile.FileSize(FileNameFullPath)) \ 336
            For i As Integer = 0 To intBlockCount - 1

                ' The block receives this file while IsValid is still False.
                Dim sb As New VeltaLiaSignalSsfBlock(bytIn, i, Me)

                If sb.BlockType <> VeltaLiaSignalSsfBlock.SsfBlockType.Unused Then
                    Blocks.Add(sb)
                End If

            Next

            IsValid = True

        End Sub

        Public Function UnknownBlocks() As List(Of VeltaLiaSignalSsfBlock)
            Dim blockList As New List(Of VeltaLiaSignalSsfBlock)
            For Each block As VeltaLiaSignalSsfBlock In Me.Blocks
                If Not block.BlockIsKnown Then blockList.Add(block)
            Next
            Return blockList
        End Function

        Public Function ErrorBlocks() As List(Of VeltaLiaSignalSsfBlock)
            Dim blockList As New List(Of VeltaLiaSignalSsfBlock)
            For Each block As VeltaLiaSignalSsfBlock In Me.Blocks
                ' Unknown blocks count as errors too, so this list includes everything
                ' UnknownBlocks returns.
                If block.BlockIsKnown AndAlso block.ErrorMessage = String.Empty Then
                Else
                    blockList.Add(block)
                End If
            Next
            Return blockList
        End Function

        ''' <summary>
        ''' Linear search that returns the first block with a matching number, or Nothing if no
        ''' block matches.
        ''' </summary>
        Public Function FindBlock(ByVal intBlockNumber As Integer) As VeltaLiaSignalSsfBlock
            For Each _block As VeltaLiaSignalSsfBlock In Blocks
                If _block.BlockNumber = intBlockNumber Then
                    Return _block
                End If
            Next
            Return Nothing
        End Function

    End Class
End Namespace
