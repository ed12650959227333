' Holds plain data classes for messages exchanged with an upstream platform: GNSS position fixes,
' generic sub-data envelopes, alarm requests and vehicle descriptions. The classes carry values
' only and perform no I/O. ClassTrackVehicleInfo is the one class with logic: SetTssl parses a
' two-part tick string into the read-only start and end times it exposes.
Namespace GBPlatform
''' <summary>
''' Position and movement fields use unsigned integer types, so negative values cannot be stored in
''' them.
''' </summary>
Public Class ClassGNSSData
    Public Property IsEncrypt As IsEncrypt
    Public Property RecDate As DateTime
    Public Property lng As Single
    Public Property Lat As Single
    Public Property Vec1 As UInt16
    Public Property Vec2 As UInt16
    Public Property Vec3 As UInt32
    Public Property Direction As UInt16
    Public Property Altitude As UInt16
    Public Property VehicleState As UInt32
    Public Property AlarmState As UInt32
End Class
Public Class cLASSPlatFormMsg
    Public Property SubDataType As ClassGBMsgDefineUpPlatForm.SubDataType
    Public Property SubDataLen As UInt32
    ''' <summary>
    ''' SubData is an untyped Array. SubDataLen is set separately, so nothing here keeps it equal to
    ''' the array's length.
    ''' </summary>
    Public Property SubData As Array
End Class
Public Class ClassExgMsg

    Public Property VehicleNo As String
    Public Property CarColor As EnumCarColor
    Public Property SubDataType As ClassGBMsgDefineUpPlatForm.SubDataType
    '数据体内容  UINT32(长度不确定)
    Public Property SubData As Array
End Class
Public Class ClassPlatFormMsgBody
    Public Property InfoID As UInt32
    Public Property InfoLen As UInt32
    Public Property Info As String
    Public Property ObjectType As ClassUPFLinkManager.ENUMPlatFormMsgPOSTQueryACKOBJECTTYPE
    Public Property ObjectID As String
End Class
''' <summary>
''' Shared alarm fields. The request subclass below adds the supervision details.
''' </summary>
Public Class ClassAlermMsgBasic
    Public Property WarnSrc As ClassUPFLinkManager.EnumUpWarnMsgADPTiNFOWarnSrc
    Public Property WarnType As ClassGBMsgDefineUpPlatForm.DcspAlarm
    Public Property AlertDate As DateTime
    Public Property WarnContent As String
End Class
Public Class ClassAlermMsgREQ
    Inherits ClassAlermMsgBasic
    Public Property SupervisionID As UInt32
    Public Property SupervisionEndTime As DateTime
    Public Property supervisionLevel As EnumSuperVisionLevel
    Public Property supervisor As String
    Public Property supervisorTel As String
    Public Property supervisorEmail As String

    Public Property Vno As String


    ''' <summary>
    ''' Stored as a byte, with 0 for the first level and 1 for the second.
    ''' </summary>
    Public Enum EnumSuperVisionLevel As Byte
        紧急 = 0
        一般 = 1
    End Enum
End Class
Public Class ClassVehicleStateInfoBasic
    Public Property Destination As String
    Public Property Origin As String
    Public Property approved_Tonnage As String
    Public Property Driver_Info As String
    Public Property Vehicle_Orig_ID As String
    Public Property Vehicle_Color As EnumCarColor
    Public Property vehicle_Mode As String
    Public Property RTOLN As String
    Public Property Owers_Tel As String
    Public Property Owers_Orig_Id As String
    Public Property OWERS_NAME As String
    Public Property RTPN As String
    Public Property vehicle_Type As EnumGBVehicleType
    Public Property vehicle_Nationality As String
    Public Property Vin As String
    Public Property Trans_Type As TransType

End Class
Public Class ClassTrackVehicleInfo
    Inherits ClassVehicleStateInfoBasic


    ''' <summary>
    ''' Read-only; it changes only through SetTssl and holds the default Date value until a parse
    ''' succeeds.
    ''' </summary>
    Public ReadOnly Property TsslEndTime As DateTime

        Get
            Return Me.tsslEndTimeValue
        End Get

    End Property

    Private tsslEndTimeValue As Date


    Public ReadOnly Property TsslStartTime As DateTime

        Get
            Return Me.tsslStartTimeValue
        End Get

    End Property

    ''' <summary>
    ''' Splits tssl on "|" and reads the first two fields as Int64 file-time ticks, 100-nanosecond
    ''' units in UTC. The first field becomes the start time and the second the end time; for
    ''' "a|b|c" the third field is ignored. With fewer than two fields nothing changes. Both numbers
    ''' are converted before either field is assigned, so a non-numeric part leaves both times
    ''' unchanged and is only logged.
    ''' </summary>
    Public Sub SetTssl(ByVal tssl As String)

        Try


            Dim vec As String() = tssl.Split("|")

            If vec.Length >= 2 Then

                Dim ed As Int64 = vec(0)
                Dim st As Int64 = vec(1)

                Me.tsslStartTimeValue = DateTime.FromFileTimeUtc(ed)

                Me.tsslEndTimeValue = DateTime.FromFileTimeUtc(st)

            End If

        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetTssl")

        End Try
    End Sub
    Private tsslStartTimeValue As Date
    Public Property Cargo_Tonnage As String
    Public Property Cargo_Name As String
    Public Property Dg_type As EnumDGType
    Public Property Guards_Info As String
    Public Property Trailer_Vin As String
    Public Property Traction As String

End Class
''' <summary>
''' Adds route and line fields for buses to the shared vehicle description.
''' </summary>
Public Class ClassBusVehicleInfo
    Inherits ClassVehicleStateInfoBasic
    Public Property Des_St As String
    Public Property Departure_ST As String
    Public Property BanLine_Type As EnumBanLineType
    Public Property Bussiness_Area As EnumBussinessArea

End Class

End Namespace
