''' <summary>
''' Both flags live only in memory. They are neither read from nor written to the database, so
''' loaded objects start with both False.
''' </summary>
Public Class ProjectDbVsdSystem
    Inherits ProjectDbVsdSystemGeneratedBase

    ' Flag indicating that this object came from Database or Visio file
    Private mvarWasFound As Boolean
    Public Overridable Property WasFound() As Boolean
        Set(ByVal Value As Boolean)
            Me.mvarWasFound = Value
        End Set
        Get
            Return Me.mvarWasFound
        End Get
    End Property

    ' Flag indicating that this object was found as an implied SubSystem
    Private mvarWasFoundAsImplied As Boolean
    Public Overridable Property WasFoundAsImplied() As Boolean
        Set(ByVal Value As Boolean)
            Me.mvarWasFoundAsImplied = Value
        End Set
        Get
            Return Me.mvarWasFoundAsImplied
        End Get
    End Property

End Class
