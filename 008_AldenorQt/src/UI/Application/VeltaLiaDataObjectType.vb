' Enumerates kinds of data object, numbered implicitly from zero in declaration order.
Namespace UI.Application
Public Enum VeltaLiaDataObjectType
    ''' <summary>
    ''' Unknown is 0. FileDropWithFolders, declared last, is 9.
    ''' </summary>
    Unknown
    FileDrop
    OutlookMsg
    OutlookAttachments
    TreeNode
    TreeNodeFromOtherStudio
    StencilMaster
    QtFileList
    QtEmailList
    FileDropWithFolders
    Text
    OutlookEmailAttachment
    SwChartCreateFile
    Links
    Devices
    MiscText
    NetworkDevices
    NetworkStandalones
    ''' <summary>
    ''' Points is the last member, at 18; appending after it leaves existing values unchanged.
    ''' </summary>
    Points
End Enum
End Namespace
