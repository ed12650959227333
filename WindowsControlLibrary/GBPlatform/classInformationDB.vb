Namespace GBPlatform
Public Class ClassInformationDB
    Public Enum InformationDBFlag As Integer
        取消 = 0
        点播 = 1
    End Enum
    Private informationTypeValue As Byte
    Private flagValue As InformationDBFlag
    ''' <summary>
    ''' Reads exactly two bytes: body(0) is the information type and body(1) is the flag. A body
    ''' shorter than two bytes throws, and the exception is logged. Flag values other than 0 or 1
    ''' are cast without a check and kept as they are.
    ''' </summary>
    Public Function FromBytes(ByVal body() As Byte) As Boolean
        Try
            With Me
                .InformationType = body(0)
                .Flag = CType(body(1), InformationDBFlag)
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassInformationDB_FromBytes")
        End Try
        ' Nothing converted to Boolean is False, so any failure reports False.
        Return Nothing
    End Function
    Public Function ToBytes() As Byte()
        Try
            ' An upper bound of 1 gives two bytes, in the same order that FromBytes reads them.
            Dim body(1) As Byte
            body(0) = InformationType
            body(1) = CType(Flag, Byte)
            Return body
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassInformationDB_ToBytes")
        End Try
        Return Nothing
    End Function
    '''<remarks>信息类型，待定 BYTE（1）</remarks>
    Public Property InformationType() As Byte
        Get
            Return Me.informationTypeValue
        End Get
        Set(ByVal value As Byte)
            Me.informationTypeValue = value
        End Set
    End Property
    ''' <summary>
    ''' 信息点播状态
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>0－取消点播、1－点播
    ''' BYTE（1） </remarks>
    Public Property Flag() As InformationDBFlag
        Get
            Return Me.flagValue
        End Get
        Set(ByVal value As InformationDBFlag)
            Me.flagValue = value
        End Set
    End Property
End Class

End Namespace
