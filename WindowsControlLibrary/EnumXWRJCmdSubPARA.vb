''' <summary>
''' Byte sub-parameter codes. Every request code here is at most 45, and every 应答 or upload code is
''' 131 or higher, so bit 7 separates the two groups. 登陆请求 sits in the high group.
''' </summary>
Public Enum EnumXWRJCmdSubPARA As Byte
    设置呼叫限制 = 2
	配置报警器 = 3
	设置GPRS初始参数 = 8
	设置超速 = 14
	设置区域 = 15
	复位 = 16
	监听 = 23
	设置行车路线 = 28
	自检 = 29
	停车超时报警 = 33
    驾驶超时 = 34
    查询版本信息 = 39
    ' 0x2D 修改总里程
    修改总里程 = 45
    ' 下载命令的上传应答 0X8X
    设置呼叫限制应答 = 131
	配置报警器应答 = 132
	登陆请求 = 134
	设置GPRS初始参数应答 = 135
	设置超速应答 = 141
	设置区域应答 = 142
	复位应答 = 143
	监听应答 = 151
	设置行车路线应答 = 155
	自检应答 = 146
    停车超时报警应答 = 177
    驾驶超时应答 = 178
    查询版本信息应答 = 173
    ' 0xBD 修改总里程应答
    修改总里程应答 = 189
End Enum
