''' <summary>
''' Holds one received packet of a photo: its number and its raw bytes as an untyped Array.
''' ClassCamera casts PhotoData to Byte() when joining packets, so a payload of another element type
''' contributes nothing there.
''' </summary>
Public Class ClassPhoto
    Implements IDisposable
    Protected Friend disposed As Boolean = False
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Drops the payload reference and sets PhotoNum to 0, since Nothing for an Int32 is 0.
    ''' Dispose(False) also marks the object disposed.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then

                If disposing Then
                    photoDataValue = Nothing
                    PhotoNum = Nothing
                End If
            End If
            Me.disposed = True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPhoto_DISPOSE")
        Finally

        End Try
    End Sub
    Private photoNumValue As Int32
    ''' <summary>
    ''' 照片编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PhotoNum() As Int32
        Get
            Return photoNumValue
        End Get
        Set(ByVal value As Int32)
            photoNumValue = value
        End Set
    End Property

    Private photoDataValue As Array
    ''' <summary>
    ''' 照片数据
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PhotoData() As Array
        Get
            Return photoDataValue
        End Get
        Set(ByVal value As Array)
            photoDataValue = value
        End Set
    End Property
End Class
