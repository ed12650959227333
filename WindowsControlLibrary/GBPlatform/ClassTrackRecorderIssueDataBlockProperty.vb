' Holds a single status flag, ZhiDongXinHao, as an EnableState value.
Namespace GBPlatform
    Public Class ClassTrackRecorderIssueDataBlockProperty


        Public Property ZhiDongXinHao As EnableState

    End Class
End Namespace
