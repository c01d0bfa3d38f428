' Stand-in for the EML reader's IEndCriteriaStrategy: tells the reader where a message read from a stream ends.
Public Interface IEndCriteriaStrategy
    Function IsEndReached(ByVal data() As Char, ByVal size As Integer) As Boolean
End Interface
