' Holds one weather-alert level configuration per user role, as nine properties of
' ClassZenriRenWeatherYujingLevelConf that are created with the object and tagged with an
' EnumZenriRenUserRole value in the constructor. Callers get a role's configuration from
' GetYujingLevelConfByUserRole, which finds it by reflecting over every property of that type
' rather than by naming each one. InitUserRole walks the same properties to retag each from its
' property name and then initialise its levels, so it changes the tags that later lookups compare
' against.
Namespace ZenriRen
Public Class ClassZenriRenWeatherAlertUserRoleConf
    Public Property driver As New ClassZenriRenWeatherYujingLevelConf
    '物流服务商
    Public Property carrier As New ClassZenriRenWeatherYujingLevelConf
    '物流经理
    Public Property projectManager As New ClassZenriRenWeatherYujingLevelConf
    '  调度
    Public Property dispather As New ClassZenriRenWeatherYujingLevelConf
    '运输安全主管
    Public Property safetyManager As New ClassZenriRenWeatherYujingLevelConf
    '部长
    Public Property minister As New ClassZenriRenWeatherYujingLevelConf

    '副总
    Public Property DeputyGeneralManager As New ClassZenriRenWeatherYujingLevelConf

    '中心安全管理
    Public Property centerManager As New ClassZenriRenWeatherYujingLevelConf

    '总经理
    Public Property GeneralManager As New ClassZenriRenWeatherYujingLevelConf

    ''' <summary>
    ''' Each property is given its own role here, so before InitUserRole runs a lookup by any of
    ''' these nine roles matches one property.
    ''' </summary>
    Public Sub New()

        With Me
            .carrier.userRole = EnumZenriRenUserRole.物流服务商
            .centerManager.userRole = EnumZenriRenUserRole.中心安全管理
            .DeputyGeneralManager.userRole = EnumZenriRenUserRole.分管副总
            .dispather.userRole = EnumZenriRenUserRole.运输合同执行经理
            .driver.userRole = EnumZenriRenUserRole.司机
            .GeneralManager.userRole = EnumZenriRenUserRole.总经理
            .minister.userRole = EnumZenriRenUserRole.部长
            .projectManager.userRole = EnumZenriRenUserRole.项目经理
            .safetyManager.userRole = EnumZenriRenUserRole.运输安全主管

        End With

    End Sub
    ''' <summary>
    ''' Only public properties declared as ClassZenriRenWeatherYujingLevelConf are checked, and the
    ''' first whose userRole equals ur is returned, or Nothing when none match. Reflection does not
    ''' fix the property order, so if two properties share a role either one could be returned.
    ''' </summary>
    Public Function GetYujingLevelConfByUserRole(ur As EnumZenriRenUserRole) As ClassZenriRenWeatherYujingLevelConf
        Dim listPropertyInfo = Me.GetType().GetProperties()
        For Each pro In listPropertyInfo
            If pro.PropertyType Is GetType(ClassZenriRenWeatherYujingLevelConf) Then
                Dim c As ClassZenriRenWeatherYujingLevelConf = pro.GetValue(Me, Nothing)
                If c.userRole = ur Then
                    Return c
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike the constructor, roles here come from property names, so renaming a property changes
    ''' its role or makes this call throw.
    ''' </summary>
    Public Sub InitUserRole()
        Dim listPropertyInfo = Me.GetType().GetProperties()
        For Each pro In listPropertyInfo
            If pro.PropertyType Is GetType(ClassZenriRenWeatherYujingLevelConf) Then
                Dim c As ClassZenriRenWeatherYujingLevelConf = pro.GetValue(Me, Nothing)
                ' Each property name must be a member name of EnumZenriRenUserRoleEn, or
                ' Enum.Parse throws. The parsed value replaces the role set in the constructor.
                c.userRole = System.Enum.Parse(GetType(EnumZenriRenUserRoleEn), pro.Name)
                ' Levels are initialised only after the role has been set, one property at a time.
                c.InitYujingLevel()
            End If
        Next

    End Sub

End Class
End Namespace
