' Plain data holder for one carrier record, with name and status starting as empty strings rather
' than Nothing.
Imports System.Net.NetworkInformation
Imports WindowsControlLibrary.MySQL
Imports System.Data.OleDb
Namespace ZenriRen
Public Class ClassZenriRenCarrier

    ''' <summary>
    ''' Stamped from the local clock once, when the instance is constructed.
    ''' </summary>
    Public Property createDate As Date = Now
    Public Property carrier_name As String = ""
    Public Property carrier_status As String = ""
    Public Property carrier_type As String
    Public Property carrier_num As Integer
    Public Property carrier_id As Integer
End Class
End Namespace
