' Pairs the bytes of one received photo chunk with its packet index within the photo.
Namespace MelmeMex
Public Class ClassPhotoPacket
    Public Sub New(ByVal index As Int16, ByVal packet As Byte())
        Me.index = index
        Me.packet = packet
    End Sub
    Public Property packet As Byte()
    Public Property index As Int16
End Class
End Namespace
