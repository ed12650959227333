' Client-side SOAP proxy: each remote operation is called by name against the service and always
' answers with a single string. Every operation follows the same pattern. A blocking function
' sends its arguments through Invoke and returns the reply. Two Async overloads start the same
' request in the background: the shorter forwards Nothing as the user state, and the longer lazily
' caches a callback delegate in a class field before calling InvokeAsync. A private completion
' handler then turns the InvokeCompletedEventArgs into a typed Completed event. Subscribe to that
' event before calling an Async method, or its result is silently dropped. The endpoint URL,
' credentials and timeout come from the SoapHttpClientProtocol base class.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www
    
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateAlertLogByTidDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateAlertLogByTidDate(ByVal centersn As Integer, ByVal alStr As String) As String
            ' Invoke finds the operation by this exact name among the proxy's attributed methods,
            ' so renaming the function without changing the string breaks the call. The array
            ' order must match the signature, because each element becomes a child of the wrapped
            ' request element in that order. For example, centersn 7 and alStr "a" produce 7 then
            ' "a". A SOAP fault or transport failure is thrown here as an exception rather than
            ' returned.
            Dim results() As Object = Me.Invoke("UpdateAlertLogByTidDate", New Object() {centersn, alStr})
            ' The wrapped response carries only the return value, so results holds one entry at
            ' index 0. CType passes Nothing through unchanged if the reply had no string content.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateAlertLogByTidDateAsync(ByVal centersn As Integer, ByVal alStr As String)
            ' Passing Nothing as the user state means this call cannot later be targeted by
            ' CancelAsync with a specific token. The request itself is identical to the
            ' three-argument overload.
            Me.UpdateAlertLogByTidDateAsync(centersn, alStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateAlertLogByTidDateAsync(ByVal centersn As Integer, ByVal alStr As String, ByVal userState As Object)
            ' The delegate is built on the first async call and reused afterwards, so repeated
            ' calls on the same proxy allocate no new callback.
            If (Me.UpdateAlertLogByTidDateOperationCompleted Is Nothing) Then
                Me.UpdateAlertLogByTidDateOperationCompleted = AddressOf Me.OnUpdateAlertLogByTidDateOperationCompleted
            End If
            ' InvokeAsync returns at once. The callback later runs on the synchronization context
            ' captured here, which is the UI thread when called from a WinForms or WPF thread. A
            ' non-Nothing userState must differ from the state of every call still outstanding on
            ' this proxy, or InvokeAsync rejects it.
            Me.InvokeAsync("UpdateAlertLogByTidDate", New Object() {centersn, alStr}, Me.UpdateAlertLogByTidDateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the outcome of every UpdateAlertLogByTidDate async call made on this instance,
        ''' success or failure alike.
        ''' </summary>
        Private Sub OnUpdateAlertLogByTidDateOperationCompleted(ByVal arg As Object)
            ' UpdateAlertLogByTidDateCompletedEvent is the backing field Visual Basic generates
            ' for the event. Testing it skips building event arguments when nobody listens, which
            ' also means an error from the call is then ignored.
            If (Not (Me.UpdateAlertLogByTidDateCompletedEvent) Is Nothing) Then
                ' InvokeAsync always hands its callback an InvokeCompletedEventArgs, so this cast
                ' matches what the base class supplies.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array travels with Error and Cancelled, so a handler should
                ' inspect Error before reading any result from the typed arguments.
                RaiseEvent UpdateAlertLogByTidDateCompleted(Me, New UpdateAlertLogByTidDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLastestAlertLog", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLastestAlertLog(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal interval As Integer) As String
            ' Three values are sent in order: centersn as an integer, isTidLogin as an xs:boolean
            ' and interval as an integer. With 3, False and 60 the request lists 3, false, 60. Any
            ' fault is thrown from Invoke.
            Dim results() As Object = Me.Invoke("GetLastestAlertLog", New Object() {centersn, isTidLogin, interval})
            ' Returns the single string element of the reply, or Nothing if the service sent none.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetLastestAlertLogAsync(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal interval As Integer)
            ' Same request as the four-argument overload with no user state attached, so the
            ' completion cannot be told apart from other stateless calls by its UserState.
            Me.GetLastestAlertLogAsync(centersn, isTidLogin, interval, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetLastestAlertLogAsync(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal interval As Integer, ByVal userState As Object)
            ' Lazily creates the GetLastestAlertLog callback once and keeps it in its field for
            ' later calls on this instance.
            If (Me.GetLastestAlertLogOperationCompleted Is Nothing) Then
                Me.GetLastestAlertLogOperationCompleted = AddressOf Me.OnGetLastestAlertLogOperationCompleted
            End If
            ' The argument array mirrors the blocking call's array exactly; the two must be
            ' changed together if the service contract changes.
            Me.InvokeAsync("GetLastestAlertLog", New Object() {centersn, isTidLogin, interval}, Me.GetLastestAlertLogOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs on the captured synchronization context once the GetLastestAlertLog request
        ''' finishes, fails or is cancelled.
        ''' </summary>
        Private Sub OnGetLastestAlertLogOperationCompleted(ByVal arg As Object)
            ' No subscriber means no event arguments are built, and the reply or error is
            ' discarded.
            If (Not (Me.GetLastestAlertLogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is the object the caller passed to the Async overload, returned
                ' unchanged so a handler can match replies to requests.
                RaiseEvent GetLastestAlertLogCompleted(Me, New GetLastestAlertLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetOprLog", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOprLog(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal startTime As ULong, ByVal endTime As ULong) As String
            ' startTime and endTime are ULong and serialize as xs:unsignedLong, so they range from
            ' 0 to 18446744073709551615 and cannot be negative. For centersn 2, True, 100 and 200
            ' the request lists 2, true, 100, 200 in that order.
            Dim results() As Object = Me.Invoke("GetOprLog", New Object() {centersn, isTidLogin, startTime, endTime})
            ' The reply's only element is cast to String; a fault never reaches this line because
            ' Invoke throws first.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetOprLogAsync(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal startTime As ULong, ByVal endTime As ULong)
            ' Delegates to the five-argument overload with Nothing as the user state; both start
            ' the same request.
            Me.GetOprLogAsync(centersn, isTidLogin, startTime, endTime, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetOprLogAsync(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal startTime As ULong, ByVal endTime As ULong, ByVal userState As Object)
            ' The GetOprLog callback is created on the first async call only and reused after
            ' that.
            If (Me.GetOprLogOperationCompleted Is Nothing) Then
                Me.GetOprLogOperationCompleted = AddressOf Me.OnGetOprLogOperationCompleted
            End If
            ' The ULong times are boxed into the object array as they are and serialized without
            ' conversion.
            Me.InvokeAsync("GetOprLog", New Object() {centersn, isTidLogin, startTime, endTime}, Me.GetOprLogOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for GetOprLog async calls on this instance.
        ''' </summary>
        Private Sub OnGetOprLogOperationCompleted(ByVal arg As Object)
            ' Skips all work when nobody is subscribed, so an unobserved failure goes unreported.
            If (Not (Me.GetOprLogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error carries any fault or transport exception, and Cancelled is set after
                ' CancelAsync, so a handler should check both before reading the result.
                RaiseEvent GetOprLogCompleted(Me, New GetOprLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMapAdditionalsSingle", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMapAdditionalsSingle(ByVal csn As Integer, ByVal infoType As Integer, ByVal isTidLogin As Boolean, ByVal sn As Integer) As String
            ' The order of csn, infoType, isTidLogin and sn must match the signature, since the
            ' elements are written by position. For example, 1, 4, True, 9 is sent as 1, 4, true,
            ' 9.
            Dim results() As Object = Me.Invoke("GetMapAdditionalsSingle", New Object() {csn, infoType, isTidLogin, sn})
            ' Returns the reply string as sent, with no parsing or validation here.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetMapAdditionalsSingleAsync(ByVal csn As Integer, ByVal infoType As Integer, ByVal isTidLogin As Boolean, ByVal sn As Integer)
            ' Starts the same request without a user state.
            Me.GetMapAdditionalsSingleAsync(csn, infoType, isTidLogin, sn, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetMapAdditionalsSingleAsync(ByVal csn As Integer, ByVal infoType As Integer, ByVal isTidLogin As Boolean, ByVal sn As Integer, ByVal userState As Object)
            ' Caches the GetMapAdditionalsSingle callback the first time any async call is made.
            If (Me.GetMapAdditionalsSingleOperationCompleted Is Nothing) Then
                Me.GetMapAdditionalsSingleOperationCompleted = AddressOf Me.OnGetMapAdditionalsSingleOperationCompleted
            End If
            ' Returns before the service replies; the outcome arrives only through the completion
            ' handler below.
            Me.InvokeAsync("GetMapAdditionalsSingle", New Object() {csn, infoType, isTidLogin, sn}, Me.GetMapAdditionalsSingleOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the base class's untyped completion data into the GetMapAdditionalsSingleCompleted
        ''' event.
        ''' </summary>
        Private Sub OnGetMapAdditionalsSingleOperationCompleted(ByVal arg As Object)
            ' The event's backing field is Nothing until a handler is added, and then the reply is
            ' dropped.
            If (Not (Me.GetMapAdditionalsSingleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A new arguments object is built for each completion and shared by all
                ' subscribers of this event.
                RaiseEvent GetMapAdditionalsSingleCompleted(Me, New GetMapAdditionalsSingleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMapAdditionals", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMapAdditionals(ByVal csn As Integer, ByVal infoType As Integer, ByVal isTidLogin As Boolean) As String
            ' Same request as GetMapAdditionalsSingle, but without the sn argument, sent as csn,
            ' infoType, isTidLogin.
            Dim results() As Object = Me.Invoke("GetMapAdditionals", New Object() {csn, infoType, isTidLogin})
            ' Takes the single return element; an empty reply yields Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetMapAdditionalsAsync(ByVal csn As Integer, ByVal infoType As Integer, ByVal isTidLogin As Boolean)
            ' Forwards to the four-argument overload with Nothing as the user state.
            Me.GetMapAdditionalsAsync(csn, infoType, isTidLogin, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetMapAdditionalsAsync(ByVal csn As Integer, ByVal infoType As Integer, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' The delegate field is filled lazily, so it stays Nothing until the first async call
            ' to GetMapAdditionals.
            If (Me.GetMapAdditionalsOperationCompleted Is Nothing) Then
                Me.GetMapAdditionalsOperationCompleted = AddressOf Me.OnGetMapAdditionalsOperationCompleted
            End If
            ' The userState passed here must not match that of any GetMapAdditionals or other call
            ' still pending on this proxy.
            Me.InvokeAsync("GetMapAdditionals", New Object() {csn, infoType, isTidLogin}, Me.GetMapAdditionalsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles every finished GetMapAdditionals async call.
        ''' </summary>
        Private Sub OnGetMapAdditionalsOperationCompleted(ByVal arg As Object)
            ' Checks for subscribers before allocating arguments.
            If (Not (Me.GetMapAdditionalsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes Results, Error, Cancelled and UserState through untouched.
                RaiseEvent GetMapAdditionalsCompleted(Me, New GetMapAdditionalsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetComOilSetByVsn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetComOilSetByVsn(ByVal csn As Integer, ByVal vsn As Integer, ByVal isTidLogin As Boolean) As String
            ' Sends csn, vsn and isTidLogin in that order; swapping the two integers would compile
            ' but send the values under the wrong names.
            Dim results() As Object = Me.Invoke("GetComOilSetByVsn", New Object() {csn, vsn, isTidLogin})
            ' Returns the reply's single string element.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetComOilSetByVsnAsync(ByVal csn As Integer, ByVal vsn As Integer, ByVal isTidLogin As Boolean)
            ' Same call, with no user state attached.
            Me.GetComOilSetByVsnAsync(csn, vsn, isTidLogin, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetComOilSetByVsnAsync(ByVal csn As Integer, ByVal vsn As Integer, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' Lazily binds the GetComOilSetByVsn completion handler to its delegate field.
            If (Me.GetComOilSetByVsnOperationCompleted Is Nothing) Then
                Me.GetComOilSetByVsnOperationCompleted = AddressOf Me.OnGetComOilSetByVsnOperationCompleted
            End If
            ' Completion is delivered through the cached delegate on the captured synchronization
            ' context.
            Me.InvokeAsync("GetComOilSetByVsn", New Object() {csn, vsn, isTidLogin}, Me.GetComOilSetByVsnOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetComOilSetByVsnCompleted for each finished async call.
        ''' </summary>
        Private Sub OnGetComOilSetByVsnOperationCompleted(ByVal arg As Object)
            ' Without a subscriber, nothing is raised and any error is lost.
            If (Not (Me.GetComOilSetByVsnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the untyped completion data into the typed event arguments.
                RaiseEvent GetComOilSetByVsnCompleted(Me, New GetComOilSetByVsnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateComOilSetByVsn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateComOilSetByVsn(ByVal csn As Integer, ByVal vsn As Integer, ByVal isTidLogin As Boolean, ByVal comOilStr As String) As String
            ' comOilStr is passed as an opaque string after csn, vsn and isTidLogin; this method
            ' does not inspect it.
            Dim results() As Object = Me.Invoke("UpdateComOilSetByVsn", New Object() {csn, vsn, isTidLogin, comOilStr})
            ' The service's reply string is returned as is.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateComOilSetByVsnAsync(ByVal csn As Integer, ByVal vsn As Integer, ByVal isTidLogin As Boolean, ByVal comOilStr As String)
            ' Forwards with Nothing as the user state.
            Me.UpdateComOilSetByVsnAsync(csn, vsn, isTidLogin, comOilStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateComOilSetByVsnAsync(ByVal csn As Integer, ByVal vsn As Integer, ByVal isTidLogin As Boolean, ByVal comOilStr As String, ByVal userState As Object)
            ' Creates the UpdateComOilSetByVsn callback only once per proxy instance.
            If (Me.UpdateComOilSetByVsnOperationCompleted Is Nothing) Then
                Me.UpdateComOilSetByVsnOperationCompleted = AddressOf Me.OnUpdateComOilSetByVsnOperationCompleted
            End If
            ' Keep this array in step with the blocking call's array, since both describe the same
            ' wrapped request.
            Me.InvokeAsync("UpdateComOilSetByVsn", New Object() {csn, vsn, isTidLogin, comOilStr}, Me.UpdateComOilSetByVsnOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for UpdateComOilSetByVsn.
        ''' </summary>
        Private Sub OnUpdateComOilSetByVsnOperationCompleted(ByVal arg As Object)
            ' Skips building arguments when nobody is subscribed.
            If (Not (Me.UpdateComOilSetByVsnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error must be checked before the handler reads any result.
                RaiseEvent UpdateComOilSetByVsnCompleted(Me, New UpdateComOilSetByVsnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetOilOmSetByVsn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOilOmSetByVsn(ByVal csn As Integer, ByVal vsn As Integer, ByVal isTidLogin As Boolean) As String
            ' Sends csn, vsn and isTidLogin by position, as GetComOilSetByVsn does, but to a
            ' different operation name.
            Dim results() As Object = Me.Invoke("GetOilOmSetByVsn", New Object() {csn, vsn, isTidLogin})
            ' Returns the reply string, or Nothing when the service returned none.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetOilOmSetByVsnAsync(ByVal csn As Integer, ByVal vsn As Integer, ByVal isTidLogin As Boolean)
            ' Same request without a user state.
            Me.GetOilOmSetByVsnAsync(csn, vsn, isTidLogin, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetOilOmSetByVsnAsync(ByVal csn As Integer, ByVal vsn As Integer, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' Lazily caches the GetOilOmSetByVsn callback.
            If (Me.GetOilOmSetByVsnOperationCompleted Is Nothing) Then
                Me.GetOilOmSetByVsnOperationCompleted = AddressOf Me.OnGetOilOmSetByVsnOperationCompleted
            End If
            ' Starts the request and returns at once.
            Me.InvokeAsync("GetOilOmSetByVsn", New Object() {csn, vsn, isTidLogin}, Me.GetOilOmSetByVsnOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises the typed completion event for GetOilOmSetByVsn.
        ''' </summary>
        Private Sub OnGetOilOmSetByVsnOperationCompleted(ByVal arg As Object)
            ' Does nothing when no handler is attached.
            If (Not (Me.GetOilOmSetByVsnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState lets a handler match this reply to the call that produced it.
                RaiseEvent GetOilOmSetByVsnCompleted(Me, New GetOilOmSetByVsnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateOilOmSetByVsn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateOilOmSetByVsn(ByVal csn As Integer, ByVal vsn As Integer, ByVal isTidLogin As Boolean, ByVal oilOmStr As String, ByVal vehicleType As String, ByVal sensorType As Integer) As String
            ' Sends six values in signature order: csn, vsn, isTidLogin, oilOmStr, vehicleType and
            ' sensorType. For example, 1, 2, False, "s", "t", 3 produces child elements in exactly
            ' that sequence.
            Dim results() As Object = Me.Invoke("UpdateOilOmSetByVsn", New Object() {csn, vsn, isTidLogin, oilOmStr, vehicleType, sensorType})
            ' Returns the single reply string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateOilOmSetByVsnAsync(ByVal csn As Integer, ByVal vsn As Integer, ByVal isTidLogin As Boolean, ByVal oilOmStr As String, ByVal vehicleType As String, ByVal sensorType As Integer)
            ' Forwards all six values plus Nothing as the user state.
            Me.UpdateOilOmSetByVsnAsync(csn, vsn, isTidLogin, oilOmStr, vehicleType, sensorType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateOilOmSetByVsnAsync(ByVal csn As Integer, ByVal vsn As Integer, ByVal isTidLogin As Boolean, ByVal oilOmStr As String, ByVal vehicleType As String, ByVal sensorType As Integer, ByVal userState As Object)
            ' The callback delegate is created on the first async call only.
            If (Me.UpdateOilOmSetByVsnOperationCompleted Is Nothing) Then
                Me.UpdateOilOmSetByVsnOperationCompleted = AddressOf Me.OnUpdateOilOmSetByVsnOperationCompleted
            End If
            ' The six-element array matches the one used by the blocking call.
            Me.InvokeAsync("UpdateOilOmSetByVsn", New Object() {csn, vsn, isTidLogin, oilOmStr, vehicleType, sensorType}, Me.UpdateOilOmSetByVsnOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for UpdateOilOmSetByVsn.
        ''' </summary>
        Private Sub OnUpdateOilOmSetByVsnOperationCompleted(ByVal arg As Object)
            ' Unsubscribed completions are discarded.
            If (Not (Me.UpdateOilOmSetByVsnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands Results, Error, Cancelled and UserState to the typed arguments.
                RaiseEvent UpdateOilOmSetByVsnCompleted(Me, New UpdateOilOmSetByVsnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImportOilOmSample", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportOilOmSample(ByVal csn As Integer, ByVal urlStr As String) As String
            ' urlStr is sent as a plain string after csn; this method does not parse or fetch it.
            Dim results() As Object = Me.Invoke("ImportOilOmSample", New Object() {csn, urlStr})
            ' Returns the service's reply string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ImportOilOmSampleAsync(ByVal csn As Integer, ByVal urlStr As String)
            ' Forwards with Nothing as the user state.
            Me.ImportOilOmSampleAsync(csn, urlStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ImportOilOmSampleAsync(ByVal csn As Integer, ByVal urlStr As String, ByVal userState As Object)
            ' Lazily binds the ImportOilOmSample completion handler.
            If (Me.ImportOilOmSampleOperationCompleted Is Nothing) Then
                Me.ImportOilOmSampleOperationCompleted = AddressOf Me.OnImportOilOmSampleOperationCompleted
            End If
            ' Returns immediately; the reply arrives through the event.
            Me.InvokeAsync("ImportOilOmSample", New Object() {csn, urlStr}, Me.ImportOilOmSampleOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns ImportOilOmSample completions into the typed event.
        ''' </summary>
        Private Sub OnImportOilOmSampleOperationCompleted(ByVal arg As Object)
            ' Skipped entirely when nobody subscribes.
            If (Not (Me.ImportOilOmSampleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A new arguments object is built for each completion.
                RaiseEvent ImportOilOmSampleCompleted(Me, New ImportOilOmSampleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetOilOmSampleList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOilOmSampleList(ByVal csn As Integer) As String
            ' The only argument is csn, so the array has a single element.
            Dim results() As Object = Me.Invoke("GetOilOmSampleList", New Object() {csn})
            ' Returns the one string element of the reply.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetOilOmSampleListAsync(ByVal csn As Integer)
            ' Same request with no user state.
            Me.GetOilOmSampleListAsync(csn, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetOilOmSampleListAsync(ByVal csn As Integer, ByVal userState As Object)
            ' Caches the GetOilOmSampleList callback on the first call.
            If (Me.GetOilOmSampleListOperationCompleted Is Nothing) Then
                Me.GetOilOmSampleListOperationCompleted = AddressOf Me.OnGetOilOmSampleListOperationCompleted
            End If
            ' The one-element array matches the blocking call.
            Me.InvokeAsync("GetOilOmSampleList", New Object() {csn}, Me.GetOilOmSampleListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for GetOilOmSampleList.
        ''' </summary>
        Private Sub OnGetOilOmSampleListOperationCompleted(ByVal arg As Object)
            ' No subscriber means no event and a lost result.
            If (Not (Me.GetOilOmSampleListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the completion data through unchanged.
                RaiseEvent GetOilOmSampleListCompleted(Me, New GetOilOmSampleListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ImportDrivers", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ImportDrivers(ByVal csn As Integer, ByVal urlStr As String) As String
            ' Same shape as ImportOilOmSample, csn then urlStr, but sent to the ImportDrivers
            ' operation.
            Dim results() As Object = Me.Invoke("ImportDrivers", New Object() {csn, urlStr})
            ' Returns the reply string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ImportDriversAsync(ByVal csn As Integer, ByVal urlStr As String)
            ' Forwards with Nothing as the user state.
            Me.ImportDriversAsync(csn, urlStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ImportDriversAsync(ByVal csn As Integer, ByVal urlStr As String, ByVal userState As Object)
            ' Lazily creates the ImportDrivers callback.
            If (Me.ImportDriversOperationCompleted Is Nothing) Then
                Me.ImportDriversOperationCompleted = AddressOf Me.OnImportDriversOperationCompleted
            End If
            ' Background request; the outcome is reported only through the completion handler.
            Me.InvokeAsync("ImportDrivers", New Object() {csn, urlStr}, Me.ImportDriversOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ImportDriversCompleted for finished calls.
        ''' </summary>
        Private Sub OnImportDriversOperationCompleted(ByVal arg As Object)
            ' Skips work when nobody is listening.
            If (Not (Me.ImportDriversCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled should be checked before using the result.
                RaiseEvent ImportDriversCompleted(Me, New ImportDriversCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateOilOmSample", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateOilOmSample(ByVal csn As Integer, ByVal ooStr As String) As String
            ' ooStr is passed through as a string after csn, without inspection.
            Dim results() As Object = Me.Invoke("UpdateOilOmSample", New Object() {csn, ooStr})
            ' Returns the single reply string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateOilOmSampleAsync(ByVal csn As Integer, ByVal ooStr As String)
            ' Same request with no user state.
            Me.UpdateOilOmSampleAsync(csn, ooStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateOilOmSampleAsync(ByVal csn As Integer, ByVal ooStr As String, ByVal userState As Object)
            ' Caches the UpdateOilOmSample callback once per instance.
            If (Me.UpdateOilOmSampleOperationCompleted Is Nothing) Then
                Me.UpdateOilOmSampleOperationCompleted = AddressOf Me.OnUpdateOilOmSampleOperationCompleted
            End If
            ' Starts the request with the cached callback.
            Me.InvokeAsync("UpdateOilOmSample", New Object() {csn, ooStr}, Me.UpdateOilOmSampleOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for UpdateOilOmSample.
        ''' </summary>
        Private Sub OnUpdateOilOmSampleOperationCompleted(ByVal arg As Object)
            ' Nothing is raised without a subscriber.
            If (Not (Me.UpdateOilOmSampleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the completion data into the typed event arguments.
                RaiseEvent UpdateOilOmSampleCompleted(Me, New UpdateOilOmSampleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteOilOmSample", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteOilOmSample(ByVal csn As Integer, ByVal ooStr As String) As String
            ' Same argument shape as UpdateOilOmSample, csn then ooStr, but sent to the
            ' DeleteOilOmSample operation name.
            Dim results() As Object = Me.Invoke("DeleteOilOmSample", New Object() {csn, ooStr})
            ' Returns the reply string, or Nothing when the reply was empty.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeleteOilOmSampleAsync(ByVal csn As Integer, ByVal ooStr As String)
            ' Forwards with Nothing as the user state.
            Me.DeleteOilOmSampleAsync(csn, ooStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteOilOmSampleAsync(ByVal csn As Integer, ByVal ooStr As String, ByVal userState As Object)
            ' Lazily fills the DeleteOilOmSample callback field on the first async call.
            If (Me.DeleteOilOmSampleOperationCompleted Is Nothing) Then
                Me.DeleteOilOmSampleOperationCompleted = AddressOf Me.OnDeleteOilOmSampleOperationCompleted
            End If
            ' InvokeAsync receives the cached delegate, which the base class calls on the captured
            ' synchronization context when the call ends.
            Me.InvokeAsync("DeleteOilOmSample", New Object() {csn, ooStr}, Me.DeleteOilOmSampleOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
