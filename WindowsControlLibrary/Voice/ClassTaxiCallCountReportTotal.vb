' Holds one combined report: a list of per-entry ClassTaxiCallCountReport records, a separate
' total record, a date and a free-form tag. Each is exposed through a plain read/write property
' with no validation.
Namespace Voice
    Public Class ClassTaxiCallCountReportTotal
        ''' <summary>
        ''' Defaults to the local time at construction, not to a date with zero time.
        ''' </summary>
        Private callDateValue As DateTime = Now
        ''' <summary>
        ''' Both start as new empty instances, so they are not Nothing unless a setter assigns
        ''' Nothing. Nothing here sums details into totalReport.
        ''' </summary>
        Private detailsValue As New List(Of ClassTaxiCallCountReport)
        Private totalReportValue As New ClassTaxiCallCountReport
        Private tagValue As String

        Public Property callDate() As DateTime
            Get
                Return callDateValue
            End Get
            Set(ByVal value As DateTime)
                callDateValue = value
            End Set
        End Property

        Public Property details() As List(Of ClassTaxiCallCountReport)
            Get
                Return detailsValue
            End Get
            Set(ByVal value As List(Of ClassTaxiCallCountReport))
                detailsValue = value
            End Set
        End Property

        Public Property totalReport() As ClassTaxiCallCountReport
            Get
                Return totalReportValue
            End Get
            Set(ByVal value As ClassTaxiCallCountReport)
                totalReportValue = value
            End Set
        End Property

        Public Property tag() As String
            Get
                Return tagValue
            End Get
            Set(ByVal value As String)
                tagValue = value
            End Set
        End Property
    End Class


End Namespace
