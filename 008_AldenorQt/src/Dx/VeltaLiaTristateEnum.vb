' Three-state value of False, True or Default, where False is 0 and Default is 2.
Option Explicit On
Option Strict On
Option Compare Binary


Namespace Dx

#Region "Enums"


    Public Enum VeltaLiaTristateEnum
        [False]
        [True]
        [Default]
    End Enum

#End Region

End Namespace
