Namespace Aldenor.Types

    ''' <summary>
    ''' Values are powers of two, so flags can be combined.
    ''' </summary>
    Public Enum SwMessageCollectionFlags
        None = 0
        AbortScript = 1
        DontLog = 2
    End Enum

    Public Enum SwMessageType
        Message = 1
        Warning = 2
        ''' <summary>
        ''' Brackets escape the keyword so it can be a member name.
        ''' </summary>
        [Error] = 3
    End Enum

End Namespace
