''' <summary>
''' Declares an empty public class with no members and no behavior.
''' </summary>
Public Class XVeltaLiaAsdBlockList
End Class
