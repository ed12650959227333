''' <summary>
''' 信息点（infopoint 表一行）：井的位置与资料，nextJings 为下游井编号，以逗号分隔。
''' </summary>
Public Class ClassInfoPoint
    Property Sn As Integer
    ''' <summary>
    ''' Unlike nextJings, which starts as "", this and the other String properties start as Nothing,
    ''' so check them before calling string methods.
    ''' </summary>
    Property TerminalID As String
    Property Lng As Double
    Property Lat As Double
    ''' <summary>
    ''' With no initializer, an unset date holds the default Date value, never Nothing.
    ''' </summary>
    Property CreateDate As Date
    Property addr As String
    ''' <summary>
    ''' Decimal properties default to 0, so an unset value looks the same as a stored zero.
    ''' </summary>
    Property baoJingShen As Decimal
    Property chuanGanQiShen As Decimal
    Property collectDate As Date
    Property collectMan As String
    Property contactCompany As String
    Property contactMan As String
    ''' <summary>
    ''' 管网编号
    ''' </summary>
    Property guanWangNo As String
    ''' <summary>
    ''' 井编号
    ''' </summary>
    Property jingBianHao As String
    Property jingGaiXingHao As String
    Property jingKouDiMianGaoCheng As Decimal
    Property jingKouGuanDiGaoCheng As Decimal
    Property jingLeiBie As String
    Property jingShen As Decimal
    Property memoInfo As String
    Property phone As String
    Property alertPhone As String
    ''' <summary>
    ''' 下游井编号，以逗号分隔
    ''' </summary>
    Property nextJings As String = ""
    Property extInfo As String
End Class
