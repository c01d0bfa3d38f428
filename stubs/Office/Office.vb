' Stand-in for the shared Office type library (Microsoft.Office.Core): only the constants the project's code compares with.
Namespace Microsoft.Office.Core
    Public Enum MsoShapeType
        msoPicture = 13
        msoTextBox = 17
    End Enum
End Namespace
