''' <summary>
''' Provides simplified noly instance for calling SwEnum Functions
''' </summary>
''' <typeparam name="T"></typeparam>
Public Class SwEnum(Of T As {Structure, IConvertible})

#Region "Enumerated Type data retrieval and conversion"
    ''' <summary>
    ''' Converts an Enum definition to its associated value (from its name).
    ''' </summary>
    ''' <param name="strValue">The name of a value within the enumerated type to be returned.</param>
    ''' <param name="intDefault">The default value to be returned if the specified Enum name does not exist.</param>
    ''' <returns>If not defined in the enumerated type, returns the default value.</returns>
    ''' <remarks><para>No other checks are performed for NotSet values.  If the Enum value is not set or is
    ''' specified as an empty string, then the default value is returned without attempting to assign a value.</para></remarks>
    Public Shared Function Parse(ByVal strValue As String, ByVal intDefault As T) As T
        ' boolNotFound is not passed on, so a result equal to intDefault may be a real match or a
        ' miss.
        Return SwEnum.Parse(Of T)(strValue, intDefault)
    End Function

#End Region

#Region "Combo/ListBox utility functions"

    ''' <summary>
    ''' Generic method similar to the F# implementation.
    ''' </summary>
    ''' <param name="boolCondition">If boolCondition is true, then tTrue is returned, else tFalse.</param>
    ''' <param name="tTrue">The value of "tTrue" is returned if boolCondition is true.</param>
    ''' <param name="tFalse">The value of "tFalse" is returned if boolCondition is false.</param>
    ''' <returns>tTrue if "boolCondition" is true, else tFalse</returns>
    ''' <remarks>In F#, the implementation of the "if/else" statement is by way of a command if/then/else that returns
    ''' a value.  If the return value is an enumerated type, it would be convenient to have a function that works
    ''' similarly.   The name is taken from the equivalent in VBA and due to the inconvenient cammel case of the F# named function.</remarks>
    Public Shared Function IIf(boolCondition As Boolean, tTrue As T, tFalse As T) As T
        ' Both arguments are evaluated before the call.
        Return SwEnum.IIf(Of T)(boolCondition, tTrue, tFalse)
    End Function

#End Region

    ''' <summary>
    ''' This is the display-order fallback. A boxed enum converts through its underlying number, so
    ''' a member equal to 3 gives 3.0. Any failed conversion returns 0, which cannot be told apart
    ''' from a real 0.
    ''' </summary>
    Public Shared Function ValueAsDouble(objValue As Object) As Double
        Try
            Return CType(objValue, Double)
        Catch ex As Exception
            Return 0
        End Try
    End Function
End Class
