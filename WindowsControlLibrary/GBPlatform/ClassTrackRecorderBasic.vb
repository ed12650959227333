' Lists the track recorder command codes: values 1 to 9 and &H11 collect data, &H81 to &HC3 set
' data, and &HFA and &HFB report command errors.
Namespace GBPlatform
Public Class ClassTrackRecorderBasic

    Public Enum TrackRecordControlCmd
        采集驾驶员代码及驾驶证号 = 1
        采集记录仪的实时时钟 = 2
        采集最近360小时的行驶里程 = 3
        采集记录仪的车辆特征系数 = 4
        采集最近360小时的行驶速度 = 5
        采集车辆VIN车辆号码车牌分类等 = 6
        采集记录中的事故疑点数据 = 7
        采集最近二个日历天内的行驶里程 = 8
        采集最近二个日历天的行驶速度 = 9
        采集最近二个日历天的单一驾驶员连续驾驶超三小时的记录 = &H11
        设置驾驶员代码驾驶证号码 = &H81
        设置记录仪中车辆VIN号车牌号分类 = &H82
        设置记录仪时钟 = &HC2
        设置车辆特征系数 = &HC3
        上传命令出错 = &HFA
        下传参数命令出错 = &HFB
    End Enum

End Class
End Namespace
