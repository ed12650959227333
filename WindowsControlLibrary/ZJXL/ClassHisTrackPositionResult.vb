Imports System.Text

Namespace ZJXL
    ''' <summary>
    ''' ToString writes the status line and then one 结果 line for each entry in result; an empty list
    ''' gives only the status line.
    ''' </summary>
    Public Class ClassHisTrackPositionResult
        Public Overrides Function ToString() As String
            With Me
                Dim builder As New StringBuilder()
                builder.AppendLine(String.Format("定位:{0}", .status))
                For Each item As ClassBasicPosition In .result
                    builder.AppendLine(String.Format("结果:{0}", item.ToString))
                Next
                Return builder.ToString

            End With
        End Function

        ''' <summary>
        ''' The manager fills this with the decrypted reply text when status is 令牌失效; otherwise it
        ''' keeps its empty default.
        ''' </summary>
        Public Property resultStr As String = ""

        Public Property status As EnumLoginResult

        Public Property result As New List(Of ClassBasicPosition)
    End Class

    ''' <summary>
    ''' Single-position form of the result above; result stays Nothing until it is set, and ToString
    ''' then prints an empty 结果.
    ''' </summary>
    Public Class ClassBasicPositionResult
        Public Overrides Function ToString() As String
            With Me
                Return String.Format("定位:{0},结果:{1}", .status, .result)
            End With
        End Function

        Public Property resultStr As String = ""

        Public Property status As EnumLoginResult

        Public Property result As ClassBasicPosition
    End Class

    Public Class ClassBasicPosition
        Public Overrides Function ToString() As String
            With Me
                Return String.Format("adr:{0}, alc:{1}, bst:{2}, drc:{3}, est:{4}, lat:{5}, lon:{6}, spd:{7}, utc:{8},hgt:{9},Vno:{10},agl:{11}", _
                                     .adr, .alc, .bst, .drc, .est, .lat, .lon, .spd, .utc, .hgt, .Vno, .agl)

            End With
        End Function
        Public Property hgt As Integer
        Public Property Vno As String
        ''' <summary>
        ''' agl has no storage of its own: it reads and writes drc, so the two always hold the same
        ''' value, and the constructor's drc = 0 makes a new instance read 0.
        ''' </summary>
        Public Property agl As UInt16
            Get
                Return drc
            End Get
            Set(ByVal value As UInt16)
                drc = value
            End Set
        End Property

        Private latValue As Decimal
        Private lonValue As Decimal

        Public Property lat As Decimal
            Get
                Return Me.latValue
            End Get
            Set(ByVal value As Decimal)
                ' Divides by 600000 on every set, so setting 18000000 stores 30. JSON
                ' deserialization goes through this setter, so the reply's raw numbers are the
                ' ones scaled, and assigning a value read from lat back to lat divides it a second
                ' time.
                Me.latValue = value / 600000
            End Set
        End Property
        Public Property lon As Decimal
            Get
                Return Me.lonValue
            End Get
            Set(ByVal value As Decimal)
                ' Same scaling as lat: setting 60000000 stores 100.
                Me.lonValue = value / 600000
            End Set
        End Property

        Public Property adr As String

        Private utcValue As String

        Public Property utc As String
            Get
                Return utcValue
            End Get
            Set(ByVal value As String)
                If IsNumeric(value) Then
                    ' A numeric value is treated as a millisecond count, and the local zone's base
                    ' offset in ms is added before GetDateFromUtcMs. At UTC+8, for example, 28800
                    ' s × 1000 = 28,800,000 ms is added. BaseUtcOffset ignores daylight saving.
                    ' Any non-numeric input stores an empty string.
                    utcValue = GetDateFromUtcMs(CLng(CDbl(value) + localTimeZone.BaseUtcOffset.TotalSeconds * 1000))
                Else
                    utcValue = ""
                End If

            End Set
        End Property

        Public Property spd As Nullable(Of Decimal)

        Public Property drc As Nullable(Of UInt16)

        Public Property bst As Nullable(Of Integer)

        Public Property alc As Nullable(Of Integer)

        Public Property est As Nullable(Of Integer)

        ''' <summary>
        ''' Field initializers run before the constructor body, so this is set before New or the
        ''' deserializer calls the utc setter, even though it is declared further down.
        ''' </summary>
        Dim localTimeZone As TimeZoneInfo = TimeZoneInfo.Local

        ''' <summary>
        ''' Gives every nullable member a value of 0 so that ToString and agl have values before any
        ''' JSON is applied; setting lat and lon to 0 through their dividing setters still leaves 0.
        ''' </summary>
        Public Sub New()
            With Me

                .adr = ""
                .agl = 0
                .alc = 0
                .bst = 0
                .drc = 0
                .est = 0
                .hgt = 0
                .lat = 0
                .lon = 0
                .spd = 0
                .utc = ""
                .Vno = ""
            End With
        End Sub

    End Class
End Namespace
