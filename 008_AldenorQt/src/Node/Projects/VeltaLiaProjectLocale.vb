' Where a project is kept. The aliases reuse LocalOnly, ServerOnly and LocalAndServer, so Remote
' continues at 4.
Option Explicit On 

Namespace Node.Projects
Public Enum VeltaLiaProjectLocale
    Unknown
    LocalOnly
    ServerOnly
    LocalAndServer
    Local = LocalOnly
    Server = LocalAndServer
    Network = LocalAndServer
    syncLocalOnly = LocalOnly
    syncDownloadOnly = ServerOnly
    syncLocalAndNetwork = LocalAndServer
    Remote
    Database
    LocalProjects
    ServerProjects
End Enum
End Namespace
