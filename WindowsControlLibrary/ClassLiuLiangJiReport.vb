''' <summary>
''' Pairs a starting reading with an ending reading and derives fuel used, elapsed seconds and
''' distance from the differences between them. Each derived property reads both ends, so it throws
''' when either end is Nothing, as in unpaired reports.
''' </summary>
Public Class ClassLiuLiangJiReport
    Private preLiLiangJiValue As ClassLiuLiangJi

    Public Property PreLiuLiangJi() As ClassLiuLiangJi
        Get
            Return preLiLiangJiValue
        End Get
        Set(value As ClassLiuLiangJi)
            preLiLiangJiValue = value
        End Set
    End Property
    Private endLiuLiangJiValue As ClassLiuLiangJi

    Public Property EndLiuLiangJi() As ClassLiuLiangJi
        Get
            Return endLiuLiangJiValue
        End Get
        Set(value As ClassLiuLiangJi)
            endLiuLiangJiValue = value
        End Set
    End Property

    '行驶时的用油量
    Public ReadOnly Property InTimeOil() As Double
        Get
            ' Fuel is ΔA − ΔB + ΔC − ΔD; for example A 100→130, B 50→60, C 0→5, D 0→2 gives 30 −
            ' 10 + 5 − 2 = 23.
            Return EndLiuLiangJi.POilA - PreLiuLiangJi.POilA - (EndLiuLiangJi.POilB - PreLiuLiangJi.POilB) + (EndLiuLiangJi.POilC - PreLiuLiangJi.POilC) - (EndLiuLiangJi.POilD - PreLiuLiangJi.POilD)
        End Get
    End Property

    '完整的行驶时间 单位秒
    Public ReadOnly Property TotalTime() As Integer
        Get
            ' Whole seconds from start to end time; 08:00:00 to 08:30:00 gives 1800.
            Return CInt(DateDiff(DateInterval.Second, PreLiuLiangJi.SystemTime, EndLiuLiangJi.SystemTime))
        End Get
    End Property

    Public ReadOnly Property TotalDistance() As Double
        Get
            ' The difference is rounded to a whole number by CLng and then integer-divided by
            ' 1000, dropping the remainder; 12345.6 becomes 12346 and then 12.
            Return CLng(EndLiuLiangJi.Distance - PreLiuLiangJi.Distance) \ 1000
        End Get
    End Property
End Class
