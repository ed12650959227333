''' <summary>
''' Holds the state of one connected client: its TITCP connection, UDP state, credentials, login
''' type, center serial number, and a table of its vehicles keyed by terminal id. ClassClientManager
''' indexes clients by centerSN and by the socket handle of Itcp. It changes the vehicle table
''' through AddVInfo and RemoveVInfo while mirroring each change into its own tid index. Other code
''' reads the table through the Get functions and IsContainsTid.
''' </summary>
Public Class ClassClient
    Private vInfo As Hashtable
    Private centerSNData As Integer
    Private itcpValue As TITCP
    Private udpClientValue As UdpClientStateObject
    Private UsernameData As String
    Private passValue As String
    Private changeTypeValue As AddDel
    Private clientTypeValue As EnumClientLoginType

    Public Sub New()
        ' The synchronized wrapper serializes each single call on the table.
        vInfo = Hashtable.Synchronized(New Hashtable)
        ' Both connection objects are created here, so a new instance has Itcp set until the
        ' setter replaces it. ClassClientManager.Add reads Itcp.socketHandle.
        itcpValue = New TITCP("ClassClient")
        udpClientValue = New UdpClientStateObject
    End Sub

    '获取client下面的所有车辆列表
    Public Function GetVinfoHashtable() As Hashtable
        ' Returns the live table rather than a copy, so changes made through it affect this
        ' client.
        Return vInfo
    End Function
    '得到client下面车辆List
    Public Function GetVInfoList() As List(Of ClassVehicleInfo)
        ' Copies every non-Nothing value into a new list. If enumeration throws, the exception is
        ' logged and Nothing is returned, so callers must allow for it.
        Try
            Dim myEnumerator As IEnumerator = vInfo.GetEnumerator()
            Dim vList As New List(Of ClassVehicleInfo)
            While (myEnumerator.MoveNext())
                If (Not myEnumerator.Current Is Nothing) Then
                    Dim de As DictionaryEntry = DirectCast(myEnumerator.Current, DictionaryEntry)
                    If Not de.Value Is Nothing Then
                        vList.Add(DirectCast(de.Value, ClassVehicleInfo))
                    End If
                End If
            End While
            Return vList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVInfoList")
        End Try
        Return Nothing
    End Function

    Public Function GetVinfoCount() As Integer
        Return vInfo.Count
    End Function

    Protected Friend Sub RemoveVInfo(ByVal tid As String)
        If vInfo.ContainsKey(tid) Then
            vInfo.Remove(tid)
        End If
    End Sub

    ''' <summary>
    ''' The net effect is insert-or-replace: a second call with the same tid keeps only the newer
    ''' vehicle.
    ''' </summary>
    Protected Friend Sub AddVInfo(ByVal tid As String, ByVal vi As ClassVehicleInfo)
        If Not vInfo.ContainsKey(tid) Then
            vInfo.Add(tid, vi)
        Else
            vInfo(tid) = vi
        End If
    End Sub

    '中心序列号
    Public Property centerSN() As Integer
        Get
            Return Me.centerSNData
        End Get
        Set(ByVal Value As Integer)
            Me.centerSNData = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the vehicle for tid, or Nothing when it is absent or the lookup throws.
    ''' </summary>
    Public Function IsContainsTid(ByVal tid As String) As ClassVehicleInfo
        Try
            If Me.vInfo.ContainsKey(tid) Then
                Return DirectCast(Me.vInfo.Item(tid), ClassVehicleInfo)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsTid")

        End Try
        Return Nothing
    End Function


    Public Property Itcp() As TITCP
        Get
            Return itcpValue
        End Get
        Set(ByVal Value As TITCP)
            itcpValue = Value
        End Set
    End Property

    Public Property udpClient() As UdpClientStateObject
        Get
            Return udpClientValue
        End Get
        Set(ByVal Value As UdpClientStateObject)
            udpClientValue = Value
        End Set
    End Property

    Public Property Username() As String
        Get
            Return Me.UsernameData
        End Get
        Set(ByVal Value As String)
            Me.UsernameData = Value
        End Set
    End Property


    Public Property Pass() As String
        Get
            Return Me.passValue
        End Get
        Set(ByVal Value As String)
            Me.passValue = Value
        End Set
    End Property


    Public Property ChangeType() As AddDel
        Get
            Return Me.changeTypeValue
        End Get
        Set(ByVal Value As AddDel)
            Me.changeTypeValue = Value
        End Set
    End Property

    Public Property ClientType() As EnumClientLoginType
        Get
            Return Me.clientTypeValue
        End Get
        Set(ByVal Value As EnumClientLoginType)
            Me.clientTypeValue = Value
        End Set
    End Property

End Class
