''' <summary>
''' Declares the fixed numeric codes for import-wizard choices: the kinds of code table, how a
''' change is applied, the groups of actions, and the individual actions. Every member has an
''' explicit value, so adding or reordering members leaves existing numbers unchanged.
''' </summary>
Public Enum ImportScriptCodeTableTypes
    ''' <summary>
    ''' No member here is 0, so a variable of this type that was never assigned holds a value with
    ''' no name.
    ''' </summary>
    TextToText = 1
    FieldEnumeration = 2
End Enum

''' <summary>
''' Here, and in the two enums below, 0 is reserved as None, which is also the value of an
''' unassigned variable.
''' </summary>
Public Enum ImportWizardApplyHowType
    None = 0
    ApplyToDirect = 1
    ApplyToCopy = 2
End Enum

Public Enum ImportWizardActionTypeGroup
    None = 0
    AddingBasicParts = 1
    AddingComplexParts = 2
    UpdatingParts = 3
    SystemTables = 4
    WireTagParts = 5
    AdditionalActions = 6
End Enum

''' <summary>
''' Add and update actions are numbered separately rather than in pairs, so an update's value cannot
''' be worked out from its add action (AddCompanies is 1 but UpdateCompanies is 5).
''' </summary>
Public Enum ImportWizardActionType
    None = 0
    AddCompanies = 1
    AddDiscountMultipliers = 2
    AddNewParts = 3
    AddNewPartsExtended = 4
    UpdateCompanies = 5
    UpdateDiscountMultipliers = 6
    UpdateExistingParts = 7
    UpdateExistingPartsExtended = 8
    LoadLookupTable = 9
    AddPartItemCodes = 10
    AddItemCodePoints = 11
    AddItemCodePointTypes = 12
    AddWireParts = 13
    AddWireTypes = 14
    UpdatePartItemCodes = 15
    UpdateItemCodePoints = 16
    UpdateItemCodePointTypes = 17
    UpdateWireParts = 18
    UpdateWireTypes = 19
    DeleteExistingParts = 20
    AddSensorDetail = 21
    AddActuatorDetail = 22
    AddValveBodyDetail = 23
    AddValveAssemblyDetail = 24
End Enum
