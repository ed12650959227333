' Holds one track recorder upload: an acknowledged serial number, its command code and an untyped
' data block.
Namespace GBPlatform
Public Class ClassTrackRecorderGatherDataUpload
    Public Property AckSerialNo As UInt16

    Public Property Cmd As WindowsControlLibrary.GBPlatform.ClassTrackRecorderBasic.TrackRecordControlCmd

    Public Property DataBlock As System.Array


End Class
End Namespace
