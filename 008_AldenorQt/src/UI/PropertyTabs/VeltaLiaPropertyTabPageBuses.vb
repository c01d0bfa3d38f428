' Declares a property tab page that adds nothing to its base page.
Namespace UI.PropertyTabs
    Public Class VeltaLiaPropertyTabPageBuses
        Inherits VeltaLiaPropertyTabPage

    End Class
End Namespace
