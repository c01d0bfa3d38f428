''' <summary>
''' Declares a single read-write Boolean property, IsDirty, for implementing forms.
''' </summary>
Public Interface IStationTreeForm
    Property IsDirty() As Boolean
End Interface
