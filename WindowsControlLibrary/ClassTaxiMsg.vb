''' <summary>
''' Holds one message record (customer name, phone, sex, start and end positions, the TidList and
''' VnoList lists, the YuYue flag and date, send and acknowledgement data) and converts it to and
''' from a flat comma-separated text form. ToString writes fifteen fields in a fixed order, and
''' FromStr reads them back by position in that same order, so the two must always be changed
''' together. Each list travels as a single field, packed by ConvertListToStringSplitByStar and
''' unpacked by GetListFromStringSplitByStar. The constructor sets every string property to an empty
''' string, every date to the current time and both lists to new empty lists; Sex, Centersn and id
''' keep their type defaults.
''' </summary>
Public Class ClassTaxiMsg
    ''' <summary>
    ''' Every string property starts as an empty string rather than Nothing, and both lists exist
    ''' from the start, so AddVno and AddTid work on a fresh object.
    ''' </summary>
    Public Sub New()
        With Me
            .ackDate = Now
            .AckTid = String.Empty
            .CustomerName = String.Empty
            .EndPos = String.Empty
            .IsYuYue = False
            .Phone = String.Empty
            .SendDate = Now
            .StartPos = String.Empty
            .TaxiMsgNo = String.Empty
            .TidList = New List(Of String)
            .VnoList = New List(Of String)
            .YuYueDate = Now
        End With
    End Sub


    ''' <summary>
    ''' Writes the fields as indices 0 to 14, in exactly the order FromStr reads them. Dates, Sex,
    ''' Centersn, IsYuYue and id become text through VB string concatenation. Their text therefore
    ''' follows VB's conversion rules.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return .TaxiMsgNo & "," & .CustomerName & "," & .Phone & "," & .Sex & "," _
            & .StartPos & "," & .EndPos & "," & .SendDate & "," & ConvertListToStringSplitByStar(.TidList) _
            & "," & ConvertListToStringSplitByStar(.VnoList) & "," & .YuYueDate & "," & .Centersn & "," _
            & .IsYuYue & "," & Me.id & "," & ackDate & "," & .AckTid
        End With
    End Function
    ''' <summary>
    ''' Builds a short display sentence from only StartPos, EndPos, Phone and Sex; no other field
    ''' appears.
    ''' </summary>
    Public Function ToStringForDis() As String
        With Me
            Return String.Format("从{0}到{1}有乘客，电话{2}，性别{3}", .StartPos, .EndPos, .Phone, .Sex)
        End With
    End Function
    ''' <summary>
    ''' Lets a caller parse a record that starts partway into a larger split array, such as one with
    ''' leading header fields.
    ''' </summary>
    Public Function FromStr(ByVal recArr() As String, ByVal startIndex As Integer) As Boolean
        ' An upper bound of Length - startIndex - 1 gives exactly the remaining elements. For
        ' example, 17 elements with startIndex 2 give 15 elements, copied from indices 2 to 16.
        ' When startIndex equals Length the copy is empty, and the other overload returns False.
        ' This overload has no Try, so a copy failure reaches the caller.
        Dim newArr(recArr.Length - startIndex - 1) As String
        Array.Copy(recArr, startIndex, newArr, 0, newArr.Length)
        Return Me.FromStr(newArr)
    End Function
    ''' <summary>
    ''' Maps elements by position in ToString's order; elements after the fifteenth are ignored.
    ''' </summary>
    Public Function FromStr(ByVal mystr() As String) As Boolean
        Try
            Dim i As Integer = 0
            ' Too-short input is rejected before any property is touched, so the object stays
            ' unchanged.
            If mystr.Length < 15 Then
                Return False
            End If
            With Me
                ' Each text value is converted implicitly to the property's type. If a conversion
                ' fails, control jumps to Catch with the earlier properties already overwritten. A
                ' False result can therefore leave the object partly updated.
                .TaxiMsgNo = mystr(i) : i = i + 1
                .CustomerName = mystr(i) : i = i + 1
                .Phone = mystr(i) : i = i + 1
                .Sex = mystr(i) : i = i + 1
                .StartPos = mystr(i) : i = i + 1
                .EndPos = mystr(i) : i = i + 1
                .SendDate = mystr(i) : i = i + 1
                .TidList = GetListFromStringSplitByStar(mystr(i)) : i = i + 1
                .VnoList = GetListFromStringSplitByStar(mystr(i)) : i = i + 1
                .YuYueDate = mystr(i) : i = i + 1
                .Centersn = mystr(i) : i = i + 1
                .IsYuYue = mystr(i) : i = i + 1
                .id = mystr(i) : i = i + 1
                .ackDate = mystr(i) : i = i + 1
                .AckTid = mystr(i) : i = i + 1
            End With
            Return True
        Catch ex As Exception
            ' The error is logged and not rethrown, so the caller sees only the False result.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiMsg_FromStr")
        End Try
        Return False
    End Function
    Public Property id As Integer
    ''' <summary>
    ''' This initial list is replaced by the constructor, and later by FromStr or the setter.
    ''' </summary>
    Dim vnoListValue As New List(Of String)
    Public Property VnoList() As List(Of String)
        Get
            Return Me.vnoListValue
        End Get
        Set(ByVal value As List(Of String))
            vnoListValue = value
        End Set
    End Property
    ''' <summary>
    ''' Produces the same packed text that ToString uses for this field.
    ''' </summary>
    Public Function GetVnoListStr() As String
        Return ConvertListToStringSplitByStar(Me.VnoList)
    End Function
    Public Function GetTidListStr() As String
        Return ConvertListToStringSplitByStar(Me.TidList)
    End Function
    ''' <summary>
    ''' Appends to whatever list instance the property holds at that moment. That may be a list a
    ''' caller passed to the setter, so the change is visible through any other reference to it.
    ''' </summary>
    Public Sub AddVno(ByVal vno As String)
        Me.VnoList.Add(vno)
    End Sub
    Public Sub AddTid(ByVal tid As String)
        Me.TidList.Add(tid)
    End Sub
    Dim TidListValue As New List(Of String)
    Public Property TidList() As List(Of String)
        Get
            Return Me.TidListValue
        End Get
        Set(ByVal value As List(Of String))
            TidListValue = value
        End Set
    End Property
    Dim sendDateValue As Date
    Public Property SendDate() As Date
        Get
            Return Me.sendDateValue
        End Get
        Set(ByVal value As Date)
            sendDateValue = value
        End Set
    End Property
    Dim ackDateValue As Date
    Public Property ackDate() As Date
        Get
            Return Me.ackDateValue
        End Get
        Set(ByVal value As Date)
            ackDateValue = value
        End Set
    End Property
    Dim ackTidValue As String
    Public Property AckTid() As String
        Get
            Return Me.ackTidValue
        End Get
        Set(ByVal value As String)
            ackTidValue = value
        End Set
    End Property
    Dim taxiMsgNoValue As String
    Public Property TaxiMsgNo() As String
        Get
            Return Me.taxiMsgNoValue
        End Get
        Set(ByVal value As String)
            taxiMsgNoValue = value
        End Set
    End Property
    Dim centerSnValue As Integer
    Public Property Centersn() As Integer
        Get
            Return Me.centerSnValue
        End Get
        Set(ByVal value As Integer)
            centerSnValue = value
        End Set
    End Property
    Dim yuYueDateValue As Date
    Public Property YuYueDate() As Date
        Get
            Return Me.yuYueDateValue
        End Get
        Set(ByVal value As Date)
            yuYueDateValue = value
        End Set
    End Property
    Dim isYuYueValue As Boolean
    Public Property IsYuYue() As Boolean
        Get
            Return Me.isYuYueValue
        End Get
        Set(ByVal value As Boolean)
            isYuYueValue = value
        End Set
    End Property
    Dim sexValue As EnumSex
    Public Property Sex() As EnumSex
        Get
            Return Me.sexValue
        End Get
        Set(ByVal value As EnumSex)
            sexValue = value
        End Set
    End Property
    Dim phoneValue As String
    Public Property Phone() As String
        Get
            Return Me.phoneValue
        End Get
        Set(ByVal value As String)
            phoneValue = value
        End Set
    End Property
    Dim customerNameValue As String
    Public Property CustomerName() As String
        Get
            Return Me.customerNameValue
        End Get
        Set(ByVal value As String)
            customerNameValue = value
        End Set
    End Property
    Dim endPosValue As String
    Public Property EndPos() As String
        Get
            Return Me.endPosValue
        End Get
        Set(ByVal value As String)
            endPosValue = value
        End Set
    End Property
    Dim startPosValue As String
    Public Property StartPos() As String
        Get
            Return Me.startPosValue
        End Get
        Set(ByVal value As String)
            startPosValue = value
        End Set
    End Property
End Class
