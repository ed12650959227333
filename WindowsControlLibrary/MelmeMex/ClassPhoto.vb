Namespace MelmeMex
''' <summary>
''' Collects one photo's numbered packets for a tid and raises RecEntirePhoto when the final packet
''' arrives.
''' </summary>
Public Class ClassPhoto
    Public Property tid As String
    Private photoPackets As New SortedList(Of Int16, ClassPhotoPacket)
    Event RecEntirePhoto(ByVal sender As Object, ByVal tid As String, photo As Byte())
    Public Property recDate As Date = Nothing
    Public Property total As Int16

    Sub New()
        photoPackets.Clear()
        Me.recDate = Now
    End Sub

    ''' <summary>
    ''' Elapsed seconds are divided by 60 and rounded to whole minutes, so 240 seconds gives 4 and
    ''' counts as expired.
    ''' </summary>
    Public Function IsExpired() As Boolean
        Dim i1 As Integer = DateDiff(DateInterval.Second, Me.recDate, Now) / 60
        Return IIf(i1 > 3, True, False)
    End Function

    Public Sub Add(ByVal index As Int16, ByVal total As Int16, ByVal packet As Byte(), ByVal tid As String)
        ' A resent index replaces the earlier packet, which avoids a duplicate-key exception.
        If photoPackets.ContainsKey(index) Then
            photoPackets.Remove(index)
        End If
        photoPackets.Add(index, New ClassPhotoPacket(index, packet))
        Me.tid = tid
        Me.total = total


        ' Assembly starts once the held indices run without a gap up to total, whatever order
        ' they arrived in. Held packets are joined in ascending index order, so 3-byte and
        ' 2-byte packets give 5 bytes.
        If photoPackets.Keys(photoPackets.Count - 1) = total AndAlso photoPackets.Count = total - photoPackets.Keys(0) + 1 AndAlso photoPackets.Count >= total Then
            Dim i1 As Integer
            Dim bytePhoto As Byte() = New Byte(0) {}
            System.Array.Resize(bytePhoto, 0)
            For Each pp As ClassPhotoPacket In photoPackets.Values
                i1 = bytePhoto.Length
                System.Array.Resize(bytePhoto, bytePhoto.Length + pp.packet.Length)
                Array.Copy(pp.packet, 0, bytePhoto, i1, pp.packet.Length)
            Next
            My.Application.Log.WriteEntry(String.Format("RaiseEvent photo ,tid:{0},index:{1},total:{2},packet:{3}", tid, index, total, BitConverter.ToString(packet)))
            RaiseEvent RecEntirePhoto(New Object, tid, bytePhoto)
            ' The next photo of this tid starts from an empty set.
            photoPackets.Clear()
        End If

        ' Updated on every packet, so IsExpired measures the time since the last one.
        Me.recDate = Now
    End Sub
End Class
End Namespace
