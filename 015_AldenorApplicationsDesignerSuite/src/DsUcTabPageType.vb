Public Enum DsUcTabPageType
  ''' <summary>
  ''' Unknown is 0 and so the value of an unset field.
  ''' </summary>
  Unknown
  IoPoints	' Used to edit point variables
  General	  ' Used to edit common variables
End Enum
