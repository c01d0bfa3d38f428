''' <summary>
''' Two XML file kinds numbered from 1, leaving zero unnamed.
''' </summary>
Public Enum XmlFileType
    Niagara = 1
    Wpu = 2
End Enum
