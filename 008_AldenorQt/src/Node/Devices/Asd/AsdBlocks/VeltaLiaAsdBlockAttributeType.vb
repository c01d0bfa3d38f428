Namespace Node.Devices.Asd.AsdBlocks

    ''' <summary>
    ''' The AttributeType text of a block attribute, as the block parser stores it.
    ''' </summary>
    Public Class VeltaLiaAsdBlockAttributeType
        Public Const Input As String = "I"
        Public Const Output As String = "O"
        Public Const Parameter As String = "P"
    End Class

End Namespace
