' Holds unsigned header records and detail lines that arrive as two separate lists, and groups
' each line under its header. ConvertDetailToFiveData walks the lines and finds each line's header
' through GetFiveDataByHeaderID by Header_Id. It swaps two pairs of item fields on the line,
' appends the line to that header's FiveDetailDataList, and then sorts the headers by Doc_Number,
' descending. GetFiveDataByDocNumber can then pick one header by number. Call the conversion once
' per payload: a second call appends the lines again and swaps their fields back.
Namespace ZenriRen
Public Class ClassFiveDataAldaNexUnsigned
    Public Property success As Boolean

    Public Property no_sign_header As New List(Of ClassFiveData)

    Public Property no_sign_line As New List(Of ClassFiveDetailData)
    
    ''' <summary>
    ''' Returns the first header whose Doc_Number equals docNumber, or Nothing when the header list
    ''' is Nothing or nothing matches.
    ''' </summary>
    Public Function GetFiveDataByDocNumber(ByVal docNumber As String) As ClassFiveData
        If Not no_sign_header Is Nothing Then
            For Each fd In no_sign_header
                If fd.Doc_Number = docNumber Then
                    Return fd
                End If
            Next
        End If

        Return Nothing
    End Function

    '将明细数据处理到布件单头中
    Public Sub ConvertDetailToFiveData()
        Try
            ' A line whose Header_Id matches no header is skipped and belongs to no header.
            For Each d As ClassFiveDetailData In Me.no_sign_line

                Dim fd As ClassFiveData = GetFiveDataByHeaderID(d.Header_Id, Me.no_sign_header, d.Line_Id)
                If Not fd Is Nothing Then
                    ' Exchanges item_num with ITEM_INV_CATEGORY and item_desc with
                    ' ITEM_INV_CATE_DESC, so the number and description fields carry the category
                    ' values; running this again on the same line swaps them back.
                    Dim swapValue As String = d.item_num
                    d.item_num = d.ITEM_INV_CATEGORY
                    d.ITEM_INV_CATEGORY = swapValue

                    swapValue = d.item_desc
                    d.item_desc = d.ITEM_INV_CATE_DESC
                    d.ITEM_INV_CATE_DESC = swapValue

                    fd.FiveDetailDataList.Add(d)
                End If


            Next

            ' This comparison yields -1 when a is greater, 1 when a is smaller and 0 when equal,
            ' so headers are sorted by Doc_Number in descending order.
            Me.no_sign_header.Sort(Function(a, b) If(a.Doc_Number > b.Doc_Number, -1, If(a.Doc_Number < b.Doc_Number, 1, 0)))
        Catch ex As Exception
            ' Any exception ends the loop early, so later lines are not attached and the sort is
            ' skipped.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDataAldaNexUnsigned_ConvertDetailToFiveData")
        End Try
    End Sub


    ''' <summary>
    ''' Linear search that returns the first header whose Header_Id equals hid; lineID plays no part
    ''' in the match. A Nothing fdList throws inside the Try, is logged, and yields Nothing.
    ''' </summary>
    Public Function GetFiveDataByHeaderID(ByVal hid As String, ByVal fdList As List(Of ClassFiveData), ByVal lineID As String) As ClassFiveData
        Try
            For Each fd As ClassFiveData In fdList
                If fd.Header_Id = hid Then
                    Return fd
                End If
            Next
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDataAldaNexUnsigned_GetFiveDataByHeaderID")
        End Try
        Return Nothing
    End Function
End Class
End Namespace
