Namespace Aldenor.Types

    ''' <summary>
    ''' A placement cursor over a grid. MoveNext steps along a row (or a column when Vertical); past
    ''' the maximum it wraps to the wrap position (the start when none is given) of the next row or
    ''' column. E.g. New SwCursor(64, 64, 1360, 1360, 96, 96, , 16, 0) fills rows from x 64, later
    ''' rows from x 16.
    ''' </summary>
    Public Class SwCursor

        Public Enum MoveDirections
            XLTR__YTTB = 0
            YTTB__XLTR = 1
            Horizontal = XLTR__YTTB
            Vertical = YTTB__XLTR
        End Enum

        Private mintX, mintY As Integer
        Private ReadOnly mintXStart, mintYStart, mintXMax, mintYMax, mintXStep, mintYStep, mintXWrap, mintYWrap As Integer
        Private ReadOnly mDirection As MoveDirections

        Public Sub New(ByVal intXStart As Integer, ByVal intYStart As Integer, ByVal intXMax As Integer, ByVal intYMax As Integer,
                       ByVal intXStep As Integer, ByVal intYStep As Integer,
                       Optional ByVal direction As MoveDirections = MoveDirections.XLTR__YTTB,
                       Optional ByVal intXWrap As Integer = -1, Optional ByVal intYWrap As Integer = -1)
            mintX = intXStart
            mintY = intYStart
            mintXStart = intXStart
            mintYStart = intYStart
            mintXMax = intXMax
            mintYMax = intYMax
            mintXStep = intXStep
            mintYStep = intYStep
            mDirection = direction
            mintXWrap = If(intXWrap < 0, intXStart, intXWrap)
            mintYWrap = If(intYWrap < 0, intYStart, intYWrap)
        End Sub

        Public ReadOnly Property XInt As Integer
            Get
                Return mintX
            End Get
        End Property

        Public ReadOnly Property YInt As Integer
            Get
                Return mintY
            End Get
        End Property

        Public Sub MoveNext()
            MoveNext(If(mDirection = MoveDirections.YTTB__XLTR, mintYStep, mintXStep))
        End Sub

        ''' <summary>
        ''' Steps intStep instead of the usual step along the row (column when Vertical), wrapping as MoveNext.
        ''' </summary>
        Public Sub MoveNext(ByVal intStep As Integer)
            If mDirection = MoveDirections.YTTB__XLTR Then
                mintY += intStep
                If mintY > mintYMax Then
                    mintY = mintYWrap
                    mintX += mintXStep
                End If
            Else
                mintX += intStep
                If mintX > mintXMax Then
                    mintX = mintXWrap
                    mintY += mintYStep
                End If
            End If
        End Sub

        ''' <summary>
        ''' Goes to the wrap position of the next row (column when Vertical). With boolAlways False a
        ''' cursor already at that position stays, so an empty row is not skipped.
        ''' </summary>
        Public Sub MoveNextRowOrColumn(ByVal boolAlways As Boolean)
            If mDirection = MoveDirections.YTTB__XLTR Then
                If boolAlways OrElse mintY <> mintYWrap Then
                    mintY = mintYWrap
                    mintX += mintXStep
                End If
            ElseIf boolAlways OrElse mintX <> mintXWrap Then
                mintX = mintXWrap
                mintY += mintYStep
            End If
        End Sub

        Public Sub Reset()
            mintX = mintXStart
            mintY = mintYStart
        End Sub

        Public Function Clone() As SwCursor
            Return DirectCast(MemberwiseClone(), SwCursor)
        End Function

    End Class

End Namespace
