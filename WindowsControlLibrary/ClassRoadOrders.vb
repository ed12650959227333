''' <summary>
''' A serializable record describing one road order: its centre, creator, operation state, name,
''' serial number, creation time, and two sets of zone serial numbers. Each zone set is stored both
''' as a "*"-separated string and as a parsed integer list, and the list is rebuilt whenever the
''' string is assigned. FromRoadDetails copies fields from a ClassRoadDetails. ToString and FromStr
''' write and read the same eight fields in the same comma-separated order, so a string produced by
''' ToString and split on commas can be loaded back with FromStr.
''' </summary>
<Serializable()> _
Public Class ClassRoadOrders
    Private createManValue As String

    Public Property createMan As String
        Get
            Return createManValue
        End Get
        Set(ByVal value As String)
            createManValue = value
        End Set
    End Property
    Private oprStateValue As EnumDatabaseOprState

    Public Property oprState As EnumDatabaseOprState
        Get
            Return oprStateValue
        End Get
        Set(ByVal value As EnumDatabaseOprState)
            oprStateValue = value
        End Set
    End Property

    ''' <summary>
    ''' Only the zoneList setter fills this list, and it replaces it with a new list object each
    ''' time, so a reference obtained before that assignment keeps the old contents.
    ''' </summary>
    Private zoneSnListArrValue As New List(Of Integer)
    Public ReadOnly Property ZoneSnListArr As List(Of Integer)
        Get
            Return zoneSnListArrValue
        End Get
    End Property
    Private avoidZoneListValue As String

    Public Property avoidZoneList As String
        Get
            Return avoidZoneListValue
        End Get
        Set(ByVal value As String)
            avoidZoneListValue = value
            ' For example, "3*7**12" splits into "3", "7", "", "12" and becomes the list 3, 7, 12.
            Dim snStrArr = value.Split("*"c)
            Dim p As New List(Of Integer)
            For Each sid In snStrArr
                ' Leading, trailing or doubled separators produce empty pieces, and those are
                ' skipped, so "" yields an empty list; a piece that is not an integer makes CInt
                ' throw, and a Nothing value makes Split throw.
                If sid.Length > 0 Then
                    p.Add(CInt(sid))
                End If
            Next
            avoidZoneSnListArrValue = p
        End Set
    End Property
    Private avoidZoneSnListArrValue As New List(Of Integer)

    ''' <summary>
    ''' Assigning the list directly does not rewrite avoidZoneList, so ToString still writes the
    ''' previously assigned string.
    ''' </summary>
    Public Property avoidZoneSnListArr As List(Of Integer)
        Get
            Return avoidZoneSnListArrValue
        End Get
        Set(ByVal value As List(Of Integer))
            avoidZoneSnListArrValue = value
        End Set
    End Property

    Private zoneListValue As String
    Public Property zoneList As String
        Get
            Return zoneListValue
        End Get
        Set(ByVal value As String)
            zoneListValue = value
            ' Uses the same parsing as avoidZoneList, including skipping empty pieces and throwing
            ' on non-integer pieces.
            Dim snStrArr = value.Split("*"c)
            Dim p As New List(Of Integer)
            For Each sid In snStrArr
                If sid.Length > 0 Then
                    p.Add(CInt(sid))
                End If
            Next
            zoneSnListArrValue = p
        End Set
    End Property
    Private orderNameValue As String

    Public Property orderName As String
        Get
            Return orderNameValue
        End Get
        Set(ByVal value As String)
            orderNameValue = value
        End Set
    End Property
    Private createDateValue As DateTime = Now

    Public Property createDate As DateTime
        Get
            Return createDateValue
        End Get
        Set(ByVal value As DateTime)
            createDateValue = value
        End Set
    End Property
    Private centersnValue As Integer

    Public Property centersn As Integer
        Get
            Return centersnValue
        End Get
        Set(ByVal value As Integer)
            centersnValue = value
        End Set
    End Property
    Private orderSnValue As Integer

    Public Property orderSn As Integer
        Get
            Return orderSnValue
        End Get
        Set(ByVal value As Integer)
            orderSnValue = value
        End Set
    End Property

    ''' <summary>
    ''' Copies seven fields; avoidZoneList and avoidZoneSnListArr keep whatever values this instance
    ''' already had.
    ''' </summary>
    Sub FromRoadDetails(rd As ClassRoadDetails)
        With Me
            .centersn = rd.centersn
            .createDate = rd.createDate
            .createMan = rd.createMan
            .oprState = rd.oprState
            .orderName = rd.orderName
            .orderSn = rd.orderSn
            ' Assigning through the property, rather than the field, is what rebuilds
            ' ZoneSnListArr from the copied string.
            .zoneList = rd.zoneList
        End With
    End Sub

    ''' <summary>
    ''' Reads fields positionally in ToString's order: centersn, createDate, oprState, orderName,
    ''' orderSn, zoneList, createMan, avoidZoneList; entries beyond the eighth are ignored.
    ''' </summary>
    Function FromStr(str() As String) As Boolean
        Dim strIndex As Integer = 0
        ' A short array returns False with nothing changed, but a conversion failure later throws
        ' and leaves the fields before it already overwritten.
        If str.Length < 8 Then Return False
        With Me
            .centersn = CInt(str(strIndex))
            strIndex += 1
            ' The date is stored as a millisecond count and converted back with GetDateFromUtcMs,
            ' the counterpart of ConvertDateToUtcMs in ToString.
            .createDate = GetDateFromUtcMs(CLng(str(strIndex)))
            strIndex += 1
            .oprState = CType(CByte(str(strIndex)), EnumDatabaseOprState)
            strIndex += 1
            .orderName = str(strIndex)
            strIndex += 1
            .orderSn = CInt(str(strIndex))

            strIndex += 1
            .zoneList = str(strIndex)
            strIndex += 1
            .createMan = str(strIndex)
            strIndex += 1
            .avoidZoneList = str(strIndex)
            Return True
        End With
    End Function

    ''' <summary>
    ''' Joins fields with commas and no escaping, so reading the result back with FromStr only works
    ''' when no text field contains a comma.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return (.centersn) & "," & ConvertDateToUtcMs(.createDate) & "," & CByte(.oprState) & "," & .orderName & "," & .orderSn & "," & .zoneList & "," & .createMan & "," & .avoidZoneList
        End With
    End Function

    ''' <summary>
    ''' Setting both zone strings to "" leaves both lists empty and non-null; orderName defaults to
    ''' the creation time as 14 digits in yyyyMMddHHmmss form.
    ''' </summary>
    Public Sub New()
        With Me
            .centersn = -1
            .createDate = Now()
            .orderName = Date.Now.ToString("yyyyMMddHHmmss")
            .orderSn = -1
            .zoneList = ""
            .avoidZoneList = ""
        End With
    End Sub
End Class
