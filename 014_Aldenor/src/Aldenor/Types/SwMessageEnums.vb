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
        ' Other names callers give the same three types
        Information = Message
        Info = Message
        SwmInformation = Message
        swInformation = Message
        InformationMessage = Message
        InfoType = Message
        Informational = Message
        ssInformationMessage = Message
        Comment = Message
        Success = Message
        SuccessMessage = Message
        OK = Message
        Action = Message
        Emphasized = Message
        eTrace = Message
        Debug = Message
        swmsgStatus = Message
        SwmWarning = Warning
        SwWarningMessage = Warning
        Warnings = Warning
        WarningType = Warning
        swmsgWarning = Warning
        Fatal = [Error]
        fatalError = [Error]
        Critical = [Error]
        Failure = [Error]
        ErrorType = [Error]
        ErrorMessage = [Error]
        Errors = [Error]
        Error1 = [Error]
        swError = [Error]
        mtError = [Error]
        SwmError = [Error]
        swmsgError = [Error]
        ssErrorMessage = [Error]
        Exception = [Error]
        StopProcessing = [Error]
        LoopTerminationError = [Error]
    End Enum

    ''' <summary>
    ''' Who a message is meant for; AddMessage takes it as the indent level, so Medium messages sit one
    ''' level in under the Restricted steps.
    ''' </summary>
    Public Enum SwAccessLevel
        Restricted = 0
        Medium = 1
    End Enum

End Namespace
