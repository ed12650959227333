''' <summary>
''' Holds a batch of ClassZoneAlertSet entries in MAP, together with a Tid and a batch-level
''' ChangeType, and offers lookup, upsert, removal and filtering over that list. Entries are
''' identified by the pair Type and Name. IsContainsTypeName(mp) finds the index that UpdateMapInTmp
''' uses to replace or append, DeleteByNameType removes by the same pair, and IsContainsMap can also
''' match on Type alone. Every method works on whatever list MAP currently refers to, so a list
''' passed to the second constructor or the MAP setter is shared with the caller. Most methods log
''' exceptions through My.Application.Log and return -1, Nothing or False instead of throwing.
''' </summary>
Public Class ClassVehicleMoveAlertProperty
    ''' <summary>
    ''' Collects the Vsn of every entry whose PtSn equals ptsn, in list order and keeping
    ''' duplicates, and returns an empty list when none match. Entries built with the parameterless
    ''' ClassZoneAlertSet constructor carry PtSn -1.
    ''' </summary>
    Public Function GetVehicleListByPtsn(ByVal ptsn As Integer) As List(Of Integer)
        Dim li As New List(Of Integer)
        For Each mov As ClassZoneAlertSet In MAP
            If mov.PtSn = ptsn Then
                li.Add(mov.Vsn)
            End If
        Next
        Return li
    End Function
    Public Sub New(ByVal ct As ClassZoneAlertSet.EnumChangeType, ByVal mp As ClassZoneAlertSet, ByVal tid As String)
        ChangeType = ct
        ' The entry is added to the list created by the mAPValue field initializer, so MAP starts
        ' with exactly this one item.
        MAP.Add(mp)
        Me.Tid = tid
    End Sub
    Public Sub New(ByVal ct As ClassZoneAlertSet.EnumChangeType, ByVal mpList As List(Of ClassZoneAlertSet), ByVal tid As String)
        ChangeType = ct
        ' Stores the caller's list reference, so later adds, removals or replacements made through
        ' this object change that same list.
        MAP = mpList
        Me.Tid = tid
    End Sub
    Public Sub New(ByVal ct As ClassZoneAlertSet.EnumChangeType, ByVal tid As String)
        ChangeType = ct
        ' MAP keeps the empty list from the field initializer.
        Me.Tid = tid
    End Sub
    ''' <summary>
    ''' 根据名称和类型删除符合条件的图形
    ''' </summary>
    ''' <param name="plzName"></param>
    ''' <param name="showType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteByNameType(ByVal plzName As String, ByVal showType As Mapx.EnumMapxObjectType) As Boolean
        Try
            ' Matches are gathered first and removed afterwards, because removing from a List
            ' while For Each is enumerating it throws InvalidOperationException.
            Dim reList As New List(Of ClassZoneAlertSet)
            For Each mp As ClassZoneAlertSet In MAP
                If mp.Name = plzName And mp.Type = showType Then
                    reList.Add(mp)
                End If
            Next
            For Each mp As ClassZoneAlertSet In reList
                ' Remove deletes the first element equal to mp. ClassZoneAlertSet does not
                ' override Equals, so this compares references and each collected item is the one
                ' removed.
                MAP.Remove(mp)
            Next
            ' Returns True even when nothing matched; only an exception gives False.
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteByNameType")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' 指定的图层是否存在
    ''' </summary>
    ''' <param name="showType"></param>
    ''' <returns></returns>
    ''' <remarks>如果存在返回索引 否则返回-1</remarks>
    Public Function IsContainsMap(ByVal showType As Mapx.EnumMapxObjectType, Optional name As String = "") As Integer
        Try
            ' For Each gives no index, so i counts positions. Example: with MAP holding (Type X,
            ' "A") and (Type Y, "B"), IsContainsMap(Y) returns 1 and IsContainsMap(X, "B") returns
            ' -1.
            Dim i As Integer = 0
            For Each mp As ClassZoneAlertSet In MAP
                ' An empty name means matching on type alone and returning the first entry of that
                ' type.
                If name.Length = 0 Then
                    If mp.Type = showType Then
                        Return i
                    End If
                Else
                    If mp.Type = showType And mp.Name = name Then
                        Return i
                    End If
                End If
                i += 1
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsMap")
        End Try
        Return -1
    End Function
    Private tidValue As String
    Public Property Tid() As String
        Get
            Return Me.tidValue
        End Get
        Set(ByVal value As String)
            Me.tidValue = value
        End Set
    End Property

    Private mAPValue As New List(Of ClassZoneAlertSet)
    Public Property MAP() As List(Of ClassZoneAlertSet)
        Get
            Return Me.mAPValue
        End Get
        Set(ByVal value As List(Of ClassZoneAlertSet))
            Me.mAPValue = value
        End Set
    End Property


    Private changeTypeValue As ClassZoneAlertSet.EnumChangeType
    Public Property ChangeType() As ClassZoneAlertSet.EnumChangeType
        Get
            Return Me.changeTypeValue
        End Get
        Set(ByVal value As ClassZoneAlertSet.EnumChangeType)
            Me.changeTypeValue = value
        End Set
    End Property

    Public Sub UpdateMapInTmp(ByVal mp As ClassZoneAlertSet)
        Try
            '判断是新增还是更新
            Dim i As Integer = IsContainsTypeName(mp)
            If i = -1 Then
                My.Application.Log.WriteEntry("增加" + mp.Name)
                MAP.Add(mp)
            Else
                My.Application.Log.WriteEntry("更新" + mp.Name)
                MAP.Item(i) = mp
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateMapInTmp")
        End Try
    End Sub
    ''' <summary>
    ''' 存在返回对象，否返返回null
    ''' </summary>
    ''' <param name="ptname"></param>
    ''' <param name="ptType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsContainsTypeName(ByVal ptname As String, ByVal ptType As Mapx.EnumMapxObjectType) As ClassZoneAlertSet
        Try
            ' Only the first match is returned; later entries with the same Type and Name are not
            ' examined.
            For Each mp As ClassZoneAlertSet In MAP
                If mp.Type = ptType And mp.Name = ptname Then
                    Return mp
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsTypeName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 返回符号条件的索引 否则返回-1
    ''' </summary>
    ''' <param name="mp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsContainsTypeName(ByVal mp As ClassZoneAlertSet) As Integer
        Try
            ' Starts at 0, the default Integer value.
            Dim i As Integer
            For Each ms As ClassZoneAlertSet In MAP
                If ms.Type = mp.Type And ms.Name = mp.Name Then
                    Return i
                End If
                i += 1
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsTypeName")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 获取公布变化的
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetChangedMAPList() As List(Of ClassZoneAlertSet)
        Try
            Dim li As New List(Of ClassZoneAlertSet)
            For Each mp As ClassZoneAlertSet In MAP
                ' With the four EnumChangeType members, only 新加 and 修改 entries pass. The test uses
                ' each entry's own ChangeType, not this class's ChangeType property.
                If mp.ChangeType <> ClassZoneAlertSet.EnumChangeType.删除 And mp.ChangeType <> ClassZoneAlertSet.EnumChangeType.未动 Then
                    li.Add(mp)
                End If
            Next
            Return li
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetChangedMAPList")
        End Try
        ' Reached only after an exception, so callers get Nothing here rather than an empty list.
        Return Nothing
    End Function

End Class
