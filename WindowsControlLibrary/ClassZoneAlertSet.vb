' Describes one zone alert setting and converts it to and from a comma-joined text record.
' ToString writes sixteen fields in a fixed order, with Type as its integer value. FromStr reads
' them back from a string array in that same order, so the two must change together. Setting
' AlertTimeStr also rebuilds the AlertTime list of start/end pairs through BatchAlertTime, which
' keeps the text and the parsed pairs in step. The constructor fills in defaults, including a
' single full-day alert window.
Imports System.Xml.Serialization
Imports System.Collections.Generic
Public Class ClassZoneAlertSet
    ''' <summary>
    ''' An entry's pending edit. ClassVehicleMoveAlertProperty.GetChangedMAPList passes on only 新加
    ''' and 修改.
    ''' </summary>
    Public Enum EnumChangeType
        新加
        修改
        删除
        未动
    End Enum
    Private oprStateValue As EnumDatabaseOprState
    Private changeTypeValue As EnumChangeType
    Private typeValue As Mapx.EnumMapxObjectType
    Private nameValue As String
    Private distanceValue As Double

    Private overSpeedValue As Integer
    Private zoneStayTimeValue As Integer
    Private zoneTimeOutAlertValue As Integer
    Private zoneOutValue As Boolean
    Private zoneInValue As Boolean
    Private isZoneSortValue As Boolean
    Private isShiGuQuValue As Boolean
    Private isBusStationValue As Boolean
    Private alertToPhoneValue As Boolean
    Private vsnValue As Integer
    Private PtSnValue As Integer
    Public Overrides Function ToString() As String
        ' Type is copied into an Integer so the enum is written as its number, which FromStr reads
        ' back with CInt. Booleans appear as True or False, and a Nothing Name becomes an empty
        ' field. Example: a freshly constructed object gives
        ' "-1,0,,100,00:00-23:59,80,True,True,20,False,False,0,False,False,-1,-1".
        Dim tp As Integer = Me.Type
        Return Me.Vsn & "," & tp & "," & Me.Name & "," & Me.Distance & "," & Me.AlertTimeStr & "," & Me.OverSpeed & "," & Me.ZoneIn & "," & Me.ZoneOut & "," & Me.ZoneTimeOutAlert & "," & Me.IsZoneSort & "," & Me.IsShiGUQU & "," & Me.ZoneStayTime & "," & Me.IsBusStation & "," & Me.AlertToPhone & "," & Me.PtSn & "," & AlertSN
    End Function
    ''' <summary>
    ''' Reads fields from myStr starting at index i, in the order ToString writes them. Because i is
    ''' passed ByVal, the caller's index does not move. Text is converted implicitly, so a
    ''' non-numeric or non-Boolean field throws, is logged, and yields False, with the fields before
    ''' it already overwritten. An array too short for the fifteen required fields fails the same
    ''' way.
    ''' </summary>
    Public Function FromStr(ByVal myStr() As String, ByVal i As Integer) As Boolean
        Try
            With Me
                .Vsn = myStr(i)
                i += 1
                .Type = CInt(myStr(i))
                i += 1
                .Name = myStr(i)
                i += 1
                .Distance = myStr(i)
                i += 1
                ' Assigning AlertTimeStr also rebuilds AlertTime.
                .AlertTimeStr = myStr(i)
                i += 1
                .OverSpeed = myStr(i)
                i += 1
                .ZoneIn = myStr(i)
                i += 1
                .ZoneOut = myStr(i)
                i += 1
                .ZoneTimeOutAlert = myStr(i)
                i += 1
                .IsZoneSort = myStr(i)
                i += 1
                .IsShiGUQU = myStr(i)
                i += 1
                .ZoneStayTime = myStr(i)
                i += 1
                .IsBusStation = myStr(i)
                i += 1
                .AlertToPhone = myStr(i)
                i += 1
                .PtSn = myStr(i)
                i += 1
                ' The sixteenth field is optional. Without it, AlertSN keeps its previous value,
                ' which is -1 after construction.
                If myStr.Length > i Then
                    .AlertSN = myStr(i)
                End If
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZoneAlertSet_FromStr")
        End Try
        Return False
    End Function

    Public Property OprState() As EnumDatabaseOprState
        Get
            Return oprStateValue
        End Get
        Set(ByVal value As EnumDatabaseOprState)
            oprStateValue = value
        End Set
    End Property
    Public Property ChangeType() As EnumChangeType
        Get
            Return changeTypeValue
        End Get
        Set(ByVal value As EnumChangeType)
            changeTypeValue = value
        End Set
    End Property
    Public Property Type() As Mapx.EnumMapxObjectType
        Get
            Return typeValue
        End Get
        Set(ByVal value As Mapx.EnumMapxObjectType)
            typeValue = value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return Me.nameValue
        End Get
        Set(ByVal value As String)
            Me.nameValue = value
        End Set
    End Property
    Public Property Distance() As Double
        Get
            Return Me.distanceValue
        End Get
        Set(ByVal value As Double)
            Me.distanceValue = value
        End Set
    End Property
    Public Property OverSpeed() As Integer
        Get
            Return Me.overSpeedValue
        End Get
        Set(ByVal value As Integer)
            Me.overSpeedValue = value
        End Set
    End Property
    Public Property ZoneStayTime() As Integer
        Get
            Return Me.zoneStayTimeValue
        End Get
        Set(ByVal value As Integer)
            Me.zoneStayTimeValue = value
        End Set
    End Property
    Public Property ZoneTimeOutAlert() As Integer
        Get
            Return Me.zoneTimeOutAlertValue
        End Get
        Set(ByVal value As Integer)
            Me.zoneTimeOutAlertValue = value
        End Set
    End Property
    Public Property ZoneOut() As Boolean
        Get
            Return Me.zoneOutValue
        End Get
        Set(ByVal value As Boolean)
            Me.zoneOutValue = value
        End Set
    End Property
    Public Property ZoneIn() As Boolean
        Get
            Return Me.zoneInValue
        End Get
        Set(ByVal value As Boolean)
            Me.zoneInValue = value
        End Set
    End Property
    Public Property IsZoneSort() As Boolean
        Get
            Return Me.isZoneSortValue
        End Get
        Set(ByVal value As Boolean)
            Me.isZoneSortValue = value
        End Set
    End Property
    Public Property IsShiGUQU() As Boolean
        Get
            Return Me.isShiGuQuValue
        End Get
        Set(ByVal value As Boolean)
            Me.isShiGuQuValue = value
        End Set
    End Property
    Public Property IsBusStation() As Boolean
        Get
            Return Me.isBusStationValue
        End Get
        Set(ByVal value As Boolean)
            Me.isBusStationValue = value
        End Set
    End Property
    Public Property AlertToPhone() As Boolean
        Get
            Return Me.alertToPhoneValue
        End Get
        Set(ByVal value As Boolean)
            Me.alertToPhoneValue = value
        End Set
    End Property
    Public Property Vsn() As Integer
        Get
            Return Me.vsnValue
        End Get
        Set(ByVal value As Integer)
            Me.vsnValue = value
        End Set
    End Property
    Public Property PtSn() As Integer
        Get
            Return Me.PtSnValue
        End Get
        Set(ByVal value As Integer)
            Me.PtSnValue = value
        End Set
    End Property

    Private alertTimeStrValue As String
    Public Property AlertTimeStr() As String
        Get
            Return Me.alertTimeStrValue
        End Get
        Set(ByVal value As String)
            Me.alertTimeStrValue = value
            ' The old pairs are cleared before parsing, so AlertTime reflects only the latest
            ' string. It may end up empty or partial if parsing fails, since that error is
            ' swallowed here.
            Me.AlertTime.Clear()
            Try
                Dim Li As List(Of KeyValuePair(Of Integer, Integer)) = BatchAlertTime(value)
                For Each lesv As KeyValuePair(Of Integer, Integer) In Li
                    Me.AlertTime.Add(lesv)
                Next
            Catch ex As Exception

            End Try


        End Set
    End Property

    Private alertSnValue As Integer
    Public Property AlertSN() As Integer
        Get
            Return Me.alertSnValue
        End Get
        Set(ByVal value As Integer)
            Me.alertSnValue = value
        End Set
    End Property
    Public Function BatchAlertTime(ByVal alertTimeStr As String) As List(Of KeyValuePair(Of Integer, Integer))

        Dim alertTimes As New List(Of KeyValuePair(Of Integer, Integer))

        Try
            ' Ranges are separated by "/" and each range splits on "-". A piece that does not give
            ' exactly two parts is skipped. Example: "08:00-12:00/14:00-18:00" yields two pairs,
            ' while "08:00-12:00/bad" yields one.
            Dim times() As String = alertTimeStr.Split("/"c)
            For Each s As String In times
                Dim st() As String = s.Split("-"c)
                If st.Length = 2 Then
                    ' Key is the start of the range and Value is its end, each as converted by
                    ' ConvertTimeStringToInteger.
                    Dim lesv As New KeyValuePair(Of Integer, Integer)(ConvertTimeStringToInteger(st(0)), ConvertTimeStringToInteger(st(1)))

                    alertTimes.Add(lesv)
                End If
            Next
        Catch ex As Exception
            ' A Nothing input or a conversion error ends parsing here, and any pairs added before
            ' the error are still returned.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchAlertTime")
        End Try

        Return alertTimes
    End Function
    Private alertTimeValue As New List(Of KeyValuePair(Of Integer, Integer))
    ''' <summary>
    ''' The contents are filled only by the AlertTimeStr setter. Pairs added directly to this list
    ''' are not written back to AlertTimeStr or ToString.
    ''' </summary>
    Public ReadOnly Property AlertTime() As List(Of KeyValuePair(Of Integer, Integer))
        Get
            Return Me.alertTimeValue
        End Get

    End Property


    ''' <summary>
    ''' ChangeType is left at its first member, 新加, so a new entry counts as changed in
    ''' GetChangedMAPList. The default window "00:00-23:59" parses into one pair in AlertTime.
    ''' </summary>
    Public Sub New()
        With Me
            .AlertTimeStr = "00:00-23:59"
            .Distance = 100
            .OverSpeed = 80
            .PtSn = -1
            .AlertSN = -1
            .Vsn = -1
            .ZoneStayTime = 0
            .ZoneTimeOutAlert = 20
            .AlertToPhone = False
            .IsBusStation = False
            .IsShiGUQU = False
            .IsZoneSort = False
            .ZoneIn = True
            .ZoneOut = True
        End With
    End Sub
End Class
