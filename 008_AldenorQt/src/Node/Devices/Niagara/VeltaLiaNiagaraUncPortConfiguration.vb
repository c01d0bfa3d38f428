' Packs a UNC model, one option number and the fitted hardware into a single integer for each port
' choice. Code can recover each part with And: against a VeltaLiaNiagaraUncType value for the
' model, or against Modem and the card flags for the hardware. The base items are single bits, and
' the combined members are Or'd from them at compile time.
Imports Aldenor.Types
Namespace Node.Devices.Niagara
''' <summary>
''' Each value packs three fields. Bits 0 to 5 hold the model bit from VeltaLiaNiagaraUncType, bits 10
''' to 17 hold one option bit, and bits 18 and up hold hardware flags: Modem, then the card types.
''' Bits 6 to 9 are left free. Example: UNC600_Option5 = 16 Or 16384 Or 262144 Or 524288 = 802832.
''' </summary>
Public Enum VeltaLiaNiagaraUncPortConfiguration
    ''' <summary>
    ''' Unknown is 0, so masking it with any model, option or hardware bit gives 0.
    ''' </summary>
    <VeltaLiaEnumDescriptionAttribute("*")> Unknown
    '' Base items
    Option1 = 1 << 10
    ''' <summary>
    ''' Each OptionN is 1 &lt;&lt; (9 + N), so Option2 is 2048 and Option8 is 131072. Every combined
    ''' member sets exactly one of them.
    ''' </summary>
    Option2 = 1 << 11
    Option3 = 1 << 12
    Option4 = 1 << 13
    Option5 = 1 << 14
    Option6 = 1 << 15
    Option7 = 1 << 16
    Option8 = 1 << 17
    ''' <summary>
    ''' Modem is 262144, the bit just above Option8, so the option field and the hardware field
    ''' never overlap.
    ''' </summary>
    Modem = 1 << 18
    ' cards
    Cards_485x1 = 1 << 19
    ''' <summary>
    ''' Cards_485x1 is 524288, and the flags climb to Cards_Dual232 at 4194304. UNC610_Option6 and
    ''' UNC610_Option8 set two card flags at once.
    ''' </summary>
    Cards_485x2 = 1 << 20
    Cards_Dual485 = 1 << 21
    Cards_Dual232 = 1 << 22

    ' combined up from base items

    ' UNC-410
    <VeltaLiaEnumDescriptionAttribute("Option 1 (Default): No Modem")> UNC410_Option1 = VeltaLiaNiagaraUncType.UNC410 Or Option1
    ''' <summary>
    ''' 1 Or 2048 Or 262144 = 264193. And with Modem gives a nonzero result here, but 0 for
    ''' UNC410_Option1, which is 1025.
    ''' </summary>
    <VeltaLiaEnumDescriptionAttribute("Option 2: RS-232 and Modem")> UNC410_Option2 = VeltaLiaNiagaraUncType.UNC410 Or Option2 Or Modem
    <VeltaLiaEnumDescriptionAttribute("Option 3: RS-485 and Modem")> UNC410_Option3 = VeltaLiaNiagaraUncType.UNC410 Or Option3 Or Modem

    ''' UNC-510-1
    <VeltaLiaEnumDescriptionAttribute("Option 1: 2 x RS-232")> UNC510_1_Option1 = VeltaLiaNiagaraUncType.UNC510_1 Or Option1
    ''' <summary>
    ''' 2 Or 2048 = 2050. Neither UNC510_1 member sets Modem or a card flag, so the ports named in
    ''' the descriptions exist only in the text.
    ''' </summary>
    <VeltaLiaEnumDescriptionAttribute("Option 2: 1 x RS-232 and 1 x RS-485")> UNC510_1_Option2 = VeltaLiaNiagaraUncType.UNC510_1 Or Option2

    ''' UNC-510-2
    <VeltaLiaEnumDescriptionAttribute("Option 1 (Default): 2 x RS-232 and 2 x RS-485")> UNC510_2 = VeltaLiaNiagaraUncType.UNC510_2 Or Option1

    ''' UNC-520
    <VeltaLiaEnumDescriptionAttribute("Option 1 (Default): No Modem")> UNC520_Option1 = VeltaLiaNiagaraUncType.UNC520 Or Option1
    <VeltaLiaEnumDescriptionAttribute("Option 2: Modem")> UNC520_Option2 = VeltaLiaNiagaraUncType.UNC520 Or Option2 Or Modem

    ''' UNC-600
    <VeltaLiaEnumDescriptionAttribute("Option 1: No Options")> UNC600_Option1 = VeltaLiaNiagaraUncType.UNC600 Or Option1
    <VeltaLiaEnumDescriptionAttribute("Option 2: 1 x RS-485 (-MOD/-ASD/-MS)")> UNC600_Option2 = VeltaLiaNiagaraUncType.UNC600 Or Option2 Or Cards_485x1
    ''' <summary>
    ''' Two RS-485 ports get their own bit, Cards_485x2, because Or cannot set Cards_485x1 twice. 16
    ''' Or 4096 Or 1048576 = 1052688.
    ''' </summary>
    <VeltaLiaEnumDescriptionAttribute("Option 3: 2 x RS-485 (-MOD/-ASD/-MS)")> UNC600_Option3 = VeltaLiaNiagaraUncType.UNC600 Or Option3 Or Cards_485x2
    <VeltaLiaEnumDescriptionAttribute("Option 4: Modem")> UNC600_Option4 = VeltaLiaNiagaraUncType.UNC600 Or Option4 Or Modem
    <VeltaLiaEnumDescriptionAttribute("Option 5: Modem and 1 x RS-485 (-MOD/-ASD/-MS)")> UNC600_Option5 = VeltaLiaNiagaraUncType.UNC600 Or Option5 Or Modem Or Cards_485x1

    ''' UNC-610
    <VeltaLiaEnumDescriptionAttribute("Option 1: No Options")> UNC610_Option1 = VeltaLiaNiagaraUncType.UNC610 Or Option1
    <VeltaLiaEnumDescriptionAttribute("Option 2: Dual RS-485 (-MOD/-ASD/-MS)")> UNC610_Option2 = VeltaLiaNiagaraUncType.UNC610 Or Option2 Or Cards_Dual485
    <VeltaLiaEnumDescriptionAttribute("Option 3: Modem")> UNC610_Option3 = VeltaLiaNiagaraUncType.UNC610 Or Option3 Or Modem
    <VeltaLiaEnumDescriptionAttribute("Option 4: Dual RS-485 (-MOD/-ASD/-MS) and Modem")> UNC610_Option4 = VeltaLiaNiagaraUncType.UNC610 Or Option4 Or Cards_Dual485 Or Modem
    <VeltaLiaEnumDescriptionAttribute("Option 5: Dual RS-232 (-SER)")> UNC610_Option5 = VeltaLiaNiagaraUncType.UNC610 Or Option5 Or Cards_Dual232
    <VeltaLiaEnumDescriptionAttribute("Option 6: Dual RS-232 (-SER) and Dual RS-485 (-MOD/-ASD/-MS)")> UNC610_Option6 = VeltaLiaNiagaraUncType.UNC610 Or Option6 Or Cards_Dual232 Or Cards_Dual485
    <VeltaLiaEnumDescriptionAttribute("Option 7: Dual RS-232 (-SER) and Modem")> UNC610_Option7 = VeltaLiaNiagaraUncType.UNC610 Or Option7 Or Cards_Dual232 Or Modem
    ''' <summary>
    ''' This is the largest member: 32 Or 131072 Or 4194304 Or 2097152 Or 262144 = 6684704, well
    ''' inside the Integer range.
    ''' </summary>
    <VeltaLiaEnumDescriptionAttribute("Option 8: Dual RS-232, Dual RS-485 and Modem")> UNC610_Option8 = VeltaLiaNiagaraUncType.UNC610 Or Option8 Or Cards_Dual232 Or Cards_Dual485 Or Modem
End Enum
End Namespace
