''' <summary>
''' Four sub-command kinds with implicit values: 添加 is 0 and 无 is 3.
''' </summary>
Public Enum EnumXMLSubCommand
    添加
    修改
    删除
    无
End Enum
