''' <summary>
''' Carries a TITCP value together with a vehicle number and a latitude/longitude pair stored as
''' Single. Disposal follows the standard IDisposable pattern: Dispose() calls Dispose(True) and
''' suppresses finalization. Only the first Dispose(True) clears Vno to Nothing and sets Lat and Lng
''' to 0; later calls do nothing more. Titcp is not reset, and all properties stay writable after
''' disposal.
''' </summary>
Public Class ClassSearch
    Implements IDisposable

    Dim titcpValue As TITCP
    Public Property Titcp() As TITCP
        Get
            Return titcpValue
        End Get
        Set(ByVal Value As TITCP)
            titcpValue = Value
        End Set
    End Property

    Dim latValue As Single
    Public Property Lat() As Single
        Get
            Return latValue
        End Get
        Set(ByVal Value As Single)
            latValue = Value
        End Set
    End Property

    Dim lngValue As Single
    Public Property Lng() As Single
        Get
            Return lngValue
        End Get
        Set(ByVal Value As Single)
            lngValue = Value
        End Set
    End Property

    Dim vnoValue As String
    Public Property Vno() As String
        Get
            Return vnoValue
        End Get
        Set(ByVal Value As String)
            vnoValue = Value
        End Set
    End Property
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Vno = Nothing
                Lng = 0
                Lat = 0
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 请勿更改此代码。将清理代码放入上面的 Dispose(ByVal disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
