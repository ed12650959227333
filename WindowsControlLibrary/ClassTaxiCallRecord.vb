''' <summary>
''' Holds one taxi call as a set of properties and turns it into, and back from, a single
''' comma-separated line. ToString writes thirteen fields in a fixed order, passing the three dates
''' through ConvertDateToUtcMs. FromStr reads the fields back in the same order, passing the dates
''' through GetDateFromUtcMs. Every string setter swaps the ASCII comma for the fullwidth one, so no
''' field's text can add a separator and shift the positions FromStr expects. The constructor fills
''' every field, so a new record can be written out or saved at once.
''' </summary>
Public Class ClassTaxiCallRecord
    Public Property memo As String
        Get
            Return memoValue
        End Get
        Set(value As String)
            ' Replace is called on the incoming value, so this setter, like the other string
            ' setters, needs a non-Nothing string.
            memoValue = value.Replace(",", "，")
        End Set
    End Property
    Public Property centersn As Integer
        Get
            Return centersnValue
        End Get
        Set(value As Integer)
            centersnValue = value
        End Set
    End Property
    Public Property InputMan As String
        Get
            Return InputManValue
        End Get
        Set(value As String)
            InputManValue = value.Replace(",", "，")
        End Set
    End Property

    ''' <summary>
    ''' The field order here must match the order FromStr reads. Concatenating callType with &amp;
    ''' gives its underlying number, for example "0" rather than the member name, which FromStr can
    ''' convert back into the enum.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return ConvertDateToUtcMs(.callDate) _
                    & "," & .callMan _
                    & "," & .callPhone _
                    & "," & .callType _
                    & "," & .centersn _
                    & "," & ConvertDateToUtcMs(.createDate) _
                    & "," & .Dst _
                    & "," & .humenNum _
                    & "," & .InputMan _
                    & "," & .sn _
                    & "," & .src _
                    & "," & ConvertDateToUtcMs(.subscribeDate) _
                    & "," & .memo
        End With
    End Function

    ''' <summary>
    ''' Fills this record from a line made by ToString and reports whether it succeeded. Fewer than
    ''' 13 fields gives False with nothing changed, and any fields after the 13th are ignored. If a
    ''' field can't be converted, for example text in the centersn position, the exception is logged
    ''' and the result is False. The fields assigned before that point keep their new values.
    ''' </summary>
    Public Function FromStr(recStr As String) As Boolean
        Dim re() As String
        Dim p As Integer
        Try
            re = recStr.Split(",")
            If re.Length < 13 Then
                Return False
            End If
            p = 0
            With Me
                ' p moves forward one field per line, so each field's position comes only from its
                ' order in this block.
                .callDate = GetDateFromUtcMs(re(p)) : p += 1
                .callMan = re(p) : p += 1
                .callPhone = re(p) : p += 1
                .callType = re(p) : p += 1
                ' The string is converted implicitly here, as callType's text is converted to the
                ' enum on the line before. "7" becomes 7, while "abc" throws and control goes to
                ' the Catch.
                .centersn = re(p) : p += 1
                .createDate = GetDateFromUtcMs(re(p)) : p += 1
                .Dst = re(p) : p += 1
                .humenNum = re(p) : p += 1
                .InputMan = re(p) : p += 1
                .sn = re(p) : p += 1
                .src = re(p) : p += 1
                .subscribeDate = GetDateFromUtcMs(re(p)) : p += 1
                .memo = re(p) : p += 1
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallRecord_FromStr")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Starts both serial numbers at -1 and all three dates at the current time. The string
    ''' properties are set through their setters with "", so their backing fields hold empty
    ''' strings, not Nothing.
    ''' </summary>
    Public Sub New()
        With Me
            .callDate = Now
            .callMan = ""
            .callPhone = ""
            .callType = EnumTaxiCallType.及时叫车
            .centersn = -1
            .createDate = Now
            .Dst = ""
            .humenNum = 0
            .InputMan = ""
            .memo = ""
            .sn = -1
            .src = ""
            .subscribeDate = Now
        End With
    End Sub

    Private memoValue As String
    Private centersnValue As Integer
    Private InputManValue As String
    Private snValue As Integer
    Public Property sn As Integer
        Get
            Return snValue
        End Get
        Set(value As Integer)
            snValue = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing for a Date is Date.MinValue, but the constructor replaces it with Now before the
    ''' object can be used.
    ''' </summary>
    Private createDateValue As Date = Nothing
    Public Property createDate As Date
        Get
            Return createDateValue
        End Get
        Set(value As Date)
            createDateValue = value
        End Set
    End Property

    Private callTypeValue As EnumTaxiCallType
    Public Property callType As EnumTaxiCallType
        Get
            Return callTypeValue
        End Get
        Set(value As EnumTaxiCallType)
            callTypeValue = value
        End Set
    End Property

    Private callPhoneValue As String
    Public Property callPhone As String
        Get
            Return callPhoneValue
        End Get
        Set(value As String)
            callPhoneValue = value.Replace(",", "，")
        End Set
    End Property

    Private subscribeDateValue As Date = Nothing
    Public Property subscribeDate As Date
        Get
            Return subscribeDateValue
        End Get
        Set(value As Date)
            subscribeDateValue = value
        End Set
    End Property

    Private humenNumValue As Integer
    Public Property humenNum As Integer
        Get
            Return humenNumValue
        End Get
        Set(value As Integer)
            humenNumValue = value
        End Set
    End Property

    Private DstValue As String
    Public Property Dst As String
        Get
            Return DstValue
        End Get
        Set(value As String)
            DstValue = value.Replace(",", "，")
        End Set
    End Property

    Private callManValue As String
    Public Property callMan As String
        Get
            Return callManValue
        End Get
        Set(value As String)
            callManValue = value.Replace(",", "，")
        End Set
    End Property

    Private srcValue As String
    Public Property src As String
        Get
            Return srcValue
        End Get
        Set(value As String)
            srcValue = value.Replace(",", "，")
        End Set
    End Property

    Private callDateValue As Date = Nothing
    Public Property callDate As Date
        Get
            Return callDateValue
        End Get
        Set(value As Date)
            callDateValue = value
        End Set
    End Property
End Class
