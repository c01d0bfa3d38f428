''' <summary>
''' Shares one OemEditionInfo whose ApplicationTitle labels the form's file dialogs.
''' </summary>
Module modMain
    Public gOemEdition As New OemEditionInfo
End Module
