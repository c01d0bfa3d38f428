''' <summary>
''' Builds the application's globals on the base class, with settings file Settings.ini and version
''' 1.2.20.
''' </summary>
Public Class AppGlobals
    Inherits SwApplicationGlobals

    Public Sub New()
        MyBase.New(True, "Settings.ini")

        VersionNumber = "1.2.20"
    End Sub

End Class
