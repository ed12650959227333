' Holds one day's weather warning signals, filters them against a per-colour subscription
' configuration, and formats the result as short Chinese summary lines. A day object keeps one
' warning record per hazard. Its constructor tags each record with a hazard type by parsing the
' property name as an EnumWeatherYuJingTypeEn member and casting it to EnumWeatherYuJingType, so
' the two enums must share underlying values. The configuration holds one switch object per colour
' level. GetYujingDayByYujingLevelConf and GetAlertString walk it by reflection and keep only
' records whose current level equals that switch object's colour.
Option Strict On
Imports System.Runtime.Serialization

Namespace ZenriRen
    ''' <summary>
    ''' One day of warnings: each ClassZenriRenWeatherYuJingBasic property is one hazard, and a
    ''' record counts as active when its level is not 无预警信号.
    ''' </summary>
    Public Class ClassZenrirenWeatherYuJingDay
        Public Sub New()
            ' Runs before any caller can touch the records, so yuJingType is already set when
            ' GetYujingDayByYujingLevelConf later maps records back to properties by type name.
            initYuJingType()
        End Sub
        ''' <summary>
        ''' Must hold text that CDate can parse whenever a warning is active, because ToString and
        ''' GetAlertString take the day of month from it.
        ''' </summary>
        Public Property times As String = "" '日期
        ''' <summary>
        ''' Property names matter: configuration switch names are matched against them
        ''' case-insensitively, and Enum.Parse matches them case-sensitively against
        ''' EnumWeatherYuJingTypeEn.
        ''' </summary>
        Public Property Tythoon As New ClassZenriRenWeatherYuJingBasic '台风预警信号
        Public Property TorrentialRain As New ClassZenriRenWeatherYuJingBasic '暴雨预警信号
        Public Property Blizzard As New ClassZenriRenWeatherYuJingBasic '暴雪预警信号
        Public Property ColdSnap As New ClassZenriRenWeatherYuJingBasic '寒潮预警信号
        Public Property GaleWind As New ClassZenriRenWeatherYuJingBasic '大风预警信号
        Public Property Sandstorm As New ClassZenriRenWeatherYuJingBasic '沙尘暴预警信号
        Public Property HighTemperature As New ClassZenriRenWeatherYuJingBasic '高温预警信号
        Public Property Thunderbolt As New ClassZenriRenWeatherYuJingBasic '雷电预警信号
        Public Property Hail As New ClassZenriRenWeatherYuJingBasic  '冰雹预警信号
        Public Property Frost As New ClassZenriRenWeatherYuJingBasic  '霜冻预警信号
        Public Property Fog As New ClassZenriRenWeatherYuJingBasic  '大雾预警信号
        Public Property Haze As New ClassZenriRenWeatherYuJingBasic '霾预警信号
        Public Property IceRoad As New ClassZenriRenWeatherYuJingBasic  '道路结冰预警信号
        Public Property ForestFireHazard As New ClassZenriRenWeatherYuJingBasic  '森林火险预警信号
        Public Property ThunderstormGale As New ClassZenriRenWeatherYuJingBasic  '雷电大风预警信号
        ''' <summary>
        ''' Concatenates the active warnings in the fixed order written below, with no separator
        ''' between them. Example: if times is the 5th and only Fog is active from 08:00 to 20:00 at
        ''' level 蓝色 with no plan, the result is "05日08:00～20:00大雾蓝色预警" plus CRLF.
        ''' </summary>
        Public Overrides Function ToString() As String
            With Me
                Dim s As New System.Text.StringBuilder
                If .Tythoon.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.Tythoon.ToStr(EnumWeatherYuJingType.台风))
                If .TorrentialRain.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.TorrentialRain.ToStr(EnumWeatherYuJingType.暴雨))
                If .Blizzard.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.Blizzard.ToStr(EnumWeatherYuJingType.暴雪))
                If .ColdSnap.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.ColdSnap.ToStr(EnumWeatherYuJingType.寒潮))
                If .HighTemperature.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.HighTemperature.ToStr(EnumWeatherYuJingType.高温))
                If .Frost.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.Frost.ToStr(EnumWeatherYuJingType.霜冻))
                If .Fog.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.Fog.ToStr(EnumWeatherYuJingType.大雾))
                If .IceRoad.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.IceRoad.ToStr(EnumWeatherYuJingType.路面结冰))
                If .Sandstorm.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.Sandstorm.ToStr(EnumWeatherYuJingType.沙尘暴))
                If .Thunderbolt.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.Thunderbolt.ToStr(EnumWeatherYuJingType.雷电))
                If .Hail.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.Hail.ToStr(EnumWeatherYuJingType.冰雹))
                If .GaleWind.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.GaleWind.ToStr(EnumWeatherYuJingType.大风))
                If .Haze.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.Haze.ToStr(EnumWeatherYuJingType.霾))
                If .ForestFireHazard.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.ForestFireHazard.ToStr(EnumWeatherYuJingType.森林火灾))
                If .ThunderstormGale.level <> EnumWeatherYuJingLevel.无预警信号 Then s.Append(.ThunderstormGale.ToStr(EnumWeatherYuJingType.雷电大风))
                ' Adds the day prefix only after something was appended, so an all-quiet day never
                ' calls CDate on times and returns an empty string.
                If s.Length > 0 Then s.Insert(0, String.Format("{0}日", CDate(.times).ToString("dd")))
                Dim ss As String = s.ToString()
                ' ToStr already drops a trailing full-width comma; this removes an ASCII comma,
                ' which can only be there if the last plan text ends with one.
                If ss.EndsWith(",") Then
                    ss = Microsoft.VisualBasic.Left(ss, ss.Length - 1)
                End If
                If ss.Length > 0 Then
                    Return ss & vbCrLf
                Else
                    Return ""
                End If
            End With
        End Function

        ''' <summary>
        ''' Sets each record's hazard type from the name of the property that holds it. Reflection
        ''' sees the records the property initialisers already created.
        ''' </summary>
        Public Sub initYuJingType()
            Try
                Dim properties() As System.Reflection.PropertyInfo = Me.GetType().GetProperties()
                For i As Integer = 0 To properties.Length - 1
                    Dim p As System.Reflection.PropertyInfo = properties(i)
                    If p.PropertyType Is GetType(ClassZenriRenWeatherYuJingBasic) Then
                        Dim weatherYujingBasic As ClassZenriRenWeatherYuJingBasic = CType(p.GetValue(Me, Nothing), ClassZenriRenWeatherYuJingBasic)
                        ' Parsing uses the English enum, but the value is stored as the Chinese
                        ' enum through a cast of the shared underlying number.
                        weatherYujingBasic.yuJingType = CType([Enum].Parse(GetType(EnumWeatherYuJingTypeEn), p.Name), EnumWeatherYuJingType)
                    End If
                Next
            Catch ex As Exception
                ' A property name that is missing from EnumWeatherYuJingTypeEn makes Parse throw.
                ' The error is logged as critical, and the records not yet visited keep their
                ' default type.
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "initYuJingType," & ex.StackTrace)
            End Try
        End Sub

        '获取所有预警信号
        Public Function GetAlertBasics() As List(Of ClassZenriRenWeatherYuJingBasic)
            ' Returns the active records in the order reflection lists the properties, not the
            ' order ToString uses. The list holds the day's own objects.
            Dim Basics As New List(Of ClassZenriRenWeatherYuJingBasic)
            Dim properties() As System.Reflection.PropertyInfo = Me.GetType().GetProperties()
            For i = 0 To properties.Length - 1
                Dim p As System.Reflection.PropertyInfo = properties(i)
                If p.PropertyType Is GetType(ClassZenriRenWeatherYuJingBasic) Then
                    Dim weatherYujingBasic As ClassZenriRenWeatherYuJingBasic = CType(p.GetValue(Me, Nothing), ClassZenriRenWeatherYuJingBasic)
                    If weatherYujingBasic.level <> EnumWeatherYuJingLevel.无预警信号 Then
                        Basics.Add(weatherYujingBasic)
                    End If
                End If
            Next
            Return Basics
        End Function
        '获取指定预警信号
        Public Function GetAlertBasics(yuJingName As String, yuJingLevel As EnumWeatherYuJingLevel, yuAn As String) As ClassZenriRenWeatherYuJingBasic
            ' Finds the record whose property name matches yuJingName in any case. It is returned
            ' only if its current level equals yuJingLevel.
            Dim properties() As System.Reflection.PropertyInfo = Me.GetType().GetProperties()
            For i = 0 To properties.Length - 1
                Dim p As System.Reflection.PropertyInfo = properties(i)
                If p.PropertyType Is GetType(ClassZenriRenWeatherYuJingBasic) AndAlso p.Name.ToLower = yuJingName.ToLower Then
                    Dim weatherYujingBasic As ClassZenriRenWeatherYuJingBasic = CType(p.GetValue(Me, Nothing), ClassZenriRenWeatherYuJingBasic)
                    If weatherYujingBasic.level = yuJingLevel Then
                        ' Writes the plan text straight into this day's record, so the change is
                        ' visible through the property itself as well.
                        weatherYujingBasic.yuAn = yuAn
                        Return weatherYujingBasic
                    End If
                End If
            Next
            ' Nothing means either no property has that name or the record is at a different
            ' level.
            Return Nothing
        End Function
        '获取预案描述
        Private Function GetYuAn(yujingTypeConf As ClassZenriRenWeatherYujingTypeConf, propertyName As String) As String
            ' Looks up the plan text for a switch by naming convention: for switch "Fog" it
            ' returns the String property named "fogtxt" in any case, or "" if there is none.
            Dim properties() As System.Reflection.PropertyInfo = yujingTypeConf.GetType().GetProperties()
            For i = 0 To properties.Length - 1
                Dim p As System.Reflection.PropertyInfo = properties(i)
                If p.PropertyType Is GetType(String) AndAlso p.Name.ToLower = propertyName.ToLower & "txt" Then
                    Return CStr(p.GetValue(yujingTypeConf, Nothing))
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Builds a new day containing only the records the configuration subscribes to at their
        ''' current colour. It returns Nothing when none match.
        ''' </summary>
        Public Function GetYujingDayByYujingLevelConf(yjLevelConf As ClassZenriRenWeatherYujingLevelConf) As ClassZenrirenWeatherYuJingDay
            Dim Basics As New List(Of ClassZenriRenWeatherYuJingBasic)
            Dim properties() As System.Reflection.PropertyInfo = yjLevelConf.GetType().GetProperties()
            For i = 0 To properties.Length - 1
                Dim p As System.Reflection.PropertyInfo = properties(i)
                If p.PropertyType Is GetType(ClassZenriRenWeatherYujingTypeConf) Then
                    Dim yujingTypeConf As ClassZenriRenWeatherYujingTypeConf = CType(p.GetValue(yjLevelConf, Nothing), ClassZenriRenWeatherYujingTypeConf)
                    Dim properties2() As System.Reflection.PropertyInfo = yujingTypeConf.GetType().GetProperties()
                    For j = 0 To properties2.Length - 1
                        Dim p2 As System.Reflection.PropertyInfo = properties2(j)
                        ' Every Boolean property of a switch object is read as a hazard switch,
                        ' and its name must equal a day property name for GetAlertBasics to find
                        ' it.
                        If p2.PropertyType Is GetType(Boolean) Then
                            Dim yuJingName As String = p2.Name
                            Dim yuJingValue As Boolean = CBool(p2.GetValue(yujingTypeConf, Nothing))
                            If yuJingValue = True Then
                                ' Passing the switch object's own colour means a switch turned on
                                ' under yellow selects Fog only when Fog is currently yellow.
                                Dim yuJingBasic As ClassZenriRenWeatherYuJingBasic = GetAlertBasics(yuJingName, yujingTypeConf.YujingLevel, GetYuAn(yujingTypeConf, p2.Name))
                                If yuJingBasic IsNot Nothing Then
                                    Basics.Add(yuJingBasic)
                                End If
                            End If

                        End If
                    Next
                End If
            Next
            If Basics.Count > 0 Then
                ' The new day's constructor fills every property with a fresh default record and
                ' sets its type, so hazards that do not match stay as empty placeholders.
                Dim day As ClassZenrirenWeatherYuJingDay = New ClassZenrirenWeatherYuJingDay()
                With day
                    .times = Me.times
                    Dim properties3() As System.Reflection.PropertyInfo = day.GetType().GetProperties()
                    For j = 0 To properties3.Length - 1
                        Dim p3 As System.Reflection.PropertyInfo = properties3(j)
                        If p3.PropertyType Is GetType(ClassZenriRenWeatherYuJingBasic) Then
                            For Each item In Basics
                                ' Turns the record's type back into its English name to find the
                                ' property it came from. This relies on the property names and the
                                ' EnumWeatherYuJingTypeEn names matching.
                                Dim yujingName As String = [Enum].GetName(GetType(EnumWeatherYuJingTypeEn), item.yuJingType)
                                If p3.Name.ToLower = yujingName.ToLower Then
                                    ' Stores the same object this day holds, not a copy, so both
                                    ' days share the record and its plan text.
                                    p3.SetValue(day, item, Nothing)
                                End If
                            Next
                        End If
                    Next
                End With
                Return day
            End If
            Return Nothing
        End Function

        '获取预警信号描述
        Public Function GetAlertString(yjLevelConf As ClassZenriRenWeatherYujingLevelConf) As String
            ' Selects records exactly as GetYujingDayByYujingLevelConf does, but turns them
            ' directly into one text line instead of a new day.
            Dim Basics As New List(Of ClassZenriRenWeatherYuJingBasic)
            Dim properties() As System.Reflection.PropertyInfo = yjLevelConf.GetType().GetProperties()
            For i = 0 To properties.Length - 1
                Dim p As System.Reflection.PropertyInfo = properties(i)
                If p.PropertyType Is GetType(ClassZenriRenWeatherYujingTypeConf) Then
                    Dim yujingTypeConf As ClassZenriRenWeatherYujingTypeConf = CType(p.GetValue(yjLevelConf, Nothing), ClassZenriRenWeatherYujingTypeConf)
                    Dim properties2() As System.Reflection.PropertyInfo = yujingTypeConf.GetType().GetProperties()
                    For j = 0 To properties2.Length - 1
                        Dim p2 As System.Reflection.PropertyInfo = properties2(j)
                        If p2.PropertyType Is GetType(Boolean) Then
                            Dim yuJingName As String = p2.Name
                            Dim yuJingValue As Boolean = CBool(p2.GetValue(yujingTypeConf, Nothing))
                            If yuJingValue = True Then
                                Dim yuJingBasic As ClassZenriRenWeatherYuJingBasic = GetAlertBasics(yuJingName, yujingTypeConf.YujingLevel, GetYuAn(yujingTypeConf, p2.Name))
                                If yuJingBasic IsNot Nothing Then
                                    Basics.Add(yuJingBasic)
                                End If
                            End If

                        End If
                    Next
                End If
            Next
            With Me
                Dim s As New System.Text.StringBuilder
                ' Output order follows the order in which the configuration properties are
                ' reflected, not the fixed hazard order ToString uses.
                For Each item In Basics
                    s.Append(item.ToStr(item.yuJingType))
                Next
                If s.Length > 0 Then s.Insert(0, String.Format("{0}日", CDate(.times).ToString("dd")))
                Dim ss As String = s.ToString()
                If ss.EndsWith(",") Then
                    ss = Microsoft.VisualBasic.Left(ss, ss.Length - 1)
                End If
                If ss.Length > 0 Then
                    Return ss & vbCrLf
                Else
                    Return ""
                End If
            End With
        End Function

    End Class


    ''' <summary>
    ''' One warning signal: its level, its time window and the text used to describe it. Members
    ''' marked IgnoreDataMember are skipped by serializers that honour that attribute.
    ''' </summary>
    Public Class ClassZenriRenWeatherYuJingBasic
        ''' <summary>
        ''' Starts the string members as empty so that ToStr can read yuAn.Length on a new record.
        ''' </summary>
        Public Sub New()
            With Me
                .EndTime = ""
                .LevelZh = ""
                .StartTime = ""
                .Tip = ""
                .yuAn = ""
            End With
        End Sub
        ''' <summary>
        ''' 预警报警时间(不序列化,只更新起止时间)
        ''' </summary>
        ''' <remarks></remarks>
        <IgnoreDataMember()>
        Public Property alertDate As Date = Now()
        '预警等级
        Public Property level As EnumWeatherYuJingLevel
        '开始时间
        Public Property StartTime$
        '结束时间
        Public Property EndTime$
        '预案
        <IgnoreDataMember()>
        Public Property yuAn As String
        '提示
        Public Property Tip As String
        '等级汉字标识
        <IgnoreDataMember()>
        Public Property LevelZh As String
        '预警类型
        <IgnoreDataMember()>
        Public Property yuJingType As EnumWeatherYuJingType

        ''' <summary>
        ''' Formats as start～end, then hazard name, level name and 预警, with the plan text after a
        ''' full-width comma. Both time strings must be parseable by CDate. Example: start 08:00,
        ''' end 20:00, 暴雨, 橙色, plan "X" gives "08:00～20:00暴雨橙色预警，X".
        ''' </summary>
        Public Function ToStr(yuJingType As EnumWeatherYuJingType) As String
            With Me
                ' The hazard and level text are the Chinese enum member names themselves, so
                ' renaming an enum member changes the output.
                Dim ss As String = String.Format("{0}～{1}{2}{3}预警，{4}", CDate(StartTime).ToString("HH:mm"), CDate(EndTime).ToString("HH:mm"), [Enum].GetName(GetType(EnumWeatherYuJingType), yuJingType), [Enum].GetName(GetType(EnumWeatherYuJingLevel), .level), IIf(.yuAn.Length > 0, .yuAn, ""))
                ' An empty plan leaves a dangling full-width comma after 预警, and this step removes
                ' it.
                If ss.EndsWith("，") Then
                    Return Microsoft.VisualBasic.Left(ss, ss.Length - 1)
                Else
                    Return ss
                End If
            End With
        End Function

    End Class

    ''' <summary>
    ''' The subscription configuration: one switch object for each of the four warning colours, each
    ''' tagged with its colour level.
    ''' </summary>
    Public Class ClassZenriRenWeatherYujingLevelConf
        Public Sub New()
            ' Each colour is fixed here, and GetYujingDayByYujingLevelConf reads it to decide
            ' which current level a switch applies to.
            Me.blue.YujingLevel = EnumWeatherYuJingLevel.蓝色
            Me.orange.YujingLevel = EnumWeatherYuJingLevel.橙色
            Me.yellow.YujingLevel = EnumWeatherYuJingLevel.黄色
            Me.red.YujingLevel = EnumWeatherYuJingLevel.红色
        End Sub
        Public Property userRole As EnumZenriRenUserRole

        ''' <summary>
        ''' Returns the first switch object whose level equals the requested one, or Nothing if no
        ''' colour carries it.
        ''' </summary>
        Public Function GetYujingTypeConfByColor(YujingLevel As EnumWeatherYuJingLevel) As ClassZenriRenWeatherYujingTypeConf
            Dim properties() As System.Reflection.PropertyInfo = Me.GetType().GetProperties()
            For i = 0 To properties.Length - 1
                Dim p As System.Reflection.PropertyInfo = properties(i)
                If p.PropertyType Is GetType(ClassZenriRenWeatherYujingTypeConf) Then
                    Dim weatherYujingTypeConf As ClassZenriRenWeatherYujingTypeConf = CType(p.GetValue(Me, Nothing), ClassZenriRenWeatherYujingTypeConf)
                    If weatherYujingTypeConf.YujingLevel = YujingLevel Then
                        Return weatherYujingTypeConf
                    End If
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' 橙色预警信号
        ''' </summary>
        ''' <remarks></remarks>
        Public Property orange As New ClassZenriRenWeatherYujingTypeConf
        ''' <summary>
        ''' 黄色预警信号
        ''' </summary>
        ''' <remarks></remarks>
        Public Property yellow As New ClassZenriRenWeatherYujingTypeConf
        ''' <summary>
        ''' 蓝色预警信号
        ''' </summary>
        ''' <remarks></remarks>
        Public Property blue As New ClassZenriRenWeatherYujingTypeConf
        ''' <summary>
        ''' 红色预警信号
        ''' </summary>
        ''' <remarks></remarks>
        Public Property red As New ClassZenriRenWeatherYujingTypeConf
        ''' <summary>
        ''' Does the same job as the constructor, but takes each level from the property name.
        ''' </summary>
        Public Sub InitYujingLevel()
            Dim properties() As System.Reflection.PropertyInfo = Me.GetType().GetProperties()
            For i = 0 To properties.Length - 1
                Dim p As System.Reflection.PropertyInfo = properties(i)
                If p.PropertyType Is GetType(ClassZenriRenWeatherYujingTypeConf) Then
                    Dim weatherYujingTypeConf As ClassZenriRenWeatherYujingTypeConf = CType(p.GetValue(Me, Nothing), ClassZenriRenWeatherYujingTypeConf)
                    ' Parse is case-sensitive, so orange, yellow, blue and red must exist with
                    ' that spelling in EnumWeatherYuJingLevelEn and share their underlying numbers
                    ' with EnumWeatherYuJingLevel.
                    weatherYujingTypeConf.YujingLevel = CType([Enum].Parse(GetType(EnumWeatherYuJingLevelEn), p.Name), EnumWeatherYuJingLevel)
                End If
            Next
        End Sub

    End Class

End Namespace
