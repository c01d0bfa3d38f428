''' <summary>
''' Lets an object be flagged for recalculation and later asked whether that flag is set.
''' </summary>
Public Interface ISwFlexVisioRecalculate
    Sub MarkForRecalculation()
    Function IsMarkedForRecalculation() As Boolean
End Interface
