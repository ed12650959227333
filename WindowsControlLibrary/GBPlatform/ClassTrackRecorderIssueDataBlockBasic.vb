' Pairs a speed byte with a status object and maps ZhiDongXinHao to and from bit 7 of a status
' byte.
Namespace GBPlatform
Public Class ClassTrackRecorderIssueDataBlockBasic
        Public Property Speed As Byte
        Public Property Status As ClassTrackRecorderIssueDataBlockProperty

        ''' <summary>
        ''' Status must be assigned before this is called; only the top bit survives, so &amp;HC1
        ''' &gt;&gt; 7 gives 1.
        ''' </summary>
        Public Sub SetSatus(ByVal b As Byte)

            Dim tb As Byte

            tb = b >> 7
            Me.Status.ZhiDongXinHao = tb

        End Sub

        ''' <summary>
        ''' Reads the argument, not Me.Status; a value of 1 comes back as &amp;H80.
        ''' </summary>
        Public Function GetStatus(ByVal status As ClassTrackRecorderIssueDataBlockProperty) As Byte
            Dim tb As Byte
            tb = CByte(status.ZhiDongXinHao)
            tb = tb << 7

            Return tb
        End Function
    End Class
End Namespace
