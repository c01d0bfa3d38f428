''' <summary>
''' Defines the type of tab page control enablers
''' </summary>
Public Enum DsUcTabPageControlEnablerFunction

    ''' <summary>
    ''' Unknown is 0 and so the value of an unset field; And is bracketed because it is a Visual
    ''' Basic keyword.
    ''' </summary>
    Unknown

    ''' <summary>
    ''' An And enabler for controls. All associated enablers must agree before tab page control is enabled
    ''' </summary>
    [And]

    ''' <summary>
    '''  An Or enabler that uses the dFifth property of the enabler. If the dRowSpan value is > 0 then the enabler
    '''  is enabled and the associated control is enabled
    ''' </summary>
    OrRowSpan
End Enum
