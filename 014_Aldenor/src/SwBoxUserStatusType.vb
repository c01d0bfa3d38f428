' Lists Box user statuses, each carrying a Description text; numbering starts at 1, so a zero
' default matches no member.
Imports System.ComponentModel

''' <summary>
''' The user's status.
''' </summary>
<TypeConverter(GetType(SwPropertyGrid.SwEnumDescriptionTypeConverter))>
Public Enum SwBoxUserStatusType
    <Description("Unknown")>
    Unknown = 1

    <Description("Active")>
    Active = 2

    <Description("Inactive")>
    Inactive = 3

    <Description("Cannot Delete Or Edit")>
    CannotDeleteOrEdit = 4

    <Description("Cannot Delete Edit Or Upload")>
    CannotDeleteEditOrUpload = 5
End Enum
