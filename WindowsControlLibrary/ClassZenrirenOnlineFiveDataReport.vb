' Reads live position data for each FiveData document whose currentState is 1, and turns every
' result row into a ClassZenrirenOnlineFiveDataReport. GetList runs one joined query over an open
' connection that the caller supplies. It passes each reader row to GetClassFromReader and keeps
' only the rows that map without error. The query has no source for the begin coordinates,
' material or addresses, so those are left empty or at their defaults.
Imports System.Data.SqlClient


Public Class ClassZenrirenOnlineFiveDataReportManager

    Public Function GetList(sqlConn As SqlConnection) As List(Of ClassZenrirenOnlineFiveDataReport)
        Try
            ' FiveData joins Vehicle on Gps_Num = TerminalID, and Vehicle joins PlanetData on
            ' VehicleSN. Both are inner joins, so a document with no matching vehicle or position
            ' row is left out. A vehicle with several PlanetData rows yields one report for each
            ' of those rows.
            Dim sqlstr As String = " SELECT     FiveData.Rcv_Name, FiveData.Doc_Number,FiveData.Send_Site_Name,planetdata.Speed," & _
              "  planetdata.SystemTime,FiveData.Car_Card_Number,FiveData.Gps_Num,FiveData.beginDate, " & _
              " PlanetData.voltage,FiveData.Carrier_Name,planetdata.Longitude,planetdata.Latitude " & _
                " FROM         FiveData INNER JOIN " & _
                  " Vehicle ON FiveData.Gps_Num = Vehicle.TerminalID INNER JOIN " & _
                  " PlanetData ON Vehicle.VehicleSN = PlanetData.VehicleSN " & _
                      " WHERE (FiveData.currentState =1)"

            ' Returning from inside Using still disposes the reader. A query with no rows gives an
            ' empty list, while any exception is logged and Nothing is returned, so callers must
            ' check for Nothing.
            Using r As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "ClassZenrirenOnlineFiveDataReportManager_GetList")
                Dim myList As New List(Of ClassZenrirenOnlineFiveDataReport)
                While r.Read()
                    Dim myitem As ClassZenrirenOnlineFiveDataReport = GetClassFromReader(r)
                    If Not myitem Is Nothing Then
                        myList.Add(myitem)
                    End If
                End While

                Return myList

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenOnlineFiveDataReportManager_GetList")
        End Try
        Return Nothing
    End Function

    Public Function GetClassFromReader(r As SqlDataReader) As ClassZenrirenOnlineFiveDataReport
        Try
            ' If any column fails to convert, such as a database null read into a Date or Decimal
            ' property, an exception is raised. The row is then logged, Nothing is returned, and
            ' GetList skips it.
            Dim myitem As New ClassZenrirenOnlineFiveDataReport
            With myitem
                .currentAddr = ""
                .beginAddr = ""
                .beginTime = r.Item("beginDate")
                ' beginVol is fixed at 0 and both addresses at empty text because the query
                ' supplies no columns for them.
                .beginVol = 0
                .currentDate = r.Item("SystemTime")
                .currentVol = r.Item("voltage")
                .doc_Number = r.Item("Doc_Number")
                .curlat = r.Item("Latitude")
                .curLng = r.Item("Longitude")
                .rcvName = r.Item("Rcv_Name")
                .SendSite = r.Item("Send_Site_Name")
                .speed = r.Item("Speed")
                .tid = r.Item("Gps_Num")
                .vendor = r.Item("Carrier_Name")
                .vno = r.Item("Car_Card_Number")

            End With
            Return myitem
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenOnlineFiveDataReportManager_GetClassFromReader")
        End Try
        Return Nothing
    End Function
End Class
Public Class ClassZenrirenOnlineFiveDataReport
    Public Property material As String

    Public Property beginLng As Decimal

    Public Property beginLat As Decimal

    Public Property curlat As Decimal

    Public Property curLng As Decimal

    Public Property vendor As String


    Public Property currentVol As Decimal

    Public Property beginVol As Decimal

    Public Property beginTime As Date

    Public Property tid As String

    Public Property vno As String

    Public Property beginAddr As String
    ''' <summary>
    ''' 当前地址
    ''' </summary>
    Public Property currentAddr As String
    ''' <summary>
    ''' 当前点时间
    ''' </summary>
    Public Property currentDate As Date
    ''' <summary>
    ''' 速度
    ''' </summary>
    Public Property speed As Decimal
    Property SendSite As String
    Property doc_Number As String
    Property rcvName As String

End Class
