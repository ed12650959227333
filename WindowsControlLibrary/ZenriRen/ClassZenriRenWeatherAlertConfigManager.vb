' Maps the weather alert configuration between the ZenrirenWeatherAlertConfig table and objects.
' ClassZenriRenWeatherAlertConf holds a row's sn, SMS send hour and a JSON text column,
' alertConfig. When the manager reads a row, GetClassFromReader parses that JSON into
' yuJingUserRoleConf. Insert and Update do the reverse: they serialize yuJingUserRoleConf back
' into alertConfig before writing, so the object, not the text, is what gets saved. Each
' connection-string overload opens its own connection and hands off to the matching SqlConnection
' overload, while ClassZenriRenWeatherYujingTypeConf is a separate set of per-warning-type Boolean
' flags looked up by reflection.
Imports System.Reflection
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Linq
Namespace ZenriRen
''' <summary>
''' 气象预警类型配置
''' </summary>
Public Class ClassZenriRenWeatherYujingTypeConf
    ''' <summary>
    ''' 预警  等级
    ''' </summary>
    Public Property YujingLevel As EnumWeatherYuJingLevel
    ''' <summary>
    ''' 根据颜色获取 是否发送
    ''' </summary>
    Public Function GetYujingTypeConfByColor(YujingType As EnumWeatherYuJingType) As Boolean

        ' Scans the public properties of the runtime type and considers only Boolean ones, so
        ' YujingLevel and the Txt strings never match; a new warning type is found here only if
        ' its Boolean property is named like its EnumWeatherYuJingTypeEn member.
        For Each p As PropertyInfo In Me.GetType.GetProperties()
            If p.PropertyType Is GetType(Boolean) Then
                ' The match is case-insensitive against the name EnumWeatherYuJingTypeEn gives the
                ' passed value, e.g. a member named fog there would select the Fog property.
                If p.Name.ToLower = System.Enum.GetName(GetType(EnumWeatherYuJingTypeEn), YujingType).ToLower Then
                    ' Returns the first matching flag; GetValue yields an Object that is converted
                    ' to Boolean on return.
                    Return p.GetValue(Me, Nothing)
                End If
            End If

        Next
        ' No Boolean property carried the enum name, so the type is reported as not enabled.
        Return False

    End Function

    ''' <summary>
    '''台风
    ''' </summary>
    Public Property Tythoon As Boolean
    ''' <summary>
    ''' 暴雨
    ''' </summary>
    Public Property TorrentialRain As Boolean
    ''' <summary>
    ''' 暴雪
    ''' </summary>
    Public Property Blizzard As Boolean
    ''' <summary>
    ''' 寒潮
    ''' </summary>
    Public Property ColdSnap As Boolean
    ''' <summary>
    '''大风
    ''' </summary>
    Public Property GaleWind As Boolean
    ''' <summary>
    '''高温
    ''' </summary>
    Public Property HighTemperature As Boolean
    ''' <summary>
    '''霜冻
    ''' </summary>
    Public Property Frost As Boolean
    ''' <summary>
    ''' 雾
    ''' </summary>
    Public Property Fog As Boolean
    ''' <summary>
    '''路面结冰
    ''' </summary>
    Public Property IceRoad As Boolean
    ''' <summary>
    '''沙尘暴
    ''' </summary>
    Public Property Sandstorm As Boolean
    ''' <summary>
    '''雷电
    ''' </summary>
    Public Property Thunderbolt As Boolean
    ''' <summary>
    '''冰雹
    ''' </summary>
    Public Property Hail As Boolean
    ''' <summary>
    '''霾
    ''' </summary>
    Public Property Haze As Boolean
    ''' <summary>
    '''森林火灾
    ''' </summary>
    Public Property ForestFireHazard As Boolean
    ''' <summary>
    '''雷电大风
    ''' </summary>
    Public Property ThunderstormGale As Boolean

    Public Overrides Function ToString() As String
        With Me

            ' Labels follow the alphabetical order of the English property names, not declaration
            ' order; each placeholder prints True or False.
            Return String.Format("暴雪:{0},寒潮:{1},雾:{2},森林火灾:{3},霜冻:{4},大风:{5},冰雹:{6},霾:{7},高温:{8},路面结冰:{9},沙尘暴:{10},雷电:{11},雷电大风:{12},暴雨:{13},台风:{14}", _
                                 .Blizzard, .ColdSnap, .Fog, .ForestFireHazard, .Frost, .GaleWind, .Hail, .Haze, .HighTemperature, .IceRoad, .Sandstorm, .Thunderbolt, .ThunderstormGale, .TorrentialRain, .Tythoon)
        End With

    End Function
    ''' <summary>
    ''' One text property per flag, in the same naming pattern; the constructor gives them all an
    ''' empty value.
    ''' </summary>
    Public Property TythoonTxt As String
    Public Property TorrentialRainTxt As String
    Public Property BlizzardTxt As String
    Public Property ColdSnapTxt As String
    Public Property GaleWindTxt As String
    Public Property HighTemperatureTxt As String
    Public Property FrostTxt As String
    Public Property FogTxt As String
    Public Property IceRoadTxt As String
    Public Property SandstormTxt As String
    Public Property ThunderboltTxt As String
    Public Property HailTxt As String
    Public Property HazeTxt As String
    Public Property ForestFireHazardTxt As String
    Public Property ThunderstormGaleTxt As String
    ''' <summary>
    ''' Blanks every Txt property so callers can compare or concatenate them without checking for
    ''' Nothing; the Boolean flags keep their default False.
    ''' </summary>
    Public Sub New()
        With Me
            .BlizzardTxt = ""
            .ColdSnapTxt = ""
            .FogTxt = ""
            .ForestFireHazardTxt = ""
            .FrostTxt = ""
            .GaleWindTxt = ""
            .HailTxt = ""
            .HazeTxt = ""
            .HighTemperatureTxt = ""
            .IceRoadTxt = ""
            .SandstormTxt = ""
            .ThunderboltTxt = ""
            .ThunderstormGaleTxt = ""
            .TorrentialRainTxt = ""
            .TythoonTxt = ""
        End With
    End Sub
End Class

''' <summary>
''' 配置  。 
''' </summary>
Public Class ClassZenriRenWeatherAlertConfigManager
    Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf)

    ''' <summary>
    ''' Opens a connection for this one call and delegates to the SqlConnection overload; the Using
    ''' block closes it whether the call returns or throws.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassZenriRenWeatherAlertConf) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            ' Connection or query failures are logged as Critical and reported to the caller as -1
            ' instead of being rethrown.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherAlertUserRoleManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Removes the row whose sn equals t.sn, with the integer appended into the SQL text; returns
    ''' the affected count from ModuleSql.SqlExecuteNonQuery. An unsaved object keeps its
    ''' constructor sn of -1 and so matches no row unless one has that sn.
    ''' </summary>
    Public Function Delete(sqlConn As SqlConnection, t As ClassZenriRenWeatherAlertConf) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).Delete
        Try
            Dim sql As String = "delete from ZenrirenWeatherAlertConfig where sn=" & t.sn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherAlertUserRoleManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Same as Delete but keyed by a bare sn, forwarded to DeleteBySn on a freshly opened
    ''' connection.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Int32) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).DeleteByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherAlertUserRoleManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Expects an open connection, as the connection-string overload supplies; returns -1 on
    ''' exception.
    ''' </summary>
    Public Function DeleteBySn(sqlConn As SqlConnection, sn As Int32) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).DeleteByFlag
        Try
            Dim sql As String = "delete from ZenrirenWeatherAlertConfig where sn=" & sn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherAlertUserRoleManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns Nothing without touching the database, as does the overload below.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, userRole As Int32) As ClassZenriRenWeatherAlertConf Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByUserRoleNotUse(sqlConn As SqlConnection, userRole As Int32) As ClassZenriRenWeatherAlertConf Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' The flag is passed through unchanged; the SqlConnection overload does not use it.
    ''' </summary>
    Public Function GetClass(dbStr As String, flag As String) As ClassZenriRenWeatherAlertConf Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClass(sqlConn, flag)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherAlertUserRoleManager_ GetClass")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Selects every row and returns on the first Read, so the result is the first row the server
    ''' yields, or Nothing when the table is empty or the query fails.
    ''' </summary>
    Public Function GetClass(sqlConn As SqlConnection, flag As String) As ClassZenriRenWeatherAlertConf Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).GetClassByFlag
        Try
            Dim sql As String = "select * from ZenrirenWeatherAlertConfig"

            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "ZenrirenWeatherAlertConfig")
                While r.Read()
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherAlertUserRoleManager_ GetClass")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' alertConfig must be assigned before ConvertStringToConf runs, because that call parses it;
    ''' an empty alertConfig gives a fresh default yuJingUserRoleConf.
    ''' </summary>
    Public Function GetClassFromReader(r As SqlDataReader) As ClassZenriRenWeatherAlertConf Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).GetClassFromReader
        Dim st As New ClassZenriRenWeatherAlertConf
        With st
            .sn = r("sn")
            .alertConfig = r("alertConfig")
            .yuJingUserRoleConf = .ConvertStringToConf(.alertConfig)
            .smsSendTime = r("smsSendTime")
        End With
        Return st
    End Function
    ''' <summary>
    ''' Returns Nothing without querying; the other list overloads below do the same.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, alertLevel As Int32) As List(Of ClassZenriRenWeatherAlertConf) Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByAlertLevelNotUse(sqlConn As SqlConnection, alertLevel As Int32) As List(Of ClassZenriRenWeatherAlertConf) Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByUserRoleNotUse(dbStr As String, userRole As String) As List(Of ClassZenriRenWeatherAlertConf) Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).GetListByFlag
        Return Nothing
    End Function
    Public Function GetListByUserRoleNotUse(sqlConn As SqlConnection, userRole As String) As List(Of ClassZenriRenWeatherAlertConf) Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection, delegates to the SqlConnection overload, and turns any failure into a
    ''' logged -1.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassZenriRenWeatherAlertConf) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherAlertUserRoleManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(sqlConn As SqlConnection, t As ClassZenriRenWeatherAlertConf) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).Insert
        Try
            ' Rebuilds alertConfig from yuJingUserRoleConf, overwriting any text set directly on
            ' the caller's object, so the stored JSON always reflects the object.
            t.alertConfig = t.ConvertUserRoleConfToString
            Dim sqlc As New SqlCommand
            With sqlc
                ' sn is not written and not read back, so t.sn stays as it was, -1 for a new
                ' object; a caller needing the new row's sn must query for it.
                .CommandText = "INSERT INTO ZenrirenWeatherAlertConfig  ( alertConfig, smsSendTime)  VALUES (@alertConfig, @smsSendTime)"
                .CommandType = CommandType.Text
                .Connection = sqlConn
                .Parameters.AddWithValue("@alertConfig", Trim(t.alertConfig))
                ' Trim turns the Int32 hour into text, e.g. 6 becomes "6", which is sent as a
                ' string parameter; Update passes the integer itself.
                .Parameters.AddWithValue("@smsSendTime", Trim(t.smsSendTime))
                ' Returns the inserted row count, normally 1; exceptions fall through to -1.
                Return .ExecuteNonQuery()
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherAlertUserRoleManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Same connection-per-call pattern as Insert and Delete.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassZenriRenWeatherAlertConf) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherAlertUserRoleManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(sqlConn As SqlConnection, t As ClassZenriRenWeatherAlertConf) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenWeatherAlertConf).Update
        Try
            ' Serializes yuJingUserRoleConf into alertConfig first, exactly as Insert does, so
            ' edits to the object reach the database.
            t.alertConfig = t.ConvertUserRoleConfToString
            Dim sqlc As New SqlCommand
            With sqlc
                .CommandText = "UPDATE ZenrirenWeatherAlertConfig  SET  alertConfig =@alertConfig, smsSendTime=@smsSendTime where sn=@sn"
                .CommandType = CommandType.Text
                .Connection = sqlConn
                .Parameters.AddWithValue("@alertConfig", Trim(t.alertConfig))
                .Parameters.AddWithValue("@smsSendTime", t.smsSendTime)
                ' The row is chosen by sn; if no row has t.sn, e.g. -1 from an unsaved object, the
                ' call returns 0 and nothing changes.
                .Parameters.AddWithValue("@sn", (t.sn))
                Return .ExecuteNonQuery()
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherAlertUserRoleManager_ Update")
        End Try
        Return -1
    End Function
    
End Class


''' <summary>
''' 配置  。 
''' </summary>
Public Class ClassZenriRenWeatherAlertConf
    ''' <summary>
    ''' sn and smsSendTime start at -1 and alertConfig empty, so ConvertStringToConf on a new object
    ''' returns a default conf.
    ''' </summary>
    Public Sub New()
        With Me
            .alertConfig = ""
            .smsSendTime = -1
            .sn = -1
        End With
    End Sub
    ''' <summary>
    ''' 短信发送时间   24小时  
    ''' 默认 6点前   不发短信   
    ''' </summary>
    Public Property smsSendTime As Int32
    ''' <summary>
    ''' 预警配置文件
    ''' </summary>
    Public Property alertConfig As String
    ''' <summary>
    ''' Created inline so a new instance never holds Nothing here; GetClassFromReader replaces it
    ''' with the conf parsed from the row.
    ''' </summary>
    Public Property yuJingUserRoleConf As New ClassZenriRenWeatherAlertUserRoleConf
    ''' <summary>
    ''' Per-instance helper shared by both conversion methods below.
    ''' </summary>
    Private json As New ClassJSONHelper
    ''' <summary>
    ''' 将用户的信息转成文本
    ''' </summary>
    Public Function ConvertUserRoleConfToString() As String
        ' The JSON produced here is what Insert and Update store in alertConfig.
        Return json.JsonSerializer(Me.yuJingUserRoleConf)
    End Function

    ''' <summary>
    ''' Empty text returns a new conf without calling InitUserRole; non-empty text is deserialized,
    ''' with basicInfo passed alongside, and InitUserRole is then run on the result.
    ''' </summary>
    Public Function ConvertStringToConf(jsonStr As String) As ClassZenriRenWeatherAlertUserRoleConf
        Dim basicInfo As New ClassZenriRenWeatherAlertUserRoleConf
        If jsonStr.Length = 0 Then
            Return basicInfo
        End If
        basicInfo = json.JsonDeserializer(Of ClassZenriRenWeatherAlertUserRoleConf)(jsonStr, basicInfo)
        basicInfo.InitUserRole()
        Return basicInfo
    End Function
    ''' <summary>
    ''' 标识ID
    ''' </summary>
    Public Property sn As Int32
End Class

End Namespace
