' Numeric codes used with the map: map source, object kind, zone, colour, point icon and road
' type.
Namespace Mapx

    Public Enum EnumIsGoogleMap As Byte

        notGoogleSate = 0
        isGoogleSate = 1
        isBaiduSate = 2
        other = 3

    End Enum

    Public Enum EnumMapxObjectType
        Point = 0
        Line = 1
        Region = 2
        ''' <summary>
        ''' Point, Line and Region are plain codes, not bit flags. Point is 0, so it cannot be
        ''' tested with And, and all (3) also equals Line Or Region.
        ''' </summary>
        all = 3
    End Enum

    ''' <summary>
    ''' No As Byte. Zone codes other than 普通 run from 400 to 412, apart from the line types at 201
    ''' to 205.
    ''' </summary>
    Public Enum EnumMapxZoneType
        普通 = 0
        默认 = 400
        项目机位 = 401
        项目中转库 = 402
        战略中转库 = 403
        仓库 = 404
        装货地 = 405
        卸货地 = 406
        进场区域 = 407
        厂区 = 408
        机位 = 409
        港口 = 410
        出库在途 = 411
        库内中转 = 412
    End Enum

    ''' <summary>
    ''' Values are plain Integers; 黑 is the octal literal &amp;O0, which is 0.
    ''' </summary>
    Public Enum EnumMapxColors

        橙 = 13005853
        深蓝 = 19102
        青色 = 1552030
        天蓝 = 8110079
        绿 = 2133504
        黑 = &O0
        紫 = &H3D007C
        红 = &HB50000
        粉色 = &HCB00B6
        黄 = 14144512
    End Enum

    ''' <summary>
    ''' Icons run from 0 to 28 with no gaps, so a loop over that range meets each member.
    ''' </summary>
    Public Enum EnumMapxPointType

        黑色图钉 = 0
        蓝色图钉 = 1
        棕色图钉 = 2
        青色图钉 = 3
        绿色图钉 = 4
        粉红色图钉 = 5
        紫色图钉 = 6
        红色图钉 = 7
        酒吧 = 8
        购物 = 9
        垂钓 = 10
        高尔夫 = 11
        骑马 = 12
        休息住宿 = 13
        餐馆 = 14
        运动 = 15
        游泳 = 16
        树 = 17
        箭头 = 18
        大绿水滴 = 19
        开始 = 20
        暂停大黄 = 21
        红色停止 = 22
        绿旗帜 = 23
        绿点 = 24
        红旗帜 = 25
        绿水滴 = 26
        红水滴 = 27
        用户 = 28


    End Enum

    Public Enum EnumMapxLineType

        高速路 = 201
        省道 = 202
        县道 = 203
        乡道 = 204
        村道 = 205

    End Enum

End Namespace
