' Plain data holder pairing a peer ip and port with a serial number, command, user and device type
' enums, a tidImei string and raw bytes.
Imports System
Imports System.Net.Sockets
Imports System.Collections.Concurrent

Public Class ClassAppCommBasic
    Public Property ip() As String = ""
    Public Property port() As Integer
    Public Property serialNo() As UInt16

    Public Property cmd() As EnumAppUdpCmd
    Public Property cuserType() As EnumClientUserType
    Public Property deviceType() As EnumAccessDeviceType
    Public Property tidImei() As String = ""
    Public Property recBytes() As Byte() = New Byte() {}

End Class
