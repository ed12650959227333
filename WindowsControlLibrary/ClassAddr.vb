''' <summary>
''' Holds an address string with a time and an X/Y coordinate pair. XY has no field of its own and
''' is built on each read from the current X and Y, so changing either one changes it. STime starts
''' as DateTime's default (its minimum value) until set.
''' </summary>
Public Class ClassAddr
    Dim addrValue As String
    Public Property Addr() As String
        Get
            Return addrValue
        End Get
        Set(ByVal Value As String)
            addrValue = Value
        End Set
    End Property

    Dim sTimeValue As DateTime = Nothing
    Public Property STime() As DateTime
        Get
            Return sTimeValue
        End Get
        Set(ByVal Value As DateTime)
            sTimeValue = Value
        End Set
    End Property
    Public ReadOnly Property XY As KeyValuePair(Of Decimal, Decimal)
        Get
            Return New KeyValuePair(Of Decimal, Decimal)(X, Y)
        End Get
    End Property

    Dim yValue As Decimal
    Public Property Y As Decimal
        Get
            Return yValue
        End Get
        Set(ByVal Value As Decimal)
            yValue = Value
        End Set
    End Property
    Dim xValue As Decimal
    Public Property X As Decimal
        Get
            Return xValue
        End Get
        Set(ByVal Value As Decimal)
            xValue = Value
        End Set
    End Property

End Class
