' Byte codes for a terminal work sheet's enabled flag, GPS state and power-off trigger; enabled is
' 0.
Namespace TerminalWorkSheet

    Public Enum EnumIsWorkSheetEnabled As Byte
        有效 = 0
        无效 = 1
    End Enum

    Public Enum EnumGpsWorkStateForWorkSheet As Byte
        常开 = 0
        常关 = 1
        GPS不开 = 2
        保留 = 3
    End Enum

    Public Enum EnumPowerOffForWorkSheet As Byte
        定时 = 0
        GPS定位成功 = 1
        GPRS登陆服务器成功 = 2
        保留 = 3
    End Enum


End Namespace
