Imports Newtonsoft.Json

Namespace ZJXL
    ''' <summary>
    ''' Client for the remote API. Each call joins its parameters as a form string, encrypts it into
    ''' a hex path segment and adds the encrypted client id as client_id. It then sends the request
    ''' through a new ClassDataExchangeService with 5 s timeouts, and decrypts and deserializes the
    ''' JSON reply. The token from Login is kept in loginResult and placed in every later query. Any
    ''' exception is logged and returns Nothing.
    ''' </summary>
    Public Class ClassZJXLManager
        Private transCode As New ClassTransCode
        ''' <summary>
        ''' 访问服务用的协议，可改为 http（例如本机的替身）；服务器由构造函数给出
        ''' </summary>
        Public Shared Property Scheme As String = "https"
        ''' <summary>
        ''' Every instance receives these values from its only constructor before Login runs.
        ''' </summary>
        Private _server As String = "zhiyunopenapitest.95155.com"
        Private _userName As String = "your-user-name"
        Private _password As String = "your-password"
        Private _clientId As String = "your-client-id"
        ''' <summary>
        ''' Encrypted again on each call; since the key and IV are fixed, the hex comes out the same
        ''' every time.
        ''' </summary>
        Public Function GetEncodedClientID() As String
            Return transCode.Encode(_clientId)
        End Function
        Public Sub New(ByVal server As String, ByVal userName As String, ByVal password As String, ByVal clientID As String)
            _server = server
            _userName = userName
            _password = password
            _clientId = clientID
            ' Logs in during construction. If that fails, loginResult stays as its initial empty
            ' object, and later queries send an empty token.
            Me.Login()
        End Sub
        ''' <summary>
        ''' Starts as an empty ClassLoginResult, so result is Nothing and formats as an empty token
        ''' until Login replaces it.
        ''' </summary>
        Dim loginResult As New ClassLoginResult

        Public Function checkVehicleExist(ByVal vno As String) As ClassLoginResult
            Try
                Dim dataChange As New ClassDataExchangeService(5000, 5000)
                ' Hex contains only 0-9 and A-F, so the encrypted query can sit in the URL path
                ' without escaping.
                Dim postData As String = transCode.Encode(String.Format("token={0}&vclN={1}", loginResult.result, vno))
                Dim url As String = String.Format(Scheme & "://{0}/apis/checkVehicleExist/{1}?client_id={2}", _server, postData, Me.GetEncodedClientID())
                ' Blocks for up to 5 s. A timeout or HTTP failure gives an empty string, which
                ' Decode turns into Nothing; the deserializer then rejects it, and the Catch
                ' returns Nothing.
                Dim results As String = dataChange.GetResult(url)
                Dim reslt = Me.transCode.Decode(results)
                Dim deserSetting As New JsonSerializerSettings
                deserSetting.NullValueHandling = NullValueHandling.Ignore
                ' Null JSON values are skipped, so resultStr and other properties keep their
                ' initial values.
                Dim vehicleInfo = JsonConvert.DeserializeObject(Of ClassLoginResult)(reslt, deserSetting)
                ' An expired token triggers a new Login, which replaces loginResult, but this
                ' query is not repeated: the caller gets the failed reply with its decrypted text
                ' in resultStr and must call again.
                If vehicleInfo.status = EnumLoginResult.令牌失效 Then
                    Me.Login()
                    vehicleInfo.resultStr = reslt
                End If

                Return vehicleInfo
            Catch ex As Exception
                My.Application.Log.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "checkVehicleExist")

            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' vnoListStr goes into vclNs unchanged, so the caller must supply the list already
        ''' formatted; the reply uses the same list type as HisTrackInfo.
        ''' </summary>
        Public Function MultiVehicleLastPosition(ByVal vnoListStr As String, ByVal timeNearby As Integer) As ClassHisTrackPositionResult
            Try
                Dim dataChange As New ClassDataExchangeService(5000, 5000)
                Dim postData As String = transCode.Encode(String.Format("token={0}&vclNs={1}&timeNearby={2}", loginResult.result, vnoListStr, timeNearby))
                Dim url As String = String.Format(Scheme & "://{0}/apis/opGpVclPosBat/{1}?client_id={2}", _server, postData, Me.GetEncodedClientID())
                Dim results As String = dataChange.GetResult(url)
                Dim reslt = Me.transCode.Decode(results)
                Dim deserSetting As New JsonSerializerSettings
                deserSetting.NullValueHandling = NullValueHandling.Ignore
                Dim vehicleInfo = JsonConvert.DeserializeObject(Of ClassHisTrackPositionResult)(reslt, deserSetting)
                ' Same expired-token handling as checkVehicleExist: log in again and return the
                ' failed reply.
                If vehicleInfo.status = EnumLoginResult.令牌失效 Then
                    Me.Login()
                    vehicleInfo.resultStr = reslt
                End If

                Return vehicleInfo
            Catch ex As Exception
                My.Application.Log.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "HisTrackInfo")

            End Try
            Return Nothing
        End Function
        '查询历史轨迹
        Public Function HisTrackInfo(ByVal vno As String, ByVal startDate As Date, ByVal endDate As Date) As ClassHisTrackPositionResult
            Try
                Dim dataChange As New ClassDataExchangeService(5000, 5000)
                ' Both bounds are sent as 24-hour yyyy-MM-dd HH:mm:ss text with no time-zone
                ' marker, taken from the Date values as given.
                Dim postData As String = transCode.Encode(String.Format("token={0}&vclN={1}&qryBtm={2}&qryEtm={3}", loginResult.result, _
                                                   vno, startDate.ToString("yyyy-MM-dd HH:mm:ss"), endDate.ToString("yyyy-MM-dd HH:mm:ss")))
                Dim url As String = String.Format(Scheme & "://{0}/apis/queryHisTrackInfo/{1}?client_id={2}", _server, postData, Me.GetEncodedClientID())
                Dim results As String = dataChange.GetResult(url)
                Dim reslt = Me.transCode.Decode(results)
                Dim deserSetting As New JsonSerializerSettings
                deserSetting.NullValueHandling = NullValueHandling.Ignore
                Dim vehicleInfo = JsonConvert.DeserializeObject(Of ClassHisTrackPositionResult)(reslt, deserSetting)
                If vehicleInfo.status = EnumLoginResult.令牌失效 Then
                    Me.Login()
                    vehicleInfo.resultStr = reslt
                End If

                Return vehicleInfo
            Catch ex As Exception
                My.Application.Log.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "HisTrackInfo")

            End Try
            Return Nothing
        End Function
        Public Function Login() As ClassLoginResult
            Try

                Dim dataChange As New ClassDataExchangeService(5000, 5000)
                Dim postData As String = transCode.Encode(String.Format("user={0}&pwd={1}", _userName, _password))
                Dim url As String = String.Format(Scheme & "://{0}/apis/login/{1}?client_id={2}", _server, postData, Me.GetEncodedClientID())
                Dim results As String = dataChange.GetResult(url)
                ' Deserialized with default settings, and the reply replaces loginResult with no
                ' status check, so a failed login also overwrites the previous token.
                Dim loginInfo = JsonConvert.DeserializeObject(Of ClassLoginResult)(Me.transCode.Decode(results))
                loginResult = loginInfo
                Return loginInfo
            Catch ex As Exception
                My.Application.Log.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "Login")

            End Try
            Return Nothing
        End Function


        ''' <summary>
        ''' timeNearBy defaults to 30 and is sent unchanged as timeNearby.
        ''' </summary>
        Public Function GetLastestPositionSingleCar(ByVal vno As String, Optional ByVal timeNearBy As Integer = 30) As ClassBasicPositionResult
            Try
                Dim dataChange As New ClassDataExchangeService(5000, 5000)
                Dim postData As String = transCode.Encode(String.Format("token={0}&vclN={1}&timeNearby={2}", loginResult.result, vno, timeNearBy))
                Dim url As String = String.Format(Scheme & "://{0}/apis/opGpVclPos/{1}?client_id={2}", _server, postData, Me.GetEncodedClientID())
                Dim results As String = dataChange.GetResult(url)
                Dim reslt = Me.transCode.Decode(results)
                Dim deserSetting As New JsonSerializerSettings
                deserSetting.NullValueHandling = NullValueHandling.Ignore
                Dim vehicleInfo = JsonConvert.DeserializeObject(Of ClassBasicPositionResult)(reslt, deserSetting)
                ' Same expired-token handling: Login runs again and the caller receives this reply
                ' with its text in resultStr.
                If vehicleInfo.status = EnumLoginResult.令牌失效 Then
                    Me.Login()
                    vehicleInfo.resultStr = reslt
                End If

                Return vehicleInfo
            Catch ex As Exception
                My.Application.Log.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "GetLastestPositionSingleCar")

            End Try
            Return Nothing
        End Function
    End Class
End Namespace
