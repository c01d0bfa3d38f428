''' <summary>
''' Define which enum values should only be used in developer mode.
''' </summary>
<AttributeUsage(AttributeTargets.Field)> Public Class SwDeveloperModeAttribute
    Inherits Attribute

End Class
