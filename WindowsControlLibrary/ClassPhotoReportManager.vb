''' <summary>
''' Keeps a list of ClassPhotoReport entries and converts it to and from text in which each entry's
''' vsn*count form is followed by #, for example 12*3#13*1#.
''' </summary>
Public Class ClassPhotoReportManager
    Private prListValue As New List(Of ClassPhotoReport)

    ReadOnly Property PrList() As List(Of ClassPhotoReport)
        Get
            Return prListValue
        End Get
    End Property

    ''' <summary>
    ''' 添加记录
    ''' </summary>
    ''' <param name="cpr"></param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal cpr As ClassPhotoReport)
        ' Contains compares references, since ClassPhotoReport does not override Equals, so two
        ' distinct reports with equal values are both kept.
        Try

            If cpr Is Nothing Then Return '无效记录
            If cpr.Vsn = -1 Then Return '非法记录
            If PrList.Contains(cpr) Then Return '已经包含

            PrList.Add(cpr)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPhotoReportManager_ADD")
        End Try
    End Sub

    ''' <summary>
    ''' 清除所有的汇报记录
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        PrList.Clear()
    End Sub

    ''' <summary>
    ''' 转为字符串
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String

        Dim SB As New System.Text.StringBuilder
        For Each cpr As ClassPhotoReport In PrList
            SB.Append(cpr.ToString & "#")
        Next
        Return SB.ToString
    End Function

    Public Sub FromStr(ByVal recStr As String)
        ' Appends to the current list without clearing it. The empty piece after the final # has
        ' no * and is skipped. A piece whose numbers fail to convert throws out of
        ' ClassPhotoReport.FromStr, and the catch here stops the remaining pieces from being read.
        Try
            If recStr Is Nothing Then
                Return
            End If
            Dim sArr() As String = recStr.Split("#")
            For Each s As String In sArr
                If s.Contains("*") Then '确保是有效字符串
                    Dim cpr As New ClassPhotoReport
                    cpr.FromStr(s)
                    Add(cpr)
                End If
            Next

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPhotoReportManager_FromStr")
        End Try
    End Sub
End Class
