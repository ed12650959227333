' Maps rows of the ZenrirenAutoUnloadConfig table to ClassZenrirenAutoUnloadConfig objects and
' back, through delete, lookup, list, insert and update operations whose SQL is built as text. The
' connection-string overloads open a connection, pass it to the matching connection overload, and
' dispose it when that call returns. The connection overloads build the statement and hand it to
' SqlExecuteNonQuery or SqlGetReader. All row reading goes through GetClassFromReader, which
' copies seven columns into a new object. Before projectName is embedded it is trimmed and its
' single quotes are doubled, and decimal values are written with invariant culture.
Namespace ZenriRen
''' <summary>
''' Stores and reads ZenrirenAutoUnloadConfig rows. Most operations come in two overloads: one takes
''' a connection string and opens and disposes its own connection, the other runs on a connection
''' the caller has already opened. Failures are logged, never thrown; counts come back as -1 and
''' objects or lists as Nothing.
''' </summary>
Public Class ClassZenrirenAutoUnloadConfigManager
    Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig)
    ''' <summary>
    ''' Only t.sn is used to pick the row. The inner overload logs its own failures, so this catch
    ''' mainly sees a bad connection string or a failed Open. A Nothing t fails inside the inner
    ''' call and also comes back as -1.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassZenrirenAutoUnloadConfig) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).Delete
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                ' Returning inside the Using still disposes the connection, after the inner call
                ' has produced its result.
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenrirenAutoUnloadConfig) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).Delete
        Try
            ' sn is an Integer, so it is concatenated as plain digits and needs no quoting.
            Dim sql As String = "delete from ZenrirenAutoUnloadConfig where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Takes the key directly instead of an object and forwards to DeleteBySn, which runs the same
    ''' statement as Delete.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).DeleteByFlag
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function DeleteBySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).DeleteByFlag
        Try
            Dim sql As String = "delete from ZenrirenAutoUnloadConfig where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The object is fully built from the reader before the connection is disposed, so it stays
    ''' usable after this returns.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal sn As Integer) As ClassZenrirenAutoUnloadConfig Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).GetClassByFlag
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByProjectName(ByVal dbStr As String, ByVal ProjectName As String) As ClassZenrirenAutoUnloadConfig Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).GetClassByFlag
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByProjectName(sqlConn, ProjectName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ GetClassByProjectName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns only the first matching row. With no match the loop body never runs and Nothing is
    ''' returned, the same value used for errors, so callers can't tell "not found" from a failure.
    ''' </summary>
    Public Function GetClassBySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As ClassZenrirenAutoUnloadConfig Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).GetClassByFlag
        Try
            Dim sql As String = "select * from ZenrirenAutoUnloadConfig where sn=" & sn
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sql, "GetClassBySn")
                ' The While acts as an If: Return leaves on the first row, and the Using disposes
                ' the reader on the way out.
                While (reader.Read())
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByProjectName(ByVal sqlConn As SqlClient.SqlConnection, ByVal ProjectName As String) As ClassZenrirenAutoUnloadConfig Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).GetClassByFlag
        Try
            ' Exact match after trimming and doubling quotes, so " A'B " becomes
            ' projectName='A''B'. The statement has no ORDER BY, so if several rows share the
            ' name, whichever row the reader yields first is returned.
            Dim sql As String = "select * from ZenrirenAutoUnloadConfig where projectName='" & Replace(Trim(ProjectName), "'", "''") & "'"
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sql, "GetClassByProjectName")
                While (reader.Read())
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ GetClassByProjectName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Each column is converted implicitly from the Item object to the property type. A DBNull
    ''' value or a missing column throws, is logged, and yields Nothing for that row instead of a
    ''' half-filled object.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassZenrirenAutoUnloadConfig Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).GetClassFromReader
        Try
            Dim t As New ClassZenrirenAutoUnloadConfig
            With t
                .createDate = r.Item("createDate")
                .delayDistance = r.Item("delayDistance")
                .delayInTime = r.Item("delayInTime")
                .delayOutTime = r.Item("delayOutTime")
                .projectName = r.Item("projectName")
                .nameType = r.Item("nameType")
                .sn = r.Item("sn")
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassZenrirenAutoUnloadConfig) Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Combines a substring match on projectName with a filter on nameType. Connection handling is
    ''' the same as in the other connection-string overloads.
    ''' </summary>
    Public Function GetListByProjectName(ByVal dbStr As String, ByVal projectName As String, ByVal nameType As EnumZenrirenAutoUnloadNameType) As List(Of ClassZenrirenAutoUnloadConfig)
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByProjectName(sqlConn, projectName, nameType)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ GetListByProjectName")
        End Try
        Return Nothing
    End Function

    Public Function GetListByProjectName(ByVal sqlConn As SqlClient.SqlConnection, ByVal projectName As String, ByVal nameType As EnumZenrirenAutoUnloadNameType) As List(Of ClassZenrirenAutoUnloadConfig)
        Try
            ' This default statement matches the substring only. It is kept when nameType is none
            ' of the three cases below. For example, "ab" gives like '%ab%', which matches both
            ' "ab" and "xaby".
            Dim sql As String = "select * from ZenrirenAutoUnloadConfig where projectName like '%" & Replace(Trim(projectName), "'", "''") & "%' "
            ' Enum values are joined into the SQL as their underlying numbers. 全部 keeps rows whose
            ' nameType is 片区 or 项目, so a row with any other stored nameType is left out even when
            ' its name matches.
            Select Case nameType
                Case EnumZenrirenAutoUnloadNameType.全部
                    sql = "select * from ZenrirenAutoUnloadConfig where projectName like '%" & Replace(Trim(projectName), "'", "''") & "%' and (nameType=" & EnumZenrirenAutoUnloadNameType.片区 & " or nameType=" & EnumZenrirenAutoUnloadNameType.项目 & " ) "
                Case EnumZenrirenAutoUnloadNameType.片区
                    sql = "select * from ZenrirenAutoUnloadConfig where projectName like '%" & Replace(Trim(projectName), "'", "''") & "%' and (nameType=" & EnumZenrirenAutoUnloadNameType.片区 & " ) "
                Case EnumZenrirenAutoUnloadNameType.项目
                    sql = "select * from ZenrirenAutoUnloadConfig where projectName like '%" & Replace(Trim(projectName), "'", "''") & "%' and (nameType=" & EnumZenrirenAutoUnloadNameType.项目 & " ) "
            End Select
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sql, "GetListByProjectName")
                ' An empty result gives an empty list, not Nothing. A row that GetClassFromReader
                ' fails to convert is skipped, and the remaining rows are still read.
                Dim list As New List(Of ClassZenrirenAutoUnloadConfig)
                Dim t As ClassZenrirenAutoUnloadConfig
                While (reader.Read())
                    t = GetClassFromReader(reader)
                    If Not t Is Nothing Then
                        list.Add(t)
                    End If
                End While
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ GetListByProjectName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Name-only variant: it applies no nameType filter.
    ''' </summary>
    Public Function GetListByProjectName(ByVal dbStr As String, ByVal projectName As String) As List(Of ClassZenrirenAutoUnloadConfig) Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).GetListByFlag
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByProjectName(sqlConn, projectName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ GetListByProjectName")
        End Try
        Return Nothing
    End Function
    Public Function GetListByProjectName(ByVal sqlConn As SqlClient.SqlConnection, ByVal projectName As String) As List(Of ClassZenrirenAutoUnloadConfig) Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).GetListByFlag

        Try
            ' Substring match across every nameType, with the same trimming and quote doubling as
            ' the filtered overload.
            Dim sql As String = "select * from ZenrirenAutoUnloadConfig where projectName like '%" & Replace(Trim(projectName), "'", "''") & "%'"
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sql, "GetListByProjectName")
                Dim list As New List(Of ClassZenrirenAutoUnloadConfig)
                Dim t As ClassZenrirenAutoUnloadConfig
                While (reader.Read())
                    t = GetClassFromReader(reader)
                    If Not t Is Nothing Then
                        list.Add(t)
                    End If
                End While
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ GetListByProjectName")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As List(Of ClassZenrirenAutoUnloadConfig) Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' The inner overload decides which fields of t are actually stored; sn and createDate from t
    ''' are not used.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassZenrirenAutoUnloadConfig) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).Insert
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Writes six columns. sn is not written, and createDate is stamped with the current time
    ''' instead of t.createDate. Because the decimals use invariant culture, a delay of 1.5 is sent
    ''' as 1.5. Under a comma-decimal culture it would become 1,5, which would split into two SQL
    ''' values and break the column count.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenrirenAutoUnloadConfig) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).Insert
        Try
            With t
                Dim sql As String = "INSERT INTO ZenrirenAutoUnloadConfig  " & _
                  " (projectName, delayInTime, delayOutTime, delayDistance, createDate, nameType) " & _
                  " VALUES " & _
                  " ('" & Replace(Trim(.projectName), "'", "''") & "'," & _
                  .delayInTime.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & _
                  .delayOutTime.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & _
                  .delayDistance.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'" & _
                  ToSqlDateText(Now) & "'," & _
                  .nameType & _
                  ")"
                Return SqlExecuteNonQuery(sqlConn, sql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Same wrapping as Insert: only connection failures reach this catch, since the inner overload
    ''' logs its own.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassZenrirenAutoUnloadConfig) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).Update
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Finds the row by t.sn and overwrites every other column. createDate is reset to the current
    ''' time, so after an update it holds the time of the last write, not of the first insert.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenrirenAutoUnloadConfig) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenAutoUnloadConfig).Update
        Try
            Dim sql As String = "UPDATE    ZenrirenAutoUnloadConfig  " & _
                "SET  projectName ='" & Replace(Trim(t.projectName), "'", "''") & "', " & _
                        "delayInTime =" & t.delayInTime.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & _
                        "delayOutTime =" & t.delayOutTime.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & _
                        "delayDistance =" & t.delayDistance.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",nameType=" & t.nameType & ", " & _
                        "createDate ='" & ToSqlDateText(Now) & "' where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenAutoUnloadConfigManager_ Update")
        End Try
        Return -1
    End Function

End Class

''' <summary>
''' Holds one table row. Its property names match the column names that GetClassFromReader reads and
''' that the manager writes.
''' </summary>
Public Class ClassZenrirenAutoUnloadConfig

    ''' <summary>
    ''' In SQL built by the manager this is stored and compared as the enum's underlying number.
    ''' </summary>
    Public Property nameType() As EnumZenrirenAutoUnloadNameType
        Get
            Return nameTypeValue
        End Get
        Set(ByVal value As EnumZenrirenAutoUnloadNameType)
            nameTypeValue = value
        End Set
    End Property
    Private nameTypeValue As EnumZenrirenAutoUnloadNameType

    ''' <summary>
    ''' Written with invariant culture by Insert and Update, like the other two delay values.
    ''' </summary>
    Public Property delayOutTime() As Decimal
        Get
            Return delayOutTimeValue
        End Get
        Set(ByVal value As Decimal)
            delayOutTimeValue = value
        End Set
    End Property
    Private delayOutTimeValue As Decimal

    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property
    ''' <summary>
    ''' The constructor overwrites this initial value with Now.
    ''' </summary>
    Private createDateValue As New Date

    Public Property delayDistance() As Decimal
        Get
            Return delayDistanceValue
        End Get
        Set(ByVal value As Decimal)
            delayDistanceValue = value
        End Set
    End Property
    Private delayDistanceValue As Decimal

    Public Property delayInTime() As Decimal
        Get
            Return delayInTimeValue
        End Get
        Set(ByVal value As Decimal)
            delayInTimeValue = value
        End Set
    End Property
    Private delayInTimeValue As Decimal

    Public Property projectName() As String
        Get
            Return projectNameValue
        End Get
        Set(ByVal value As String)
            projectNameValue = value
        End Set
    End Property
    ''' <summary>
    ''' The constructor sets this to "". Insert and Update trim it, so leading and trailing spaces
    ''' are not stored.
    ''' </summary>
    Private projectNameValue As String

    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property
    ''' <summary>
    ''' Row key used by Delete, GetClassBySn and Update. Insert never sends it.
    ''' </summary>
    Private snValue As Integer


    ''' <summary>
    ''' Defaults are zero delays, an empty name, nameType 项目, createDate set to now, and sn -1.
    ''' Insert ignores sn, so the -1 never reaches an inserted row. Calling Update or Delete on a
    ''' default-constructed object targets sn=-1.
    ''' </summary>
    Public Sub New()
        With Me
            .createDate = Now()
            .delayDistance = 0
            .delayInTime = 0
            .projectName = ""
            .sn = -1
            .delayOutTime = 0
            .nameType = EnumZenrirenAutoUnloadNameType.项目
        End With
    End Sub
End Class
End Namespace
