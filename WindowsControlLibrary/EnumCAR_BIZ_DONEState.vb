''' <summary>
''' EnumCAR_BIZ_DONE_State
''' </summary>
Public Enum EnumCAR_BIZ_DONEState As Byte
    ''' <summary>
    ''' 7
    ''' </summary>
    审批不同意 = 7
    ''' <summary>
    ''' 3
    ''' </summary>
    审批通过 = 3
End Enum
