' ASD block file kinds; the implicit members fill the gaps between explicit values: GcmText 1,
' MzBinary 4, PemText 5, PemBinary 6.
Namespace Node.Devices.Asd.AsdBlocks

    Public Enum VeltaLiaAsdBlockFileType
        Unknown
        GcmText
        GcmBlk = 8
        LcmText = 2
        LcmBlk = 9
        LncText = 7
        LncBlk = 10
        MzText = 3
        MzBinary
        PemText
        PemBinary
    MzBlk = 11
    PemBlk = 12
    End Enum
    
End Namespace
