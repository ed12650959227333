' Turns a project record into a contract object and converts contracts to and from comma-separated
' text. ToZenrirenContract copies the name, number and quantity, and splits the combined model
' string into blade and machine parts. ToStr writes seven fields in a fixed order, and FromStr
' reads them back from a string array in that same order, moving a caller-owned index. Dates are
' carried as a Long through ConvertDateToUtcMs and GetDateFromUtcMs.
Namespace ZenriRen
Public Class ClassGodlwindContractAldaNex
    ''' <summary>
    ''' 项目编号 ,
    ''' </summary>
    Public Property PROJECT_NUMBER As String

    ''' <summary>
    ''' 项目名 ,
    ''' </summary>
    Public Property PROJECT_NAME As String

    ''' <summary>
    ''' 产品编号 ,
    ''' </summary>
    Public Property MODEL_NUMBER As String

    ''' <summary>
    ''' 数量
    ''' </summary>
    Public Property QUANTITY As Integer

    Public Function ToZenrirenContract() As ClassZenriRenContract

        Try
            Dim contract As New ClassZenriRenContract
            With contract
                .Rcv_Name = Me.PROJECT_NAME
                .quantity = Me.QUANTITY
                ' "A/B" gives blade "A" and machine "B", while "A" or "A/B/C" leaves both at the
                ' constructor's empty strings. A Nothing MODEL_NUMBER makes Split throw, which is
                ' logged.
                Dim lst() As String = Me.MODEL_NUMBER.Split("/"c)
                If lst.Length = 2 Then
                    .blade_model = lst(0)
                    .machine_model = lst(1)
                End If
                .project_no = Me.PROJECT_NUMBER
            End With
            Return contract
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToZenrirenContract")
        End Try
        ' Reached only after a logged exception, so callers must handle Nothing.
        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        Return Me.MODEL_NUMBER & "," & Me.PROJECT_NAME & "," & Me.PROJECT_NUMBER & "," & Me.QUANTITY
    End Function
End Class

Public Class ClassZenriRenContract
    Public Sub New()
        With Me
            .blade_model = ""
            .contractSn = -1
            .createDate = Now
            .machine_model = ""
            .project_no = ""
            .Rcv_Name = ""
        End With
    End Sub
    Public Property contractSn As Integer
    Public Property project_no As String
    Public Property Rcv_Name As String
    Public Property machine_model As String
    Public Property blade_model As String
    Public Property quantity As Integer
    Public Property createDate As DateTime = New DateTime()

    ''' <summary>
    ''' The field order here must match FromStr, which reads the same seven positions.
    ''' </summary>
    Public Overridable Function ToStr() As String
        With Me
            Return .blade_model & "," & _
                    .contractSn & "," & _
                    .machine_model & "," & _
                    .project_no & "," & _
                    .quantity & "," & _
                    .Rcv_Name & "," & _
                    ConvertDateToUtcMs(.createDate)
        End With
    End Function

    ''' <summary>
    ''' i is ByRef and is advanced six times, so on success it is left at the date entry. If a bad
    ''' index or a failed CInt or CLng stops the read, the fields already assigned stay changed and
    ''' the result is False.
    ''' </summary>
    Public Overridable Function FromStr(ByVal mystr() As String, ByRef i As Integer) As Boolean
        Try
            With Me
                .blade_model = mystr(i) : i += 1
                .contractSn = CInt(mystr(i)) : i += 1
                .machine_model = mystr(i) : i += 1
                .project_no = mystr(i) : i += 1
                .quantity = CInt(mystr(i)) : i += 1
                .Rcv_Name = mystr(i) : i += 1
                .createDate = GetDateFromUtcMs(CLng(mystr(i)))
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContract_FromStr")
        End Try
        Return False
    End Function
End Class
End Namespace
