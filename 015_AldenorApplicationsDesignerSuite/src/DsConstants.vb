''' <summary>
''' Holds DsIoTypes, the fixed numeric codes that label input and output point types; the codes skip
''' numbers, so code must not assume members are contiguous or iterate a range.
''' </summary>
Public Class DsConstants

#Region " From: FrgConstants.vb "
    Public Enum DsIoTypes
        'Do not change any of the values
        None = 0
        AI_Thermistor_10K_Curve3 = 1
        AI_Thermistor_10K_Curve3_w11KShunt = 2
        AI_Balco_1K_RTD = 3
        AI_Platinum_1K_RTD = 6
        AI_VDC_45to5 = 7
        AI_mA_0to20 = 9
        AI_mA_4to20 = 10
        AI_VDC_0to5 = 11
        AI_VDC_0to10 = 12
        AI_Thermistor_10K_Curve2 = 17
        DI_DigitalPointCard5 = 22
        AO_mA_0to20 = 42
        AO_mA_4to20 = 45
        AI_Resistive_1K = 48
        AI_Resistive_10K = 49
    End Enum
#End Region

End Class
