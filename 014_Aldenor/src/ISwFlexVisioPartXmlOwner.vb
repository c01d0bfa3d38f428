''' <summary>
''' Lets an object load its XML from a package part, save it back, and report whether loading has
''' happened.
''' </summary>
Public Interface ISwFlexVisioPartXmlOwner
    Sub LoadXmlFromPart()
    Sub SaveXmlToPart()
    Function IsXmlLoaded() As Boolean
End Interface
