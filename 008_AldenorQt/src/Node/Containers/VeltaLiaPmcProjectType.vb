' Project kinds numbered 0 to 4 in declared order, with Unknown as the default 0.
Namespace Node.Containers

    Public Enum VeltaLiaPmcProjectType
        Unknown
        Full
        LoadedUncs
        GcmsOnly
        LoadedEs
    End Enum

End Namespace
