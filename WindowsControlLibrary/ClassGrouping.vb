''' <summary>
''' Holds one grouping row: a vehicle serial, a group id, a center serial and an auto-receive flag,
''' each in a plain backing field with no validation. ToString and FromStr use the same
''' comma-separated field order, so a ToString result split on commas can be passed back to FromStr.
''' </summary>
Public Class ClassGrouping
    Private snValue As Integer
    Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(value As Integer)
            snValue = value
        End Set
    End Property
    Private AutoReceiveValue As Boolean
    Property AutoReceive As Boolean
        Get
            Return AutoReceiveValue
        End Get
        Set(ByVal Value As Boolean)
            AutoReceiveValue = Value
        End Set
    End Property

    Private CenterSNValue As Integer
    Property CenterSN As Integer
        Get
            Return CenterSNValue
        End Get
        Set(ByVal Value As Integer)
            CenterSNValue = Value
        End Set
    End Property

    Private VehicleSNValue As Integer
    Property VehicleSN As Integer
        Get
            Return VehicleSNValue
        End Get
        Set(ByVal Value As Integer)
            VehicleSNValue = Value
        End Set
    End Property

    Private GroupIDValue As Integer
    Property GroupID As Integer
        Get
            Return GroupIDValue
        End Get
        Set(ByVal Value As Integer)
            GroupIDValue = Value
        End Set
    End Property


    ''' <summary>
    ''' Boolean formats as True or False, so VehicleSN 12, GroupID 3, CenterSN 1 and AutoReceive
    ''' True give "12,3,1,True".
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return .VehicleSN & "," & .GroupID & "," & .CenterSN & "," & .AutoReceive
        End With
    End Function
    Public Function FromStr(ByVal myStr() As String) As Boolean
        Try
            ' Fewer than four items returns False before any property changes; items past the
            ' fourth are ignored; a Nothing array throws into the Catch and also returns False.
            If myStr.Length < 4 Then Return False
            With Me
                Dim cnt As Integer = 0
                ' Each item is converted implicitly to the property type. A failed conversion
                ' jumps to the Catch and returns False, but the properties set before it keep
                ' their new values.
                .VehicleSN = myStr(cnt)
                cnt = cnt + 1
                .GroupID = myStr(cnt)
                cnt = cnt + 1
                .CenterSN = myStr(cnt)
                cnt = cnt + 1
                .AutoReceive = myStr(cnt)
                cnt = cnt + 1
            End With
            Return True
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GroupingFromStr")
        End Try
        Return False
    End Function


End Class
