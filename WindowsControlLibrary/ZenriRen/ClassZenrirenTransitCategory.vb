' Holds data for one transit record that moves through send, in-transit, store, out-transit and
' station-unload stages, together with query-result containers and per-project count reports.
' ClassZenriRenTransitCategory extends ClassFiveDetailData, starts every field at an empty string,
' zero or the current time, and flattens itself into one comma-separated line. The query results
' group these records with carrier, vehicle and count-report lists. Each count report derives its
' total from four component counts.
Namespace ZenriRen
Public Class ClassZenriRenTransitCategory
    Inherits ClassFiveDetailData


    Public Property send_Name As String
    Public Property Send_Site_Name As String
    Public Overrides Function toString() As String
        ' Joins 29 values in a fixed order, with the base class's text last; Send_Site_Name is not
        ' among them.
        Return String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},{12},{13},{14},{15},{16},{17},{18},{19},{20},{21},{22},{23},{24},{25},{26},{27},{28}", createDate, currentState, doc_number, Header_Id, InTransitCarrier, InTransitDate, InTransitUnloadDate, InTransitUnloadImei, InTransitUnloadMan, Line_Id, OutTransitCarrier, OutTransitDate, OutTransitImei, OutTransitMan, rec_Name, sn, StationUnloadDate, StationUnloadImei, StationUnloadMan, TransitCarrier, TransitStoreDate, TransitStoreImei, TransitStoreMan, TransitType, OutTransitVehicleNo, OutTransitTerminalid, send_Name, isTransitStart, MyBase.ToString)
    End Function

    Public Property isTransitStart As Boolean
    ''' <summary>
    ''' Every date is set to Now, so a new record shows its construction time in each stage rather
    ''' than the type's default. The record starts in state 未出发 with zone type 项目中转库.
    ''' </summary>
    Public Sub New()
        createDate = Now
        currentState = EnumFiveDataState.未出发
        doc_number = ""
        Header_Id = ""
        InTransitCarrier = ""
        InTransitDate = Now
        InTransitUnloadDate = Now
        InTransitUnloadImei = ""
        InTransitUnloadMan = ""
        OutTransitCarrier = ""
        OutTransitDate = Now
        OutTransitImei = ""
        OutTransitMan = ""
        OutTransitVehicleNo = ""
        OutTransitTerminalid = ""
        rec_Name = ""
        sn = 0
        StationUnloadDate = Now
        StationUnloadImei = ""
        StationUnloadMan = ""
        TransitCarrier = ""
        TransitStoreDate = Now
        TransitStoreImei = ""
        TransitStoreMan = ""
        TransitType = Mapx.EnumMapxZoneType.项目中转库
        Send_Site_Name = ""
        send_Name = ""
    End Sub
    Public Property OutTransitVehicleNo As String
    Public Property rec_Name As String
    Public Property doc_number As String
    Public Property InTransitCarrier As String

    Public Property InTransitDate As Date

    Public Property InTransitUnloadDate As Date

    Public Property InTransitUnloadMan As String

    Public Property InTransitUnloadImei As String

    Public Property TransitCarrier As String

    Public Property TransitStoreDate As Date

    Public Property TransitStoreMan As String

    Public Property TransitStoreImei As String

    Public Property OutTransitCarrier As String

    Public Property OutTransitDate As Date

    Public Property OutTransitMan As String

    Public Property OutTransitImei As String

    Public Property StationUnloadDate As Date


    Public Property OutTransitTerminalid As String

    Public Property StationUnloadMan As String

    Public Property StationUnloadImei As String

    Public Property TransitType As Mapx.EnumMapxZoneType

End Class

Public Class ClassZenrirenTransitQueryResult

    ''' <summary>
    ''' The initializer gives each list an empty instance, so callers can add items without creating
    ''' one first.
    ''' </summary>
    Property categoryList As New List(Of ClassZenriRenTransitCategory)

    Property carrierList As New List(Of ClassZenrirenTransitCarrier)

    Property vehicleList As New List(Of ClassZenrirenTransitVehicle)

End Class

Public Class ClassZenrirenTransitCategoryQueryResult
    Property categoryList As New List(Of ClassZenriRenTransitCategory)
    Property countReportList As New List(Of ClassZenriRenTransitCategoryQueryCountReport)

    Property projName As String

    ''' <summary>
    ''' Unlike the other two counts, this one has no New, so it stays Nothing until a caller assigns
    ''' it.
    ''' </summary>
    Property inTransitCount As ClassZenrirenTransitCategoryCountReports

    Property outTransitCount As New ClassZenrirenTransitCategoryCountReports

    Property subCount As New ClassZenrirenTransitCategoryCountReports

    Public Sub New()
        ' Replaces the list the property initializer already created with another empty list;
        ' countReportList keeps its initializer's instance.
        categoryList = New List(Of ClassZenriRenTransitCategory)
    End Sub

End Class

Public Class ClassZenriRenTransitCategoryQueryCountReport
    Property projName As String

    ''' <summary>
    ''' Has no initializer, so it is Nothing until assigned, while outTransitCount and subCount
    ''' start as empty reports.
    ''' </summary>
    Property inTransitCount As ClassZenrirenTransitCategoryCountReports


    Property outTransitCount As New ClassZenrirenTransitCategoryCountReports

    Property subCount As New ClassZenrirenTransitCategoryCountReports
End Class

Public Class ClassZenrirenTransitCategoryCountReports

    Public Property turbinCount As Integer


    Public Property rotorCount As Integer


    Public Property motorCount As Integer


    Public Property bladeCount As Integer

    Private totalCountValue As Integer

    ''' <summary>
    ''' The getter always returns the sum of the four counts; for example, 3 blades, 1 motor, 1
    ''' rotor and 1 turbine give 6. A value passed to the setter is stored in totalCountValue, which
    ''' the getter does not read.
    ''' </summary>
    Property totalCount As Integer
        Get
            Return Me.bladeCount + Me.motorCount + Me.rotorCount + Me.turbinCount
        End Get
        Set(ByVal value As Integer)
            totalCountValue = value
        End Set
    End Property

    Public Overrides Function toString() As String
        ' totalCount here is the derived sum, so it always agrees with the four counts printed
        ' before it.
        Return String.Format("bladeCount:{0}, motorCount:{1}, rotorCount:{2}, turbinCount:{3},totalCount:{4}", bladeCount, motorCount, rotorCount, turbinCount, totalCount)
    End Function

End Class
End Namespace
