''' <summary>
''' Runtime control contract: ID, width, an enabling checkbox, and write-only enabler and enabled
''' state.
''' </summary>
Public Interface IDsUcControl

    Property ID As String
    WriteOnly Property EnablerID As String
    Property EnablerCheckBox As DsUcCheckbox
    WriteOnly Property IsEnabled() As Boolean
    Property MyWidth() As Integer

End Interface
