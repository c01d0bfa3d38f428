' Defines the five status texts a task's Status field can hold and builds an array of them.
Namespace Node.Tasks
    Public Class VeltaLiaTaskStatus
        Public Const NotStarted As String = "Not Started"
        Public Const InProgress As String = "In Progress"
        Public Const OnHold As String = "On Hold"
        Public Const Complete As String = "Complete"
        Public Const WaitingOnSomeone As String = "Waiting On Someone"
        ''' <summary>
        ''' Builds a new five-element array on each call, with Waiting On Someone placed before
        ''' Complete, unlike the order of the constants.
        ''' </summary>
        Public Shared Function GetStatusStringArray() As String()
            Dim result(4) As String
            result(0) = NotStarted
            result(1) = InProgress
            result(2) = OnHold
            result(3) = WaitingOnSomeone
            result(4) = Complete
            Return result
        End Function
    End Class
End Namespace
