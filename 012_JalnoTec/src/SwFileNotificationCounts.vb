''' <summary>
''' Holds three settable integer subscription counts, each starting at zero.
''' </summary>
Public Class SwFileNotificationCounts
    Public Property NumberOfUsersWithSubscriptions As Integer = 0
    Public Property NumberOfFileSubscriptions As Integer = 0
    Public Property NumberOfFolderSubscriptions As Integer = 0
End Class
