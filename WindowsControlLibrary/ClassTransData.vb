''' <summary>
''' Holds one transfer record: a serial number, two text identifiers, two timestamps and ten numeric
''' readings, all as plain get/set properties with no validation. ToString flattens the record into
''' fifteen pipe-separated fields in a fixed order, and FromStr reads that same order back into the
''' properties. The two must be changed together so that text written by one stays readable by the
''' other.
''' </summary>
Public Class ClassTransData
    Private data1Value As Double
    Private data2Value As Double
    Private data3Value As Double
    Private data4Value As Double
    Private data5Value As Double
    Private data6Value As Double
    Private data7Value As Double
    Private data8Value As Double
    Private data9Value As Double
    Private data10Value As Double

    Private terminalidValue As String
    ''' <summary>
    ''' Both dates start as DateTime's default value (year 1, midnight) until set, and ToString
    ''' writes that value as it is.
    ''' </summary>
    Private recDateValue As DateTime = New DateTime
    Private writeDateValue As DateTime = New DateTime
    Private snValue As Integer
    Private vnoValue As String
    Public Property Data1() As Double
        Get

            Return Me.data1Value
        End Get
        Set(ByVal value As Double)
            Me.data1Value = value
        End Set
    End Property
    Public Property Data2() As Double
        Get

            Return Me.data2Value
        End Get
        Set(ByVal value As Double)
            Me.data2Value = value
        End Set
    End Property
    Public Property Data3() As Double
        Get

            Return Me.data3Value
        End Get
        Set(ByVal value As Double)
            Me.data3Value = value
        End Set
    End Property
    Public Property Data4() As Double
        Get

            Return Me.data4Value
        End Get
        Set(ByVal value As Double)
            Me.data4Value = value
        End Set
    End Property
    Public Property Data5() As Double
        Get

            Return Me.data5Value
        End Get
        Set(ByVal value As Double)
            Me.data5Value = value
        End Set
    End Property
    Public Property Data6() As Double
        Get

            Return Me.data6Value
        End Get
        Set(ByVal value As Double)
            Me.data6Value = value
        End Set
    End Property
    Public Property Data7() As Double
        Get

            Return Me.data7Value
        End Get
        Set(ByVal value As Double)
            Me.data7Value = value
        End Set
    End Property
    Public Property Data8() As Double
        Get

            Return Me.data8Value
        End Get
        Set(ByVal value As Double)
            Me.data8Value = value
        End Set
    End Property
    Public Property Data9() As Double
        Get

            Return Me.data9Value
        End Get
        Set(ByVal value As Double)
            Me.data9Value = value
        End Set
    End Property
    Public Property Data10() As Double
        Get

            Return Me.data10Value
        End Get
        Set(ByVal value As Double)
            Me.data10Value = value
        End Set
    End Property
    Public Property terminalid() As String
        Get
            Return Me.terminalidValue
        End Get
        Set(ByVal value As String)
            Me.terminalidValue = value
        End Set
    End Property

    Public Property RecDate() As DateTime
        Get
            Return Me.recDateValue
        End Get
        Set(ByVal value As DateTime)
            Me.recDateValue = value
        End Set
    End Property

    Public Property WriteDate() As DateTime
        Get
            Return Me.writeDateValue
        End Get
        Set(ByVal value As DateTime)
            Me.writeDateValue = value
        End Set
    End Property

    Public Property sn() As Integer
        Get
            Return Me.snValue
        End Get
        Set(ByVal value As Integer)
            Me.snValue = value
        End Set
    End Property
    Public Property Vno() As String
        Get
            Return Me.vnoValue
        End Get
        Set(ByVal value As String)
            Me.vnoValue = value
        End Set
    End Property
    ''' <summary>
    ''' Fields are joined in the order sn, Vno, terminalid, RecDate, WriteDate, then Data1 to
    ''' Data10, giving 14 separators. Numbers and dates are formatted with the current culture, and
    ''' a Nothing string becomes empty, so a record with no terminalid still yields fifteen fields.
    ''' A '|' inside Vno or terminalid would add a field and shift every later value when read back.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return .sn & "|" & .Vno & "|" & .terminalid & "|" & _
            .RecDate & "|" & .WriteDate & "|" & .Data1 & "|" & .Data2 & "|" & .Data3 & "|" & _
            .Data4 & "|" & .Data5 & "|" & .Data6 & "|" & .Data7 & "|" & _
            .Data8 & "|" & .Data9 & "|" & .Data10
        End With
    End Function
    ''' <summary>
    ''' Returns True only when at least fifteen fields are present and every one converts, and
    ''' fields after the fifteenth are ignored. With fewer than fifteen, for example ten, it returns
    ''' False and leaves the object untouched. A Nothing argument throws inside the Try and also
    ''' returns False.
    ''' </summary>
    Public Function FromStr(ByVal str As String) As Boolean
        Try
            ' Empty segments are kept, so "||" produces an empty field: Vno and terminalid accept
            ' it, but the numeric and date properties fail to convert it.
            Dim split As String() = str.Split("|"c)
            If split.Length >= 15 Then
                With Me
                    Dim i As Integer = 0
                    ' Each assignment relies on implicit conversion from string to the property's
                    ' type under the current culture, so text must be parsed under the culture
                    ' ToString wrote it in. If one field fails, for example Data3 = "abc", the
                    ' exception is swallowed and False is returned, but sn through Data2 keep the
                    ' values already assigned.
                    .sn = split(i)
                    i += 1
                    .Vno = split(i)
                    i += 1
                    .terminalid = split(i)
                    i += 1
                    .RecDate = split(i)
                    i += 1
                    .WriteDate = split(i)
                    i += 1
                    .Data1 = split(i)
                    i += 1
                    .Data2 = split(i)
                    i += 1
                    .Data3 = split(i)

                    i += 1
                    .Data4 = split(i)
                    i += 1
                    .Data5 = split(i)
                    i += 1
                    .Data6 = split(i)
                    i += 1
                    .Data7 = split(i)
                    i += 1
                    .Data8 = split(i)
                    i += 1
                    .Data9 = split(i)
                    i += 1
                    .Data10 = split(i)
                    i += 1
                End With
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function


End Class
