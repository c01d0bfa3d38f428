' Holds limits and formatting hints for a property value: a numeric range, a text length, a format
' string and a date range. The numeric range starts open, from Double.MinValue to Double.MaxValue.
Imports Aldenor.Types

Namespace Node.Base
    Public Class VeltaLiaNodePropertyFormatInfo
        Public MinimumValue As Double = Double.MinValue
        Public MaximumValue As Double = Double.MaxValue
        Public MaximumTextLength As Integer = 0
        Public TextFormatString As String = String.Empty
        Public MinimumDate As Date = SwDate.EmptyDate()
        Public MaximumDate As Date = SwDate.EmptyDate()

        ''' <summary>
        ''' Copies every field into a new instance; all fields are value types or strings, so the
        ''' copy shares no changeable state.
        ''' </summary>
        Public Function Clone() As VeltaLiaNodePropertyFormatInfo
            Clone = New VeltaLiaNodePropertyFormatInfo
            With Me
                Clone.MinimumValue = .MinimumValue
                Clone.MaximumValue = .MaximumValue
                Clone.MaximumTextLength = .MaximumTextLength
                Clone.TextFormatString = .TextFormatString
                Clone.MinimumDate = .MinimumDate
                Clone.MaximumDate = .MaximumDate
            End With
        End Function

        ''' <summary>
        ''' Integers widen to Double, so one pair of fields serves both setters; e.g.
        ''' SetIntegerRange(1, 10) stores 1.0 and 10.0.
        ''' </summary>
        Public Sub SetIntegerRange(ByVal intMinimumValue As Integer, ByVal intMaximumValue As Integer)
            MinimumValue = intMinimumValue
            MaximumValue = intMaximumValue
        End Sub

        Public Sub SetDoubleRange(ByVal dblMinimumValue As Double, ByVal dblMaximumValue As Double)
            MinimumValue = dblMinimumValue
            MaximumValue = dblMaximumValue
        End Sub
    End Class
End Namespace
