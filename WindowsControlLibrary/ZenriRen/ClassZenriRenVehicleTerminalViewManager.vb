' Searches two database views by substring, one for terminals by terminal ID and one for vehicles
' by vehicle number, and turns each row into a small view object. Each search has a
' connection-string overload that opens a connection and hands it to the SqlConnection overload.
' That overload builds the LIKE query, reads rows through SqlGetReader and maps each row with its
' own mapper. Errors at every level are logged and turned into Nothing, so callers must tell
' Nothing (failure) from an empty list (no match).
Imports System.Data.SqlClient

Namespace ZenriRen
Public Class ClassZenrirenVehicleTerminalViewManager

    ''' <summary>
    ''' 获取车辆的终端ID，默认连接
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTerminalList(ByVal dbStr As String, ByVal tid As String) As List(Of ClassZenrirenTerminalView)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                ' Returning inside Using still disposes the connection before the caller gets the
                ' list; the inner overload catches its own errors, so this Catch sees only
                ' failures in creating or opening the connection.
                Return GetTerminalList(sqlconn, tid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenVehicleTerminalViewManager_ GetTerminalList")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' 获取车辆的终端ID
    ''' </summary>
    ''' <param name="sqlconn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTerminalList(ByVal sqlconn As SqlConnection, ByVal tid As String) As List(Of ClassZenrirenTerminalView)
        Try
            ' The input is trimmed and each single quote doubled before going between % wildcards,
            ' so "ab'c " becomes LIKE '%ab''c%'; an empty or all-blank tid gives '%%', which
            ' matches every row with a non-null terminal ID.
            Dim sql = "SELECT    GWVEHICLESN, GWTERMINALID, GWPRODUCTMODEL  FROM  v_gwTerminalInfo  where GWTERMINALID like '%" & Replace(Trim(tid), "'", "''") & "%'"
            Dim l = New List(Of ClassZenrirenTerminalView)
            ' The reader is disposed at End Using, including when a later step throws.
            Using r = SqlGetReader(sqlconn, sql, "GetTerminalList")
                While r.Read()
                    Dim t = GetZenrirenTerminalidFromRead(r)
                    ' The mapper returns Nothing for a row it cannot convert, so that row is
                    ' skipped and the rest of the list is still built.
                    If t IsNot Nothing Then l.Add(t)
                End While

            End Using
            ' An empty list here means the query ran but nothing matched.
            Return l
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenVehicleTerminalViewManager_ GetTerminalList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' CInt and CStr throw on DBNull or unconvertible values; the error is logged and Nothing is
    ''' returned, which the caller treats as "skip this row".
    ''' </summary>
    Public Function GetZenrirenTerminalidFromRead(ByVal r As SqlDataReader) As ClassZenrirenTerminalView
        Try
            Dim data = New ClassZenrirenTerminalView()
            With data
                .GWVEHICLESN = CInt(r("GWVEHICLESN"))
                .GWTERMINALID = CStr(r("GWTERMINALID"))
                .GWPRODUCTMODEL = CStr(r("GWPRODUCTMODEL"))
            End With
            Return data
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenVehicleTerminalViewManager_ GetZenrirenTerminalidFromRead")
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' 获取车辆的车牌号，默认连接
    ''' </summary>
    ''' <param name="dbStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVehicleList(ByVal dbStr As String, ByVal vno As String) As List(Of ClassZenrirenVehicleView)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetVehicleList(sqlconn, vno)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenVehicleTerminalViewManager_ GetVehicleList")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' 获取车辆的车牌号
    ''' </summary>
    ''' <param name="sqlconn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVehicleList(ByVal sqlconn As SqlConnection, ByVal vno As String) As List(Of ClassZenrirenVehicleView)
        Try
            ' This uses the same quote doubling and % wrapping as the terminal search. Only the
            ' three columns named in GetZenrirenVehicleFromRead are read from the row.
            Dim sql = "SELECT  *  FROM  v_gwVehicleInfo  where GWVEHICLENO like '%" & Replace(Trim(vno), "'", "''") & "%'"
            Dim l = New List(Of ClassZenrirenVehicleView)
            Using r = SqlGetReader(sqlconn, sql, "")
                While r.Read()
                    Dim t = GetZenrirenVehicleFromRead(r)
                    ' Rows that fail conversion are dropped, the same as in the terminal search.
                    If t IsNot Nothing Then l.Add(t)
                End While

            End Using
            Return l
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenVehicleTerminalViewManager_ GetVehicleList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same contract as the terminal mapper: any null or unconvertible column in GWVEHICLEMODEL,
    ''' GWVEHICLENO or GWVEHICLESN makes the whole row come back as Nothing.
    ''' </summary>
    Public Function GetZenrirenVehicleFromRead(ByVal r As SqlDataReader) As ClassZenrirenVehicleView
        Try
            Dim data = New ClassZenrirenVehicleView()
            With data
                .GWVEHICLEMODEL = CStr(r("GWVEHICLEMODEL"))
                .GWVEHICLENO = CStr(r("GWVEHICLENO"))
                .GWVEHICLESN = CInt(r("GWVEHICLESN"))
            End With
            Return data
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenVehicleTerminalViewManager_ GetZenrirenVehicleFromRead")
        End Try

        Return Nothing
    End Function


End Class

''' <summary>
''' The constructor gives empty strings and -1, so a freshly created object never holds Nothing in
''' its text fields.
''' </summary>
Public Class ClassZenrirenVehicleView
    Public Sub New()
        ''默认值
        With Me
            .GWVEHICLEMODEL = ""
            .GWVEHICLENO = ""
            .GWVEHICLESN = -1
        End With
    End Sub

    Public Property GWVEHICLEMODEL As String
    Public Property GWVEHICLENO As String
    Public Property GWVEHICLESN As Integer
End Class


''' <summary>
''' Defaults match the vehicle view: empty strings and -1 for the sequence number.
''' </summary>
Public Class ClassZenrirenTerminalView
    Public Property GWTERMINALID As String
    Public Property GWPRODUCTMODEL As String
    Public Property GWVEHICLESN As Integer

    Public Sub New()
        '默认值
        With Me
            .GWPRODUCTMODEL = ""
            .GWTERMINALID = ""
            .GWVEHICLESN = -1
        End With
    End Sub
End Class

End Namespace
