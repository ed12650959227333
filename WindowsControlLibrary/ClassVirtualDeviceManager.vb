' Keeps the virtualDevice table in a process-wide cache and reads and writes its rows. ReInit
' loads every row through GetList and builds a lookup keyed by vehicle number;
' GetVirtualDeviceByVehicleNo reads from that lookup. Init only stores the connection string and
' creates the ClassExcuteOnHours object, so the cache stays empty until ReInit is called directly
' or the timer's TimeArrial event runs it. Each CRUD method comes in two forms: one opens and
' disposes its own connection from a connection string, and one works on a connection the caller
' has already opened. Every method catches and logs its own exceptions and signals failure with
' Nothing or -1.
Imports System.Data.SqlClient

Public Class ClassVirtualDeviceManager
    Implements InterfaceSqlCommon(Of ClassVirtualDevice)
    ''' <summary>
    ''' 数据库连接串
    ''' </summary>
    ''' <remarks></remarks>
    Private _dbStr As String = ""


#Region "常规读取"
    ''' <summary>
    ''' 缓存的项目
    ''' </summary>
    ''' <remarks></remarks>
    Private virtualDeviceList As New List(Of ClassVirtualDevice)
    ''' <summary>
    ''' The lookup maps vehicleNo to a device. ReInit replaces this whole object instead of changing
    ''' it, so a reader sees either the old table or the new one, never a half-built one.
    ''' </summary>
    Private virtualDeviceHash As Hashtable = Hashtable.Synchronized(New Hashtable())

    ''' <summary>
    ''' This returns the cached list itself, not a copy. ReInit assigns a new list, so a caller
    ''' holding the old reference keeps the old snapshot.
    ''' </summary>
    Public Function GetVirtualDeviceList() As List(Of ClassVirtualDevice)
        Return virtualDeviceList
    End Function

    Public Sub ReInit(ByVal dbStr As String)
        Try
            ' GetList returns Nothing on failure and an empty list when the table has no rows. On
            ' Nothing the list is reset to empty, but the early Return leaves the previous lookup
            ' in place.
            virtualDeviceList = GetList(dbStr)
            If virtualDeviceList Is Nothing Then
                virtualDeviceList = New List(Of ClassVirtualDevice)
                Return
            End If
            ' The lookup is rebuilt from the rows just read and then swapped in, so a vehicle
            ' number whose row was deleted drops out. When two rows share a vehicle number, the
            ' row read last wins.
            Dim newHash As Hashtable = Hashtable.Synchronized(New Hashtable())
            For Each vd As ClassVirtualDevice In virtualDeviceList
                Dim tmpdevice As ClassVirtualDevice
                ' The Hashtable indexer returns Nothing for a missing key. That check decides
                ' between overwriting and Add, because Add on a key that already exists would
                ' throw.
                tmpdevice = newHash(vd.vehicleNo)
                If Not tmpdevice Is Nothing Then
                    newHash(vd.vehicleNo) = vd
                Else
                    newHash.Add(vd.vehicleNo, vd)
                End If
            Next
            virtualDeviceHash = newHash

        Catch ex As Exception
            ' Any exception here is logged and swallowed. If it happens after the assignment to
            ' virtualDeviceList, the list holds the new rows while the lookup keeps the old ones.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Init")
        End Try
    End Sub

    ''' <summary>
    ''' This is an exact, case-sensitive key match with no trimming, so " A1" does not find "A1". An
    ''' unknown number returns Nothing, and a Nothing argument makes the Hashtable throw.
    ''' </summary>
    Public Function GetVirtualDeviceByVehicleNo(ByVal vehicleNo As String) As ClassVirtualDevice
        Return virtualDeviceHash(vehicleNo)
    End Function

    ''' <summary>
    ''' 定时重新更新虚拟设备映射表
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents initOnTimer As ClassExcuteOnHours
    ''' <summary>
    ''' The connection string is stored here for later use by the timer handler. The list of hours
    ''' {12, 18} and Nothing are passed to ClassExcuteOnHours. No rows are read at this point.
    ''' </summary>
    Public Sub Init(ByVal dbStr As String)
        Try
            _dbStr = dbStr
            Dim h As New List(Of Integer)
            h.Add(12)
            h.Add(18)
            initOnTimer = New ClassExcuteOnHours(h, Nothing)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Init")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the timer's TimeArrial event and reloads the cache from the connection string saved
    ''' by Init.
    ''' </summary>
    Private Sub initOnTimer_TimeArrial(ByVal o As Object, ByVal tag As Object) Handles initOnTimer.TimeArrial
        Try
            ReInit(_dbStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ initOnTimer_TimeArrial")
        End Try
    End Sub

#End Region
#Region "常规DB操作 CRUD"
    Public Function GetList(ByVal dbStr As String) As List(Of ClassVirtualDevice)
        Try
            ' The Return inside Using disposes the connection only after the list is fully built,
            ' so the caller gets finished objects and no open reader.
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetList(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetList")
        End Try
        ' Reached only when opening the connection or the inner call throws, so Nothing means
        ' failure rather than "no rows".
        Return Nothing
    End Function

    Public Function GetList(ByVal sqlConn As SqlConnection) As List(Of ClassVirtualDevice)
        Try
            Dim sqlstr As String = "select * from virtualDevice"
            Dim list As New List(Of ClassVirtualDevice)
            Using r As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassVirtualDeviceManager_ GetList")
                While r.Read
                    Dim t As ClassVirtualDevice = GetClassFromReader(r)
                    ' A row that GetClassFromReader cannot map comes back as Nothing and is
                    ' skipped, so one bad row does not fail the whole read.
                    If t IsNot Nothing Then list.Add(t)
                End While
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetList")
        End Try
        Return Nothing
    End Function


#Region "删除操作"

    ''' <summary>
    ''' 删除传入的对象
    ''' </summary>
    ''' <param name="t">需要删除的对象</param>
    ''' <returns>-1失败，大于0的数为删除的行数</returns>
    ''' <remarks></remarks>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassVirtualDevice) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassVirtualDevice) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).Delete
        Try
            ' The row is matched only by t.sn; the other fields of t are ignored. The result is
            ' whatever SqlExecuteNonQuery returns, or -1 if building or running the statement
            ' throws.
            Dim sqlstr As String = "delete FROM   virtualDevice where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The interface's DeleteByFlag maps to a delete by sn, using the same statement as Delete.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).DeleteByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function DeleteBySn(ByVal sqlConn As SqlConnection, sn As Integer) As Integer
        Try
            Dim sqlstr As String = "delete FROM   virtualDevice where sn=" & sn

            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' This private method exposes the connection-based DeleteByFlag overload of the interface and
    ''' forwards it to DeleteBySn.
    ''' </summary>
    Private Function InterfaceSqlCommon_DeleteFlag(sqlConn As SqlConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).DeleteByFlag
        Return DeleteBySn(sqlConn, sn)
    End Function

#End Region


#Region "Class操作"

#Region "GetClass"

    ''' <summary>
    ''' The interface's GetClassByFlag with a connection string looks the row up by sn; another
    ''' overload below takes a vehicle number instead.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, sn As Integer) As ClassVirtualDevice Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByVno(ByVal dbStr As String, vno As String) As ClassVirtualDevice
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByVno(sqlConn, vno)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetClassByVno")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' This maps the interface overload that takes a string key onto the exact vehicle-number
    ''' lookup.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal dbStr As String, vno As String) As ClassVirtualDevice Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetClassByFlag
        Return GetClassByVno(dbStr, vno)
    End Function

    Public Function GetClassBySn(sqlConn As SqlConnection, sn As Integer) As ClassVirtualDevice
        Try
            Dim sqlstr As String = "select * FROM   virtualDevice where sn=" & sn
            Using r As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassVirtualDeviceManager_ GetClassBySn")
                While r.Read
                    ' Returning inside the loop takes only the first row read, and leaving the
                    ' Using disposes the reader. If no row matches, the loop does nothing and the
                    ' function falls through to Nothing.
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetClassByFlag(sqlConn As SqlConnection, sn As Integer) As ClassVirtualDevice Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetClassByFlag
        Return GetClassBySn(sqlConn, sn)
    End Function

    Public Function GetClassByVno(sqlConn As SqlConnection, vno As String) As ClassVirtualDevice
        Try
            ' The input is trimmed and single quotes are doubled, so " O'Neil " becomes the
            ' literal 'O''Neil'. The match is exact. With no ORDER BY, which duplicate row comes
            ' first is up to the database, unlike ReInit, where the last row read wins.
            Dim sqlstr As String = "select * FROM   virtualDevice where vehicleNo = '" & Replace(Trim(vno), "'", "''") & "'"
            Using r As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassVirtualDeviceManager_ GetClassByVno")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetClassByVno")
        End Try
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetClassByFlag(sqlConn As SqlConnection, vno As String) As ClassVirtualDevice Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetClassByFlag
        Return GetClassByVno(sqlConn, vno)
    End Function


#End Region


    ''' <summary>
    ''' Columns are read by name, so column order in "select *" doesn't matter. A value that can't
    ''' convert, such as a NULL going into the Integer sn or a String property, throws. The
    ''' exception is logged and Nothing is returned, which the list readers then skip.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassVirtualDevice Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetClassFromReader
        Try
            Dim t As New ClassVirtualDevice
            With t
                .sn = r("sn")
                .createDate = r("createDate")
                .terminalid = r("terminalid")
                .vehicleNo = r("vehicleNo")
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function


#End Region

#Region "List<Class>获取"
    ''' <summary>
    ''' 获取指定类型的列表
    ''' </summary>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <returns>获取的列表</returns>
    ''' <remarks></remarks>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassVirtualDevice) Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As List(Of ClassVirtualDevice)
        Return Nothing
    End Function

    ''' <summary>
    ''' This private method satisfies the interface's connection-based GetListByFlag and forwards it
    ''' to GetListByFlagNotUse.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(sqlConn As SqlConnection, flag As Integer) As System.Collections.Generic.List(Of ClassVirtualDevice) Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetListByFlag
        Return GetListByFlagNotUse(sqlConn, flag)
    End Function

    Public Function GetListByVno(ByVal dbStr As String, vno As String) As List(Of ClassVirtualDevice)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByVno(sqlConn, vno)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetListByVno")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The interface's string-key GetListByFlag is mapped to the partial vehicle-number search.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(ByVal dbStr As String, ByVal vno As String) As List(Of ClassVirtualDevice) Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetListByFlag
        Return GetListByVno(dbStr, vno)
    End Function


#End Region

    Public Function GetListByVno(sqlConn As SqlConnection, vno As String) As List(Of ClassVirtualDevice)
        Try
            ' This is a substring match: vno "12" finds "A123" and "12B". After trimming, an empty
            ' or all-blank vno gives '%%', which matches every non-null vehicleNo. A % or _ typed
            ' by the user keeps its LIKE meaning, because only quotes are doubled.
            Dim sqlstr As String = "select * FROM   virtualDevice where vehicleNo like '%" & Replace(Trim(vno), "'", "''") & "%'"
            Dim list As New List(Of ClassVirtualDevice)
            Using r As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassVirtualDeviceManager_ GetListByVno")
                While r.Read
                    Dim t As ClassVirtualDevice = GetClassFromReader(r)
                    If t IsNot Nothing Then list.Add(t)
                End While
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetListByVno")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The connection-based string overload of the interface's GetListByFlag is mapped to the same
    ''' partial vehicle-number search.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(sqlConn As SqlConnection, vno As String) As List(Of ClassVirtualDevice) Implements InterfaceSqlCommon(Of ClassVirtualDevice).GetListByFlag
        Return GetListByVno(sqlConn, vno)
    End Function

    ''' <summary>
    ''' Not part of the interface. It is the terminal-id counterpart of GetListByVno and returns
    ''' Nothing when the connection or query fails.
    ''' </summary>
    Public Function GetListByTid(ByVal dbStr As String, tid As String) As List(Of ClassVirtualDevice)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByTid(sqlConn, tid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetListByTid")
        End Try
        Return Nothing
    End Function

    Public Function GetListByTid(sqlConn As SqlConnection, tid As String) As List(Of ClassVirtualDevice)
        Try
            ' This uses the same substring rule as GetListByVno, applied to terminalid: tid "07"
            ' finds "10700", and a blank tid matches every non-null terminal id.
            Dim sqlstr As String = "select * FROM   virtualDevice where terminalid like '%" & Replace(Trim(tid), "'", "''") & "%'"
            Dim list As New List(Of ClassVirtualDevice)
            Using r As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassVirtualDeviceManager_ GetListByTid")
                While r.Read
                    Dim t As ClassVirtualDevice = GetClassFromReader(r)
                    If t IsNot Nothing Then list.Add(t)
                End While
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ GetListByTid")
        End Try
        Return Nothing
    End Function


#Region "新增操作"
    ''' <summary>
    ''' 新增传入的对象
    ''' </summary>
    ''' <param name="t">需要新增的对象</param>
    ''' <returns>-1失败，大于0的数为新增的行数</returns>
    ''' <remarks></remarks>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassVirtualDevice) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassVirtualDevice) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).Insert
        Try
            With t
                ' t.sn is not written and t.createDate is ignored; createDate is set from the
                ' local clock instead. Unlike Update, the values are not trimmed before their
                ' quotes are doubled.
                Dim sqlstr As String = "INSERT INTO virtualDevice " & _
                                       " (vehicleNo, terminalid, createDate)  " & _
                                       "VALUES('" & _
                                              Replace(.vehicleNo, "'", "''") & "','" & _
                                              Replace(.terminalid, "'", "''") & "' ,'" & _
                                              Now.ToString("yyyy-MM-dd'T'HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "') "
                Return SqlExecuteNonQuery(sqlConn, sqlstr)

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Insert")
        End Try
        Return -1

    End Function
#End Region

#Region "更新操作"
    ''' <summary>
    ''' 更新传入的对象
    ''' </summary>
    ''' <param name="t">需要更新的对象</param>
    ''' <returns>-1失败，大于0的数为更新影响的行数</returns>
    ''' <remarks></remarks>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassVirtualDevice) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassVirtualDevice) As Integer Implements InterfaceSqlCommon(Of ClassVirtualDevice).Update
        Try
            With t
                ' Every column except sn is rewritten, and createDate is reset to the current
                ' time. After an update it therefore holds the time of the last write, not the
                ' time of creation. Both text values are trimmed before their quotes are doubled.
                Dim sqlstr As String = "UPDATE    virtualDevice " & _
                             " SET  vehicleNo ='" & Replace(Trim(.vehicleNo), "'", "''") & "', terminalid ='" & Replace(Trim(.terminalid), "'", "''") & "', createDate ='" & Now.ToString("yyyy-MM-dd'T'HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & _
                             "' where sn=" & t.sn
                Return SqlExecuteNonQuery(sqlConn, sqlstr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVirtualDeviceManager_ Update")
        End Try
        Return -1
    End Function


#End Region

#End Region


End Class

''' <summary>
''' Plain holder for one virtualDevice row, filled by GetClassFromReader. Its sn is the key that
''' Delete, Update and GetClassBySn use, and its vehicleNo is the key of the manager's cached
''' lookup. createDate is kept as a String.
''' </summary>
Public Class ClassVirtualDevice
    ''' <summary>
    ''' 创建日期
    ''' </summary>
    ''' <remarks></remarks>
    Private createDateValue As String
    ''' <summary>
    ''' 创建日期
    ''' </summary>
    ''' <remarks></remarks>
    Property createDate() As String
        Get
            Return Me.createDateValue
        End Get
        Set(ByVal Value As String)
            Me.createDateValue = Value
        End Set
    End Property
    ''' <summary>
    ''' 终端号
    ''' </summary>
    ''' <remarks></remarks>
    Private terminalidValue As String
    ''' <summary>
    ''' 终端号
    ''' </summary>
    ''' <remarks></remarks>
    Property terminalid() As String
        Get
            Return Me.terminalidValue
        End Get
        Set(ByVal Value As String)
            Me.terminalidValue = Value
        End Set
    End Property
    ''' <summary>
    ''' 虚拟设备号
    ''' </summary>
    ''' <remarks></remarks>
    Private vehicleNoValue As String
    ''' <summary>
    ''' 虚拟设备号
    ''' </summary>
    ''' <remarks></remarks>
    Property vehicleNo() As String
        Get
            Return Me.vehicleNoValue
        End Get
        Set(ByVal Value As String)
            Me.vehicleNoValue = Value
        End Set
    End Property
    ''' <summary>
    ''' 序列号
    ''' </summary>
    ''' <remarks></remarks>
    Private snValue As Integer
    ''' <summary>
    ''' 序列号
    ''' </summary>
    ''' <remarks></remarks>
    Property sn() As Integer
        Get
            Return Me.snValue
        End Get
        Set(ByVal Value As Integer)
            Me.snValue = Value
        End Set
    End Property
End Class
