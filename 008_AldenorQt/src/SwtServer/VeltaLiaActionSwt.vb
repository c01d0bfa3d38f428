' Server actions numbered from Unknown (0) to SavePmCustomerAccount (18). Inserting a member
' shifts every later value.
Namespace SwtServer
Public Enum VeltaLiaActionSwt
    Unknown
    LoginUser
    GetUserList
    AddUser
    UpdateUser
    GetPmLicenseAccountEncrypted
    RegisterLicense
    GetPmLicenseAccounts
    CreatePmLicenseAccount
    UpdatePmLicenseAccount
    GiveBackLicense
    RefreshLicense
    SetStudioStartPath
    GetStudioStartPath
    GetPmCustomerAccounts
    GetPmCustomerAccount
    LogUnhandledException
    GetOffices
    SavePmCustomerAccount
End Enum
End Namespace
