' Project kinds. Customer, Quote and SPR_SS_ESTIMATE are aliases, and the values 10 and 11 are set
' explicitly.
Option Explicit On 

Namespace Node.Projects
Public Enum VeltaLiaProjectType
    Unknown
    CustomerSite
    Job
    Estimate
    Library
    Customer = CustomerSite
    Quote = Estimate
    SPR_SS_ESTIMATE = Estimate
    ExpressOrderProposal = 10
    DesignerSuite = 11
End Enum
End Namespace
