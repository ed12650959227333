' Byte codes for project tracking: project status, search fields, delay causes, user roles,
' weather warning levels and types, and a user-or-role switch. Several come in pairs, one with
' Chinese member names and one with English, so Enum.GetName gives either text for the same value.
Namespace ZenriRen

    Public Enum EnumZenriRenProjectStatus As Byte
        最新项目 = 0
        询价中 = 1
        在建项目 = 2
        已完成 = 3
    End Enum

    Public Enum EnumZenriRenTransitCategorySearchType As Byte
        物料名称 = 0
        批次号 = 1
        序列号 = 2
        发货方 = 3
        卸货时间 = 4
        物料类型 = 5
    End Enum

    ''' <summary>
    ''' Members 0 to 5 have Chinese names and 6 to 11 English ones; GetName returns each name as
    ''' written.
    ''' </summary>
    Public Enum EnumZenriRenSearchType As Byte
        项目名称 = 0
        线路名称 = 1
        单号 = 2
        到达地点 = 3
        车牌号 = 4
        终端号 = 5
        sim卡号 = 6
        vno = 7
        siteName = 8
        goodsName = 9
        driverName = 10
        dsDocNumber = 11
    End Enum

    ''' <summary>
    ''' Causes sit in contiguous blocks: 总装厂 0–5, 叶片厂 6–11, 现场 12–19, 在途 20–25, then 其他因素 26.
    ''' Inserting a member shifts every later value.
    ''' </summary>
    Public Enum EnumZenriRenOnlineFault As Byte

        总装厂压车_机组库存因素 = 0
        总装厂压车_机组质量因素 = 1
        总装厂压车_车辆因素 = 2
        总装厂压车_人为因素 = 3
        总装厂压车_政府政策因素 = 4
        总装厂压车_天气因素 = 5

        叶片厂压车_叶片库存因素 = 6
        叶片厂压车_叶片质量因素 = 7
        叶片厂压车_车辆因素 = 8
        叶片厂压车_人为因素 = 9
        叶片厂压车_政府政策因素 = 10
        叶片厂压车_天气因素 = 11

        现场压车_道路因素 = 12
        现场压车_车辆因素 = 13
        现场压车_机组因素 = 14
        现场压车_人为因素 = 15
        现场压车_业主因素 = 16
        现场压车_吊装方因素 = 17
        现场压车_政府政策因素 = 18
        现场压车_天气因素 = 19

        在途_道路因素 = 20
        在途_车辆因素 = 21
        在途_机组因素 = 22
        在途_人为因素 = 23
        在途_政府政策因素 = 24
        在途_天气因素 = 25

        其他因素 = 26

    End Enum

    Public Enum EnumZenrirenAutoUnloadNameType As Byte
        项目
        片区
        全部 = 99
    End Enum


    ''' <summary>
    ''' Members without a value count up from 0, so 司机 is 0 and 总经理 is 8; 所有角色 is 99.
    ''' </summary>
    Public Enum EnumZenriRenUserRole As Byte
        司机
        物流服务商
        项目经理
        运输合同执行经理
        运输安全主管
        部长
        分管副总
        中心安全管理
        总经理
        所有角色 = 99
    End Enum

    ''' <summary>
    ''' Each member has the same value as its counterpart in EnumZenriRenUserRole only while both
    ''' lists keep the same order, so change them together.
    ''' </summary>
    Public Enum EnumZenriRenUserRoleEn As Byte
        driver
        carrier
        projectManager
        dispather
        safetyManager
        minister
        DeputyGeneralManager
        centerManager
        GeneralManager
        所有角色 = 99
    End Enum

    Public Enum EnumWeatherYuJingLevel As Byte
        红色 = 1
        橙色 = 2
        黄色 = 3
        蓝色 = 4
        无预警信号 = 0
        所有预警 = 99
    End Enum

    ''' <summary>
    ''' Values are set explicitly, so this list matches EnumWeatherYuJingLevel by value, even though
    ''' both list 无预警信号 0 after 4.
    ''' </summary>
    Public Enum EnumWeatherYuJingLevelEn As Byte
        red = 1
        orange = 2
        yellow = 3
        blue = 4
        无预警信号 = 0
        所有预警 = 99
    End Enum

    Public Enum EnumWeatherYuJingType As Byte

        台风 = 0
        暴雨 = 1
        暴雪 = 2
        寒潮 = 3
        大风 = 4
        高温 = 5
        霜冻 = 6
        大雾 = 7
        路面结冰 = 8
        沙尘暴 = 9
        雷电 = 10
        冰雹 = 11
        霾 = 12
        森林火灾 = 13
        雷电大风 = 14

    End Enum

    ''' <summary>
    ''' Matches EnumWeatherYuJingType value for value, 0 to 14.
    ''' </summary>
    Public Enum EnumWeatherYuJingTypeEn As Byte

        Tythoon = 0
        TorrentialRain = 1
        Blizzard = 2
        ColdSnap = 3
        GaleWind = 4
        HighTemperature = 5
        Frost = 6
        Fog = 7
        IceRoad = 8
        Sandstorm = 9
        Thunderbolt = 10
        Hail = 11
        Haze = 12
        ForestFireHazard = 13
        ThunderstormGale = 14

    End Enum

    Public Enum EnumsIsUserRole As Byte
        user
        role
    End Enum

End Namespace
