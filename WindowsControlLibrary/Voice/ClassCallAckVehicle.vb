Namespace Voice

    ''' <summary>
    ''' 语音通话调度信息
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClassCallAckVehicle
        ''' <summary>
        ''' Joins vno and tid with a space; both start as empty strings, so a new instance prints a
        ''' single space.
        ''' </summary>
        Public Overrides Function ToString() As String
            With Me
                Return String.Format("{0} {1}", .vno, .tid)
            End With
        End Function

        ''' <summary>
        ''' 呼叫端的号码\唯一编号,APP些的手机号
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property callPhoneNum As String
        Public Property driverPhoneNum As String
        ''' <summary>
        ''' Unsigned 16-bit, so it ranges from 0 to 65535.
        ''' </summary>
        Public Property callIndex As UInt16
        Public Property oriData As Byte()
        Public Property itcp As TITCP
        Public Property lat As Decimal
        Public Property lng As Decimal

        ''' <summary>
        ''' Sets vno and tid to empty strings instead of Nothing, and sets ackDate to the local time
        ''' at construction.
        ''' </summary>
        Public Sub New()
            With Me
                .vno = ""
                .tid = ""
                .ackDate = Now
            End With
        End Sub
        Public Property ackDate As DateTime

        Public Property vno As String

        Public Property tid As String

    End Class

End Namespace
