' Names the formats that ASD block data can take, numbered from None at 0. Unknown, Mz and OsBox
' are extra names for None and Microzone.
Namespace Node.Devices.Asd.AsdBlocks
Public Enum VeltaLiaAsdBlockFormat
    None
    Gcm
    Microzone
    Pem
    Lcm
    Network
    Minimal
    VeoGroups
    GcmLogFile
    LcmLogFile
    AnyFormat
    Mz2ConfigFile
    PemConfigFile
    AsdBlkFormat_Blk
    AsdBlkFormat_Blk2
    AsdBlkFormat_Ptf
    AsdBlkFormat_Db3
    Unknown = None
    Mz = Microzone
    OsBox = Microzone
    MzPem
    McgPem
    Toc
    TocList
    GcmList
    GcmProps
    GcmSgc
    Original
    OldSchool
    Database
End Enum
End Namespace
