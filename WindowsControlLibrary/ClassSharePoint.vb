''' <summary>
''' A shared map point that is saved and restored as one comma-separated line through ToString and
''' FromStr.
''' </summary>
Public Class ClassSharePoint

    Private groupNameValue As String
    Private memoValue As String
    Private shareManValue As Integer
    Private tidListValue As String
    Private latValue As Double
    Private lngValue As Double
    Private snValue As Integer

    ''' <summary>
    ''' Text fields start empty rather than Nothing.
    ''' </summary>
    Public Sub New()
        memo = ""
        tidList = ""
        groupName = ""
    End Sub


    ''' <summary>
    ''' 返回字符串
    ''' </summary>
    Public Overrides Function ToString() As String

        ' The field order here must match the read order in FromStr. A comma inside tidList, memo
        ' or groupName is written as "，" so it cannot shift the later fields, and the coordinates
        ' are written with "." whatever the culture.
        Return shareMan & "," & sn & "," & lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," &
            lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Replace(tidList, ",", "，") & "," &
            Replace(memo, ",", "，") & "," & Replace(groupName, ",", "，")

    End Function

    ''' <summary>
    ''' 读取一个字符串
    ''' </summary>
    Public Function FromStr(ByVal smStr As String) As Boolean
        Try
            Dim aryStr() As String, readIndex As Integer
            aryStr = smStr.Split(","c)
            ' Anything shorter than six fields is rejected before any property is touched.
            If aryStr.Length() < 6 Then Return False
            readIndex = 0
            With Me
                ' The string is converted implicitly to Integer, and to Double under the invariant
                ' culture. Non-numeric text throws and ends in the Catch below. Properties assigned
                ' before the failure keep their new values. The terminal list gets its commas back;
                ' memo and groupName keep the "，" that ToString wrote.
                .shareMan = aryStr(readIndex)
                readIndex = readIndex + 1
                .sn = aryStr(readIndex)
                readIndex = readIndex + 1
                .lat = Double.Parse(aryStr(readIndex), System.Globalization.CultureInfo.InvariantCulture)
                readIndex = readIndex + 1
                .lng = Double.Parse(aryStr(readIndex), System.Globalization.CultureInfo.InvariantCulture)
                readIndex = readIndex + 1
                .tidList = aryStr(readIndex).Replace("，", ",")
                readIndex = readIndex + 1
                .memo = aryStr(readIndex)
                readIndex = readIndex + 1
                .groupName = aryStr(readIndex)
                readIndex = readIndex + 1
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassSharePoint_FromStr")
            Return False
        End Try
    End Function


    Public Property groupName() As String
        Get
            Return groupNameValue
        End Get
        Set(ByVal value As String)
            groupNameValue = value
        End Set
    End Property
    Public Property memo() As String
        Get
            Return memoValue
        End Get
        Set(ByVal value As String)
            memoValue = value
        End Set
    End Property
    Public Property shareMan() As Integer
        Get
            Return shareManValue
        End Get
        Set(ByVal value As Integer)
            shareManValue = value
        End Set
    End Property
    Public Property tidList() As String
        Get
            Return tidListValue
        End Get
        Set(ByVal value As String)
            tidListValue = value
        End Set
    End Property

    Public Property lat() As Double
        Get
            Return latValue
        End Get
        Set(ByVal value As Double)
            latValue = value
        End Set
    End Property
    Public Property lng() As Double
        Get
            Return lngValue
        End Get
        Set(ByVal value As Double)
            lngValue = value
        End Set
    End Property
    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property
End Class
