' Client-side calls to a remote SOAP web service for taxi SMS queries and sending, phone blacklist
' operations, caller lookups, call messages, nearby queries, and login and logout. Each operation
' is offered three ways: a blocking function, a pair of asynchronous overloads, and a private
' completion handler. The blocking function passes the operation name and an argument array to the
' inherited Invoke, then casts the first returned element to String. The asynchronous overloads
' all lead into the overload that takes userState, which caches a completion delegate on first use
' and hands it to InvokeAsync. When the reply arrives, the handler wraps the base completion
' arguments in an operation-specific event-args object and raises the matching Completed event.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www
    
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for the TaxiQueryAckSmsCount asynchronous call. InvokeAsync posts it
        ''' back through the synchronization context captured when the call started, so in a UI app
        ''' it runs on the thread that made the call.
        ''' </summary>
        Private Sub OnTaxiQueryAckSmsCountOperationCompleted(ByVal arg As Object)
            ' The hidden Event backing field that VB creates for the event is Nothing while no
            ' handler is attached. In that case the reply is dropped, including any error it
            ' carries.
            If (Not (Me.TaxiQueryAckSmsCountCompletedEvent) Is Nothing) Then
                ' The base class always passes an InvokeCompletedEventArgs here. Its Results array
                ' holds the server's return values in the same order the blocking call would give
                ' them.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are forwarded unchanged, so a subscriber must check them
                ' before using the result.
                RaiseEvent TaxiQueryAckSmsCountCompleted(Me, New TaxiQueryAckSmsCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiQueryAckSmsList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiQueryAckSmsList(ByVal centersn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal callSrc As Integer, ByVal tidListStr As String, ByVal ackSmsType As Integer) As String
            ' Blocks until the response arrives or the inherited Timeout expires. The base class
            ' looks up the SOAP metadata by the name "TaxiQueryAckSmsList" and serializes the
            ' array elements by position against this method's parameters. Renaming the method, or
            ' reordering either list on its own, breaks the request. A SOAP fault from the server
            ' surfaces here as a thrown exception, not as a return value.
            Dim results() As Object = Me.Invoke("TaxiQueryAckSmsList", New Object() {centersn, startTime, endTime, callSrc, tidListStr, ackSmsType})
            ' The service returns a single value, so only element 0 exists. With Option Strict
            ' Off, CType does the narrowing from Object. If the response carries no value, the
            ' result is Nothing, not an empty string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TaxiQueryAckSmsListAsync(ByVal centersn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal callSrc As Integer, ByVal tidListStr As String, ByVal ackSmsType As Integer)
            ' Passing Nothing as userState means the call cannot later be singled out by state,
            ' for example to cancel it.
            Me.TaxiQueryAckSmsListAsync(centersn, startTime, endTime, callSrc, tidListStr, ackSmsType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TaxiQueryAckSmsListAsync(ByVal centersn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal callSrc As Integer, ByVal tidListStr As String, ByVal ackSmsType As Integer, ByVal userState As Object)
            ' The SendOrPostCallback is created once per proxy instance and reused by every later
            ' TaxiQueryAckSmsList call. Concurrent calls therefore share one handler and can be
            ' told apart only by their userState.
            If (Me.TaxiQueryAckSmsListOperationCompleted Is Nothing) Then
                ' Points the cached delegate at the private handler below, which turns the raw
                ' completion into the typed event.
                Me.TaxiQueryAckSmsListOperationCompleted = AddressOf Me.OnTaxiQueryAckSmsListOperationCompleted
            End If
            ' Returns immediately. A non-Nothing userState must differ from that of every call
            ' still pending on this instance, because the base class tracks outstanding calls by
            ' that object and rejects a duplicate.
            Me.InvokeAsync("TaxiQueryAckSmsList", New Object() {centersn, startTime, endTime, callSrc, tidListStr, ackSmsType}, Me.TaxiQueryAckSmsListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises TaxiQueryAckSmsListCompleted with the string reply, or with the error or
        ''' cancellation flag when the call did not succeed.
        ''' </summary>
        Private Sub OnTaxiQueryAckSmsListOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the completed call leaves no trace.
            If (Not (Me.TaxiQueryAckSmsListCompletedEvent) Is Nothing) Then
                ' The cast cannot fail, because InvokeAsync always supplies this type to the
                ' callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is the same object the caller passed to the async overload, so the
                ' subscriber can match the reply to its request.
                RaiseEvent TaxiQueryAckSmsListCompleted(Me, New TaxiQueryAckSmsListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiSendSmsLcqxt", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiSendSmsLcqxt(ByVal key As Long, ByVal sendDateStr As String, ByVal sendPhoneNum As String, ByVal sendContent As String) As String
            ' Sends key, sendDateStr, sendPhoneNum and sendContent in exactly that order. The date
            ' travels as text, so any date formatting must be done by the caller before this call.
            Dim results() As Object = Me.Invoke("TaxiSendSmsLcqxt", New Object() {key, sendDateStr, sendPhoneNum, sendContent})
            ' The reply is returned as the raw string the service sent. This method does not parse
            ' or check it.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TaxiSendSmsLcqxtAsync(ByVal key As Long, ByVal sendDateStr As String, ByVal sendPhoneNum As String, ByVal sendContent As String)
            ' Convenience overload with no userState. The completion event still fires, but its
            ' UserState is Nothing.
            Me.TaxiSendSmsLcqxtAsync(key, sendDateStr, sendPhoneNum, sendContent, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TaxiSendSmsLcqxtAsync(ByVal key As Long, ByVal sendDateStr As String, ByVal sendPhoneNum As String, ByVal sendContent As String, ByVal userState As Object)
            ' Lazy, one-time delegate setup. Later TaxiSendSmsLcqxtAsync calls on the same
            ' instance reuse the stored delegate.
            If (Me.TaxiSendSmsLcqxtOperationCompleted Is Nothing) Then
                ' Binds the delegate to this instance's handler, so events are raised on the proxy
                ' that started the call.
                Me.TaxiSendSmsLcqxtOperationCompleted = AddressOf Me.OnTaxiSendSmsLcqxtOperationCompleted
            End If
            ' Queues the four-argument request without blocking. The result arrives only through
            ' TaxiSendSmsLcqxtCompleted.
            Me.InvokeAsync("TaxiSendSmsLcqxt", New Object() {key, sendDateStr, sendPhoneNum, sendContent}, Me.TaxiSendSmsLcqxtOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when a TaxiSendSmsLcqxt request finishes, fails or is cancelled.
        ''' </summary>
        Private Sub OnTaxiSendSmsLcqxtOperationCompleted(ByVal arg As Object)
            ' Skips all work when no code has subscribed to TaxiSendSmsLcqxtCompleted.
            If (Not (Me.TaxiSendSmsLcqxtCompletedEvent) Is Nothing) Then
                ' Results, Error, Cancelled and UserState are read from the base completion object
                ' and passed on as they are.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args object exposes the reply to subscribers. If Error is set, Results
                ' may not hold a usable value.
                RaiseEvent TaxiSendSmsLcqxtCompleted(Me, New TaxiSendSmsLcqxtCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiBlackPhoneAdd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiBlackPhoneAdd(ByVal centersn As Integer, ByVal phone As String, ByVal reason As String) As String
            ' Argument order is centersn, phone, reason. Phone and reason are both strings, so
            ' swapping them compiles but sends the values in the wrong fields.
            Dim results() As Object = Me.Invoke("TaxiBlackPhoneAdd", New Object() {centersn, phone, reason})
            ' Returns the service's string reply unchanged. Any status it encodes must be
            ' interpreted by the caller.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TaxiBlackPhoneAddAsync(ByVal centersn As Integer, ByVal phone As String, ByVal reason As String)
            ' Forwards to the userState overload with Nothing.
            Me.TaxiBlackPhoneAddAsync(centersn, phone, reason, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TaxiBlackPhoneAddAsync(ByVal centersn As Integer, ByVal phone As String, ByVal reason As String, ByVal userState As Object)
            ' Creates the TaxiBlackPhoneAdd completion delegate only on the first asynchronous
            ' call.
            If (Me.TaxiBlackPhoneAddOperationCompleted Is Nothing) Then
                ' Binds the cached delegate to OnTaxiBlackPhoneAddOperationCompleted so the reply
                ' is turned into the typed event.
                Me.TaxiBlackPhoneAddOperationCompleted = AddressOf Me.OnTaxiBlackPhoneAddOperationCompleted
            End If
            ' Non-blocking variant of TaxiBlackPhoneAdd with the same argument order as the
            ' blocking version.
            Me.InvokeAsync("TaxiBlackPhoneAdd", New Object() {centersn, phone, reason}, Me.TaxiBlackPhoneAddOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns a finished TaxiBlackPhoneAdd call into the TaxiBlackPhoneAddCompleted event.
        ''' </summary>
        Private Sub OnTaxiBlackPhoneAddOperationCompleted(ByVal arg As Object)
            ' No subscriber means no event and no allocation.
            If (Not (Me.TaxiBlackPhoneAddCompletedEvent) Is Nothing) Then
                ' The base class always supplies an InvokeCompletedEventArgs here, so this cast
                ' cannot fail.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers receive the reply string or the error through
                ' TaxiBlackPhoneAddCompletedEventArgs.
                RaiseEvent TaxiBlackPhoneAddCompleted(Me, New TaxiBlackPhoneAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiQueryJiFeiDelete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiQueryJiFeiDelete(ByVal centersn As Integer, ByVal phone As String) As String
            ' Takes the same two arguments, in the same order, as TaxiBlackPhoneQuery: centersn
            ' first, then phone.
            Dim results() As Object = Me.Invoke("TaxiQueryJiFeiDelete", New Object() {centersn, phone})
            ' Element 0 is the only return value the service defines for this operation.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TaxiQueryJiFeiDeleteAsync(ByVal centersn As Integer, ByVal phone As String)
            ' Overload without userState, so concurrent calls of this kind cannot be told apart in
            ' the event.
            Me.TaxiQueryJiFeiDeleteAsync(centersn, phone, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TaxiQueryJiFeiDeleteAsync(ByVal centersn As Integer, ByVal phone As String, ByVal userState As Object)
            ' One delegate per instance. Checking for Nothing avoids allocating a new callback on
            ' every call.
            If (Me.TaxiQueryJiFeiDeleteOperationCompleted Is Nothing) Then
                ' Binds the cached delegate to OnTaxiQueryJiFeiDeleteOperationCompleted, which
                ' raises the typed event.
                Me.TaxiQueryJiFeiDeleteOperationCompleted = AddressOf Me.OnTaxiQueryJiFeiDeleteOperationCompleted
            End If
            ' Sends centersn and phone asynchronously. The outcome is delivered only through
            ' TaxiQueryJiFeiDeleteCompleted.
            Me.InvokeAsync("TaxiQueryJiFeiDelete", New Object() {centersn, phone}, Me.TaxiQueryJiFeiDeleteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for TaxiQueryJiFeiDelete.
        ''' </summary>
        Private Sub OnTaxiQueryJiFeiDeleteOperationCompleted(ByVal arg As Object)
            ' Checks for subscribers before building the event args.
            If (Not (Me.TaxiQueryJiFeiDeleteCompletedEvent) Is Nothing) Then
                ' Casts the raw callback argument to the completion type that InvokeAsync always
                ' passes.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the reply, error, cancellation flag and caller state to subscribers.
                RaiseEvent TaxiQueryJiFeiDeleteCompleted(Me, New TaxiQueryJiFeiDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiBlackPhoneQuery", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiBlackPhoneQuery(ByVal centersn As Integer, ByVal phone As String) As String
            ' Synchronous lookup keyed by centersn and phone. It blocks the caller until the
            ' service answers.
            Dim results() As Object = Me.Invoke("TaxiBlackPhoneQuery", New Object() {centersn, phone})
            ' Returns the service's reply text, or Nothing if the response holds no value.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TaxiBlackPhoneQueryAsync(ByVal centersn As Integer, ByVal phone As String)
            ' Forwards with a Nothing userState.
            Me.TaxiBlackPhoneQueryAsync(centersn, phone, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TaxiBlackPhoneQueryAsync(ByVal centersn As Integer, ByVal phone As String, ByVal userState As Object)
            ' The delegate field is shared by all TaxiBlackPhoneQuery asynchronous calls on this
            ' proxy.
            If (Me.TaxiBlackPhoneQueryOperationCompleted Is Nothing) Then
                ' Binds the shared delegate to OnTaxiBlackPhoneQueryOperationCompleted.
                Me.TaxiBlackPhoneQueryOperationCompleted = AddressOf Me.OnTaxiBlackPhoneQueryOperationCompleted
            End If
            ' Starts the lookup and returns at once. The result comes through
            ' TaxiBlackPhoneQueryCompleted.
            Me.InvokeAsync("TaxiBlackPhoneQuery", New Object() {centersn, phone}, Me.TaxiBlackPhoneQueryOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises TaxiBlackPhoneQueryCompleted when the asynchronous lookup ends.
        ''' </summary>
        Private Sub OnTaxiBlackPhoneQueryOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the finished lookup is discarded.
            If (Not (Me.TaxiBlackPhoneQueryCompletedEvent) Is Nothing) Then
                ' Reads the base completion data; the cast cannot fail because the base class
                ' always supplies this type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the results in the typed args that subscribers read.
                RaiseEvent TaxiBlackPhoneQueryCompleted(Me, New TaxiBlackPhoneQueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiCallUserinfoQueryByOpenid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiCallUserinfoQueryByOpenid(ByVal openID As String) As String
            ' Sends a single string argument, openID. An array of one element still matches the
            ' operation's one parameter by position.
            Dim results() As Object = Me.Invoke("TaxiCallUserinfoQueryByOpenid", New Object() {openID})
            ' Returns the reply string exactly as received.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TaxiCallUserinfoQueryByOpenidAsync(ByVal openID As String)
            ' Overload without caller state.
            Me.TaxiCallUserinfoQueryByOpenidAsync(openID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TaxiCallUserinfoQueryByOpenidAsync(ByVal openID As String, ByVal userState As Object)
            ' First-use creation of the TaxiCallUserinfoQueryByOpenid callback.
            If (Me.TaxiCallUserinfoQueryByOpenidOperationCompleted Is Nothing) Then
                ' Binds the callback to OnTaxiCallUserinfoQueryByOpenidOperationCompleted.
                Me.TaxiCallUserinfoQueryByOpenidOperationCompleted = AddressOf Me.OnTaxiCallUserinfoQueryByOpenidOperationCompleted
            End If
            ' Asynchronous form of the openID lookup. Concurrent calls need distinct non-Nothing
            ' userState objects.
            Me.InvokeAsync("TaxiCallUserinfoQueryByOpenid", New Object() {openID}, Me.TaxiCallUserinfoQueryByOpenidOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Delivers the openID lookup result as an event.
        ''' </summary>
        Private Sub OnTaxiCallUserinfoQueryByOpenidOperationCompleted(ByVal arg As Object)
            ' Does nothing unless TaxiCallUserinfoQueryByOpenidCompleted has a handler.
            If (Not (Me.TaxiCallUserinfoQueryByOpenidCompletedEvent) Is Nothing) Then
                ' Casts the callback argument to the completion type that InvokeAsync always
                ' passes.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the reply and the caller's state object unchanged.
                RaiseEvent TaxiCallUserinfoQueryByOpenidCompleted(Me, New TaxiCallUserinfoQueryByOpenidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiCallMsgAdd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiCallMsgAdd(ByVal callPhone As String, ByVal callType As Integer, ByVal callDateStr As String, ByVal callContent As String, ByVal callLat As Double, ByVal callLng As Double, ByVal depAddr As String, ByVal depLat As Double, ByVal depLng As Double, ByVal xiaoFei As Double, ByVal callSrc As Integer, ByVal destAddr As String, ByVal destLng As Double, ByVal destLat As Double) As String
            ' Fourteen positional arguments. The call and departure points are sent latitude
            ' first, but the destination is sent longitude first (destLng, then destLat). For a
            ' destination with lng 116.4 and lat 39.9, 116.4 must be element 13 and 39.9 element
            ' 14. All of these are Double, so a swap compiles silently.
            Dim results() As Object = Me.Invoke("TaxiCallMsgAdd", New Object() {callPhone, callType, callDateStr, callContent, callLat, callLng, depAddr, depLat, depLng, xiaoFei, callSrc, destAddr, destLng, destLat})
            ' Returns the single string the service replies with.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TaxiCallMsgAddAsync(ByVal callPhone As String, ByVal callType As Integer, ByVal callDateStr As String, ByVal callContent As String, ByVal callLat As Double, ByVal callLng As Double, ByVal depAddr As String, ByVal depLat As Double, ByVal depLng As Double, ByVal xiaoFei As Double, ByVal callSrc As Integer, ByVal destAddr As String, ByVal destLng As Double, ByVal destLat As Double)
            ' Same fourteen arguments in the same order, with a Nothing userState appended.
            Me.TaxiCallMsgAddAsync(callPhone, callType, callDateStr, callContent, callLat, callLng, depAddr, depLat, depLng, xiaoFei, callSrc, destAddr, destLng, destLat, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TaxiCallMsgAddAsync(ByVal callPhone As String, ByVal callType As Integer, ByVal callDateStr As String, ByVal callContent As String, ByVal callLat As Double, ByVal callLng As Double, ByVal depAddr As String, ByVal depLat As Double, ByVal depLng As Double, ByVal xiaoFei As Double, ByVal callSrc As Integer, ByVal destAddr As String, ByVal destLng As Double, ByVal destLat As Double, ByVal userState As Object)
            ' Caches the completion delegate for TaxiCallMsgAdd the first time it is needed.
            If (Me.TaxiCallMsgAddOperationCompleted Is Nothing) Then
                ' Binds the cached delegate to OnTaxiCallMsgAddOperationCompleted.
                Me.TaxiCallMsgAddOperationCompleted = AddressOf Me.OnTaxiCallMsgAddOperationCompleted
            End If
            ' The argument array must keep the same order as in TaxiCallMsgAdd, including the
            ' reversed destLng and destLat pair.
            Me.InvokeAsync("TaxiCallMsgAdd", New Object() {callPhone, callType, callDateStr, callContent, callLat, callLng, depAddr, depLat, depLng, xiaoFei, callSrc, destAddr, destLng, destLat}, Me.TaxiCallMsgAddOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises TaxiCallMsgAddCompleted once the message add finishes.
        ''' </summary>
        Private Sub OnTaxiCallMsgAddOperationCompleted(ByVal arg As Object)
            ' Skips the event when nobody is listening.
            If (Not (Me.TaxiCallMsgAddCompletedEvent) Is Nothing) Then
                ' Takes the result data from the completion object the base class always supplies.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers receive the reply, or the error when the add failed.
                RaiseEvent TaxiCallMsgAddCompleted(Me, New TaxiCallMsgAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiQueryNearby", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiQueryNearby(ByVal lng As Double, ByVal lat As Double) As String
            ' Longitude is sent before latitude here. This is the reverse of the callLat and
            ' callLng order used by TaxiCallMsgAdd.
            Dim results() As Object = Me.Invoke("TaxiQueryNearby", New Object() {lng, lat})
            ' Returns the service's reply string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TaxiQueryNearbyAsync(ByVal lng As Double, ByVal lat As Double)
            ' Forwards lng and lat in the same order, with no caller state.
            Me.TaxiQueryNearbyAsync(lng, lat, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TaxiQueryNearbyAsync(ByVal lng As Double, ByVal lat As Double, ByVal userState As Object)
            ' The TaxiQueryNearby callback is built once and then reused.
            If (Me.TaxiQueryNearbyOperationCompleted Is Nothing) Then
                ' Binds it to OnTaxiQueryNearbyOperationCompleted.
                Me.TaxiQueryNearbyOperationCompleted = AddressOf Me.OnTaxiQueryNearbyOperationCompleted
            End If
            ' Non-blocking nearby query, with arguments in the order lng, then lat.
            Me.InvokeAsync("TaxiQueryNearby", New Object() {lng, lat}, Me.TaxiQueryNearbyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the finished nearby query into an event.
        ''' </summary>
        Private Sub OnTaxiQueryNearbyOperationCompleted(ByVal arg As Object)
            ' Returns quietly when TaxiQueryNearbyCompleted has no handler.
            If (Not (Me.TaxiQueryNearbyCompletedEvent) Is Nothing) Then
                ' Casts the callback argument to the base completion type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards results, error, cancellation and state.
                RaiseEvent TaxiQueryNearbyCompleted(Me, New TaxiQueryNearbyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is a zero-length array: an upper bound of -1 means no elements.
            ' The request therefore carries no parameters.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' The service's one return value is read from element 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            ' Passes Nothing as the caller state.
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Creates the HelloWorld callback only on first use.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                ' Binds it to OnHelloWorldOperationCompleted.
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Uses the same empty argument array as the blocking call.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises HelloWorldCompleted when the call ends.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' Does nothing without a subscriber.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' Reads the result data from the base completion object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the reply, or the error, to subscribers.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LogOut", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LogOut(ByVal centersn As Integer, ByVal weixin As String, ByVal server As String) As String
            ' The argument order is centersn, weixin, server. Here centersn comes first, whereas
            ' SaveWeixinLogin puts it last.
            Dim results() As Object = Me.Invoke("LogOut", New Object() {centersn, weixin, server})
            ' Returns the service's reply text unchanged.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LogOutAsync(ByVal centersn As Integer, ByVal weixin As String, ByVal server As String)
            ' Forwards the arguments with no caller state.
            Me.LogOutAsync(centersn, weixin, server, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LogOutAsync(ByVal centersn As Integer, ByVal weixin As String, ByVal server As String, ByVal userState As Object)
            ' Lazily creates the LogOut completion callback.
            If (Me.LogOutOperationCompleted Is Nothing) Then
                ' Binds the callback to OnLogOutOperationCompleted.
                Me.LogOutOperationCompleted = AddressOf Me.OnLogOutOperationCompleted
            End If
            ' Sends the logout request without blocking the caller.
            Me.InvokeAsync("LogOut", New Object() {centersn, weixin, server}, Me.LogOutOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises LogOutCompleted when the request ends.
        ''' </summary>
        Private Sub OnLogOutOperationCompleted(ByVal arg As Object)
            ' Without a subscriber, the logout outcome, including any error, is not reported.
            If (Not (Me.LogOutCompletedEvent) Is Nothing) Then
                ' Casts the callback argument to the base completion type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the reply and the caller's state to subscribers.
                RaiseEvent LogOutCompleted(Me, New LogOutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveWeixinLogout", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveWeixinLogout(ByVal userName As String, ByVal pass As String, ByVal weiXin As String, ByVal server As String) As String
            ' userName and pass are sent as plain string arguments. This method does not transform
            ' them in any way.
            Dim results() As Object = Me.Invoke("SaveWeixinLogout", New Object() {userName, pass, weiXin, server})
            ' Returns the reply string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SaveWeixinLogoutAsync(ByVal userName As String, ByVal pass As String, ByVal weiXin As String, ByVal server As String)
            ' Forwards the arguments with a Nothing userState.
            Me.SaveWeixinLogoutAsync(userName, pass, weiXin, server, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveWeixinLogoutAsync(ByVal userName As String, ByVal pass As String, ByVal weiXin As String, ByVal server As String, ByVal userState As Object)
            ' Creates the SaveWeixinLogout callback once per instance.
            If (Me.SaveWeixinLogoutOperationCompleted Is Nothing) Then
                ' Binds it to OnSaveWeixinLogoutOperationCompleted.
                Me.SaveWeixinLogoutOperationCompleted = AddressOf Me.OnSaveWeixinLogoutOperationCompleted
            End If
            ' Asynchronous call with the same four arguments, in the same order, as the blocking
            ' version.
            Me.InvokeAsync("SaveWeixinLogout", New Object() {userName, pass, weiXin, server}, Me.SaveWeixinLogoutOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises SaveWeixinLogoutCompleted on completion.
        ''' </summary>
        Private Sub OnSaveWeixinLogoutOperationCompleted(ByVal arg As Object)
            ' Skips the event when nobody is listening.
            If (Not (Me.SaveWeixinLogoutCompletedEvent) Is Nothing) Then
                ' Reads the result data from the completion object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the reply, error, cancellation flag and state.
                RaiseEvent SaveWeixinLogoutCompleted(Me, New SaveWeixinLogoutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveWeixinLogin", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SaveWeixinLogin(ByVal userName As String, ByVal pass As String, ByVal weiXin As String, ByVal server As String, ByVal centersn As Integer) As String
            ' Five arguments, with centersn last, after server. Keep this order when calling or
            ' editing.
            Dim results() As Object = Me.Invoke("SaveWeixinLogin", New Object() {userName, pass, weiXin, server, centersn})
            ' Returns the service's reply string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SaveWeixinLoginAsync(ByVal userName As String, ByVal pass As String, ByVal weiXin As String, ByVal server As String, ByVal centersn As Integer)
            ' Forwards the five arguments with no caller state.
            Me.SaveWeixinLoginAsync(userName, pass, weiXin, server, centersn, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveWeixinLoginAsync(ByVal userName As String, ByVal pass As String, ByVal weiXin As String, ByVal server As String, ByVal centersn As Integer, ByVal userState As Object)
            ' Creates the SaveWeixinLogin callback on first use.
            If (Me.SaveWeixinLoginOperationCompleted Is Nothing) Then
                ' Binds it to OnSaveWeixinLoginOperationCompleted.
                Me.SaveWeixinLoginOperationCompleted = AddressOf Me.OnSaveWeixinLoginOperationCompleted
            End If
            ' Starts the login save without blocking the caller.
            Me.InvokeAsync("SaveWeixinLogin", New Object() {userName, pass, weiXin, server, centersn}, Me.SaveWeixinLoginOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises SaveWeixinLoginCompleted when the call ends.
        ''' </summary>
        Private Sub OnSaveWeixinLoginOperationCompleted(ByVal arg As Object)
            ' Without a subscriber, the result is dropped.
            If (Not (Me.SaveWeixinLoginCompletedEvent) Is Nothing) Then
                ' Casts the callback argument to the base completion type.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Delivers the reply and the caller's state.
                RaiseEvent SaveWeixinLoginCompleted(Me, New SaveWeixinLoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Login", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Login(ByVal userName As String, ByVal pass As String, ByVal weiXin As String, ByVal server As String) As String
            ' Sends the same four arguments as SaveWeixinLogout, in the same order, and blocks
            ' until the reply arrives.
            Dim results() As Object = Me.Invoke("Login", New Object() {userName, pass, weiXin, server})
            ' Returns the service's reply as a string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LoginAsync(ByVal userName As String, ByVal pass As String, ByVal weiXin As String, ByVal server As String)
            ' Forwards the arguments with a Nothing userState.
            Me.LoginAsync(userName, pass, weiXin, server, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LoginAsync(ByVal userName As String, ByVal pass As String, ByVal weiXin As String, ByVal server As String, ByVal userState As Object)
            ' Creates the Login completion callback the first time LoginAsync runs.
            If (Me.LoginOperationCompleted Is Nothing) Then
                ' Binds the callback to OnLoginOperationCompleted.
                Me.LoginOperationCompleted = AddressOf Me.OnLoginOperationCompleted
            End If
            ' Asynchronous login. A non-Nothing userState must not match that of any Login call or
            ' other call still pending on this instance.
            Me.InvokeAsync("Login", New Object() {userName, pass, weiXin, server}, Me.LoginOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
