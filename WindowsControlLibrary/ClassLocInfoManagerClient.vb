''' <summary>
''' Caches one ClassSendMsg per (cell, sub) pair in a synchronized hashtable keyed by KeyValuePair,
''' whose equality compares both values. AddNotExist keeps the first message for a pair and ignores
''' later ones. GetExist returns Nothing when the pair is absent, and Remove reports whether it was
''' present. The GetLocInfoFromDB overload here always returns Nothing.
''' </summary>
Public Class ClassLocInfoManagerClient
    Inherits ClassLocInfoManager

    Private clientHash As Hashtable = Hashtable.Synchronized(New Hashtable)

    Public Overloads Function GetLocInfoFromDB(ByVal ilocCell As UInt32, ByVal ilocSub As UInt32, ByVal db As String) As ClassLocInfo

        Return Nothing

    End Function

    Public Sub AddNotExist(ByVal iLocCell As UInt32, ByVal ilocSub As UInt32, ByVal sm As ClassSendMsg)
        Dim keyValue As New KeyValuePair(Of UInt32, UInt32)(iLocCell, ilocSub)
        If Not clientHash.ContainsKey(keyValue) Then
            clientHash.Add(keyValue, sm)
        End If
    End Sub

    Public Function GetExist(ByVal iLocCell As UInt32, ByVal iLocSub As UInt32) As ClassSendMsg
        Dim keyValue As New KeyValuePair(Of UInt32, UInt32)(iLocCell, iLocSub)
        If clientHash.ContainsKey(keyValue) Then
            Return clientHash(keyValue)
        Else
            Return Nothing
        End If
    End Function

    Public Function Remove(ByVal iLocCell As UInt32, ByVal iLocSub As UInt32) As Boolean
        Dim keyValue As New KeyValuePair(Of UInt32, UInt32)(iLocCell, iLocSub)
        If clientHash.ContainsKey(keyValue) Then
            clientHash.Remove(keyValue)
            Return True
        Else
            Return False
        End If

    End Function

End Class
