' Byte keys for vehicle status fields, running contiguously from TRANS_TYPE at 0 to DES_ST at 29.
' Every value is explicit, so reordering lines does not change any code.
Namespace GBPlatform
Public Enum EnumVehicleStatusInfo As Byte
    TRANS_TYPE = 0
    VIN = 1
    TRACTION = 2
    TRAILER_VIN = 3
    VEHICLE_NATIONALITY = 4
    VEHICLE_TYPE = 5
    RTPN = 6
    OWERS_NAME = 7
    OWERS_ORIG_ID = 8
    OWERS_TEL = 9
    RTOLN = 10
    VEHICLE_MODE = 11
    VEHICLE_COLOR = 12
    VEHICLE_ORIG_ID = 13
    DRIVER_INFO = 14
    GUARDS_INFO = 15
    APPROVED_TONNAGE = 16
    DG_TYPE = 17
    CARGO_NAME = 18
    CARGO_TONNAGE = 19
    TRANSPORT_ORIGIN = 20
    TRANSPORT_DES = 21
    TSSL = 22
    BUSSINESS_AREA = 23
    BANLINE_TYPE = 24
    APPROVED_SEATS = 25
    ORIGIN = 26
    DESTINATION = 27
    DEPARTURE_ST = 28
    DES_ST = 29
End Enum
End Namespace
