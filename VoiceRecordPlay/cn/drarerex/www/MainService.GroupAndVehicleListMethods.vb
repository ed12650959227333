' Client-side calls to a SOAP web service for sign-in, user lookup, group and vehicle lists,
' terminal lists and data queries, each offered as a blocking function plus a pair of event-based
' asynchronous overloads. A blocking call packs its arguments into an object array in parameter
' order, passes that array to the base class Invoke under the operation's name, and casts the
' first returned element to String. An Async overload instead calls InvokeAsync with a
' per-operation callback delegate field that is created on first use and reused afterwards. That
' callback turns the base class's InvokeCompletedEventArgs into a typed completed event, raised
' only when a handler is attached. Each Async call serializes its arguments with the metadata of
' the blocking method of the same name, so that method and its attribute must stay in place for
' the matching Async pair to work.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www
    
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for the Login asynchronous call. arg arrives typed as Object because
        ''' the callback delegate takes Object; for calls started through InvokeAsync it holds an
        ''' InvokeCompletedEventArgs.
        ''' </summary>
        Private Sub OnLoginOperationCompleted(ByVal arg As Object)
            ' LoginCompletedEvent is the hidden backing field Visual Basic creates for the
            ' LoginCompleted event. It is Nothing while no handler is subscribed, and in that case
            ' the result is dropped without building any event args.
            If (Not (Me.LoginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied into the typed args. When the
                ' call failed or was cancelled, Error or Cancelled carries that outcome, so
                ' handlers should check them before reading the result.
                RaiseEvent LoginCompleted(Me, New LoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SOAP action and the Literal, Wrapped binding fix the wire format. The request body
        ''' is one element named after the operation, in the request namespace, with one child per
        ''' parameter named exactly as the parameter, so renaming weiXin changes the XML the service
        ''' receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUserinfoByWeixin", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserinfoByWeixin(ByVal weiXin As String) As String
            ' Invoke sends the request and blocks until the response is parsed. The operation name
            ' must equal this method's name, because the base class looks up the method's
            ' serialization metadata by that name. A SOAP fault surfaces here as an exception, not
            ' as a return value.
            Dim results() As Object = Me.Invoke("GetUserinfoByWeixin", New Object() {weiXin})
            ' The service's return value is element 0 of the results array. A Nothing there passes
            ' through CType as a Nothing String.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState. Handlers then see Nothing in
        ''' UserState, so several calls made this way cannot be told apart in the completed event.
        ''' </summary>
        Public Overloads Sub GetUserinfoByWeixinAsync(ByVal weiXin As String)
            Me.GetUserinfoByWeixinAsync(weiXin, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState object travels with the call and comes back unchanged in the completed
        ''' event's UserState, which lets a handler match a result to the request that produced it.
        ''' </summary>
        Public Overloads Sub GetUserinfoByWeixinAsync(ByVal weiXin As String, ByVal userState As Object)
            ' The callback delegate is built once per proxy instance and cached in this field, so
            ' later calls reuse it instead of allocating a new delegate each time.
            If (Me.GetUserinfoByWeixinOperationCompleted Is Nothing) Then
                Me.GetUserinfoByWeixinOperationCompleted = AddressOf Me.OnGetUserinfoByWeixinOperationCompleted
            End If
            ' InvokeAsync returns at once. The argument array is serialized with
            ' GetUserinfoByWeixin's metadata, so it must keep that method's parameter order.
            ' Completion goes to OnGetUserinfoByWeixinOperationCompleted through the
            ' synchronization context that was current when the call started.
            Me.InvokeAsync("GetUserinfoByWeixin", New Object() {weiXin}, Me.GetUserinfoByWeixinOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Same completion pattern as the Login callback, but it builds the event args type
        ''' specific to this operation.
        ''' </summary>
        Private Sub OnGetUserinfoByWeixinOperationCompleted(ByVal arg As Object)
            ' With no subscriber on GetUserinfoByWeixinCompleted the response is discarded.
            ' Subscribing after the call has completed will not replay it.
            If (Not (Me.GetUserinfoByWeixinCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUserinfoByWeixinCompleted(Me, New GetUserinfoByWeixinCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same Literal, Wrapped layout: userName, pass and isTidLogIn become child elements in
        ''' that order. Element names follow each parameter's exact spelling, for example isTidLogIn
        ''' here and isTidLogin in other operations, so neither spelling can be changed without
        ''' changing the XML sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DengLu", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DengLu(ByVal userName As String, ByVal pass As String, ByVal isTidLogIn As Boolean) As String
            ' The Boolean is boxed into the object array and serialized as an XML schema boolean,
            ' and the two strings are written as text elements.
            Dim results() As Object = Me.Invoke("DengLu", New Object() {userName, pass, isTidLogIn})
            ' The result is whatever string the service returns. Nothing on the client parses or
            ' checks it before handing it back.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards to the four-argument overload with Nothing as userState.
        ''' </summary>
        Public Overloads Sub DengLuAsync(ByVal userName As String, ByVal pass As String, ByVal isTidLogIn As Boolean)
            Me.DengLuAsync(userName, pass, isTidLogIn, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the DengLu call without blocking. The result arrives only through the
        ''' DengLuCompleted event.
        ''' </summary>
        Public Overloads Sub DengLuAsync(ByVal userName As String, ByVal pass As String, ByVal isTidLogIn As Boolean, ByVal userState As Object)
            ' Lazily creates the shared DengLu callback delegate on the first asynchronous call
            ' from this instance.
            If (Me.DengLuOperationCompleted Is Nothing) Then
                Me.DengLuOperationCompleted = AddressOf Me.OnDengLuOperationCompleted
            End If
            ' The values must stay in the order userName, pass, isTidLogIn, matching DengLu's
            ' parameters. A swapped pair of strings would compile and would send each value under
            ' the other's element name.
            Me.InvokeAsync("DengLu", New Object() {userName, pass, isTidLogIn}, Me.DengLuOperationCompleted, userState)
        End Sub
        
        Private Sub OnDengLuOperationCompleted(ByVal arg As Object)
            ' Skips building DengLuCompletedEventArgs when nothing listens to DengLuCompleted.
            If (Not (Me.DengLuCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args carry the raw results array. The string result is inside Results, at
                ' index 0 as in the blocking call.
                RaiseEvent DengLuCompleted(Me, New DengLuCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' centerSn and isTidLogin are this operation's element names. centerSn is an Integer and
        ''' is written as an XML int, so only Int32 values can be passed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetGroupInfoListByCentersn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGroupInfoListByCentersn(ByVal centerSn As Integer, ByVal isTidLogin As Boolean) As String
            ' The array order centerSn, isTidLogin mirrors the parameter list, and each position
            ' is paired with the parameter at the same index.
            Dim results() As Object = Me.Invoke("GetGroupInfoListByCentersn", New Object() {centerSn, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState, leaving the completed event's UserState empty.
        ''' </summary>
        Public Overloads Sub GetGroupInfoListByCentersnAsync(ByVal centerSn As Integer, ByVal isTidLogin As Boolean)
            Me.GetGroupInfoListByCentersnAsync(centerSn, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same state-carrying pattern as the other Async overloads. The callback field is shared
        ''' by every GetGroupInfoListByCentersn call on this proxy.
        ''' </summary>
        Public Overloads Sub GetGroupInfoListByCentersnAsync(ByVal centerSn As Integer, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.GetGroupInfoListByCentersnOperationCompleted Is Nothing) Then
                Me.GetGroupInfoListByCentersnOperationCompleted = AddressOf Me.OnGetGroupInfoListByCentersnOperationCompleted
            End If
            ' Serialized with GetGroupInfoListByCentersn's metadata, so that blocking method must
            ' remain even if only the asynchronous form is used.
            Me.InvokeAsync("GetGroupInfoListByCentersn", New Object() {centerSn, isTidLogin}, Me.GetGroupInfoListByCentersnOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGroupInfoListByCentersnOperationCompleted(ByVal arg As Object)
            ' A handler attached after this check runs does not receive the current result.
            If (Not (Me.GetGroupInfoListByCentersnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGroupInfoListByCentersnCompleted(Me, New GetGroupInfoListByCentersnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same two arguments as GetGroupInfoListByCentersn and also returns a single
        ''' string. Any difference between the two lies in the operation name, the SOAP action and
        ''' what the service puts in that string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetGroupInfoListTreeByCentersn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGroupInfoListTreeByCentersn(ByVal centerSn As Integer, ByVal isTidLogin As Boolean) As String
            ' Operation name, array order and parameter order must agree, as in every blocking
            ' call here.
            Dim results() As Object = Me.Invoke("GetGroupInfoListTreeByCentersn", New Object() {centerSn, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetGroupInfoListTreeByCentersnAsync(ByVal centerSn As Integer, ByVal isTidLogin As Boolean)
            Me.GetGroupInfoListTreeByCentersnAsync(centerSn, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of the tree query. The result is delivered by
        ''' GetGroupInfoListTreeByCentersnCompleted, not returned.
        ''' </summary>
        Public Overloads Sub GetGroupInfoListTreeByCentersnAsync(ByVal centerSn As Integer, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.GetGroupInfoListTreeByCentersnOperationCompleted Is Nothing) Then
                Me.GetGroupInfoListTreeByCentersnOperationCompleted = AddressOf Me.OnGetGroupInfoListTreeByCentersnOperationCompleted
            End If
            ' Same argument array as the blocking call, plus the cached callback and the caller's
            ' state.
            Me.InvokeAsync("GetGroupInfoListTreeByCentersn", New Object() {centerSn, isTidLogin}, Me.GetGroupInfoListTreeByCentersnOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGroupInfoListTreeByCentersnOperationCompleted(ByVal arg As Object)
            ' No subscriber means the response is silently dropped.
            If (Not (Me.GetGroupInfoListTreeByCentersnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGroupInfoListTreeByCentersnCompleted(Me, New GetGroupInfoListTreeByCentersnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The first parameter here is spelled centersn in lowercase, so with the Wrapped style its
        ''' element is centersn, unlike the centerSn of the group-list operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVehicleListByGroupIDCentersn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVehicleListByGroupIDCentersn(ByVal centersn As Integer, ByVal groupId As Integer, ByVal isTidLogin As Boolean) As String
            ' The order centersn, groupId, isTidLogin mirrors the parameters. Swapping the two
            ' Integers would still compile but would send each value under the other's element
            ' name.
            Dim results() As Object = Me.Invoke("GetVehicleListByGroupIDCentersn", New Object() {centersn, groupId, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetVehicleListByGroupIDCentersnAsync(ByVal centersn As Integer, ByVal groupId As Integer, ByVal isTidLogin As Boolean)
            Me.GetVehicleListByGroupIDCentersnAsync(centersn, groupId, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Captures userState for the completed event and starts the vehicle-by-group call without
        ''' blocking.
        ''' </summary>
        Public Overloads Sub GetVehicleListByGroupIDCentersnAsync(ByVal centersn As Integer, ByVal groupId As Integer, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.GetVehicleListByGroupIDCentersnOperationCompleted Is Nothing) Then
                Me.GetVehicleListByGroupIDCentersnOperationCompleted = AddressOf Me.OnGetVehicleListByGroupIDCentersnOperationCompleted
            End If
            ' All three values go into the array in the blocking method's parameter order.
            Me.InvokeAsync("GetVehicleListByGroupIDCentersn", New Object() {centersn, groupId, isTidLogin}, Me.GetVehicleListByGroupIDCentersnOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVehicleListByGroupIDCentersnOperationCompleted(ByVal arg As Object)
            ' The event is raised only when GetVehicleListByGroupIDCentersnCompleted has a
            ' handler.
            If (Not (Me.GetVehicleListByGroupIDCentersnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVehicleListByGroupIDCentersnCompleted(Me, New GetVehicleListByGroupIDCentersnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Here isTidLogin comes before serviceType, unlike the vehicle-by-group call, where both
        ''' Integers come first. The array below repeats this operation's own order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVehicleListByCentersn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVehicleListByCentersn(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal serviceType As Integer) As String
            ' centersn, isTidLogin and serviceType are positional. Putting serviceType second
            ' would compile and would send a number where the service expects the boolean element.
            Dim results() As Object = Me.Invoke("GetVehicleListByCentersn", New Object() {centersn, isTidLogin, serviceType})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetVehicleListByCentersnAsync(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal serviceType As Integer)
            Me.GetVehicleListByCentersnAsync(centersn, isTidLogin, serviceType, Nothing)
        End Sub
        
        ''' <summary>
        ''' The state object identifies this request in the GetVehicleListByCentersnCompleted event.
        ''' </summary>
        Public Overloads Sub GetVehicleListByCentersnAsync(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal serviceType As Integer, ByVal userState As Object)
            If (Me.GetVehicleListByCentersnOperationCompleted Is Nothing) Then
                Me.GetVehicleListByCentersnOperationCompleted = AddressOf Me.OnGetVehicleListByCentersnOperationCompleted
            End If
            ' Reuses the cached callback and the blocking method's metadata for serialization.
            Me.InvokeAsync("GetVehicleListByCentersn", New Object() {centersn, isTidLogin, serviceType}, Me.GetVehicleListByCentersnOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVehicleListByCentersnOperationCompleted(ByVal arg As Object)
            ' Same guard as the other callbacks: without a handler nothing is raised.
            If (Not (Me.GetVehicleListByCentersnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVehicleListByCentersnCompleted(Me, New GetVehicleListByCentersnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' centersn is written as an XML int and tid as a string element, in that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVehicleInfoByTid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVehicleInfoByTid(ByVal centersn As Integer, ByVal tid As String) As String
            ' The two-element array must keep the centersn, tid order of the parameters.
            Dim results() As Object = Me.Invoke("GetVehicleInfoByTid", New Object() {centersn, tid})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetVehicleInfoByTidAsync(ByVal centersn As Integer, ByVal tid As String)
            Me.GetVehicleInfoByTidAsync(centersn, tid, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous lookup by tid. Its result reaches callers only through
        ''' GetVehicleInfoByTidCompleted.
        ''' </summary>
        Public Overloads Sub GetVehicleInfoByTidAsync(ByVal centersn As Integer, ByVal tid As String, ByVal userState As Object)
            If (Me.GetVehicleInfoByTidOperationCompleted Is Nothing) Then
                Me.GetVehicleInfoByTidOperationCompleted = AddressOf Me.OnGetVehicleInfoByTidOperationCompleted
            End If
            ' The argument array mirrors the blocking call's array exactly.
            Me.InvokeAsync("GetVehicleInfoByTid", New Object() {centersn, tid}, Me.GetVehicleInfoByTidOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVehicleInfoByTidOperationCompleted(ByVal arg As Object)
            ' Response is discarded when no handler is attached.
            If (Not (Me.GetVehicleInfoByTidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVehicleInfoByTidCompleted(Me, New GetVehicleInfoByTidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' userName and pass are sent as two string elements in this order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVehicleInfoListByUsernameNoZip", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVehicleInfoListByUsernameNoZip(ByVal userName As String, ByVal pass As String) As String
            ' Swapping userName and pass in the array would compile and would send each credential
            ' under the other's element name.
            Dim results() As Object = Me.Invoke("GetVehicleInfoListByUsernameNoZip", New Object() {userName, pass})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetVehicleInfoListByUsernameNoZipAsync(ByVal userName As String, ByVal pass As String)
            Me.GetVehicleInfoListByUsernameNoZipAsync(userName, pass, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazily cached callback pattern. The field is shared by all calls of this operation
        ''' on the instance.
        ''' </summary>
        Public Overloads Sub GetVehicleInfoListByUsernameNoZipAsync(ByVal userName As String, ByVal pass As String, ByVal userState As Object)
            If (Me.GetVehicleInfoListByUsernameNoZipOperationCompleted Is Nothing) Then
                Me.GetVehicleInfoListByUsernameNoZipOperationCompleted = AddressOf Me.OnGetVehicleInfoListByUsernameNoZipOperationCompleted
            End If
            ' Serialized through GetVehicleInfoListByUsernameNoZip's metadata, with the same
            ' two-value array.
            Me.InvokeAsync("GetVehicleInfoListByUsernameNoZip", New Object() {userName, pass}, Me.GetVehicleInfoListByUsernameNoZipOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVehicleInfoListByUsernameNoZipOperationCompleted(ByVal arg As Object)
            ' Skips event creation when GetVehicleInfoListByUsernameNoZipCompleted has no
            ' subscriber.
            If (Not (Me.GetVehicleInfoListByUsernameNoZipCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVehicleInfoListByUsernameNoZipCompleted(Me, New GetVehicleInfoListByUsernameNoZipCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' csn is the only argument and is serialized as an int under the element name csn.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTerminalListNotBindForZenriRen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTerminalListNotBindForZenriRen(ByVal csn As Integer) As String
            ' Single-element array. Its one value maps to the csn parameter.
            Dim results() As Object = Me.Invoke("GetTerminalListNotBindForZenriRen", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetTerminalListNotBindForZenriRenAsync(ByVal csn As Integer)
            Me.GetTerminalListNotBindForZenriRenAsync(csn, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState is returned unchanged in the completed event.
        ''' </summary>
        Public Overloads Sub GetTerminalListNotBindForZenriRenAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.GetTerminalListNotBindForZenriRenOperationCompleted Is Nothing) Then
                Me.GetTerminalListNotBindForZenriRenOperationCompleted = AddressOf Me.OnGetTerminalListNotBindForZenriRenOperationCompleted
            End If
            ' Uses the blocking method's metadata and the cached completion delegate.
            Me.InvokeAsync("GetTerminalListNotBindForZenriRen", New Object() {csn}, Me.GetTerminalListNotBindForZenriRenOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTerminalListNotBindForZenriRenOperationCompleted(ByVal arg As Object)
            ' No handler means no event and no event args.
            If (Not (Me.GetTerminalListNotBindForZenriRenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTerminalListNotBindForZenriRenCompleted(Me, New GetTerminalListNotBindForZenriRenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same single-argument shape as GetTerminalListNotBindForZenriRen, but sent under a
        ''' different operation name and SOAP action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVehicleListNotBindForZenriRen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVehicleListNotBindForZenriRen(ByVal csn As Integer) As String
            ' The operation name here must match this method, not the terminal variant, or the
            ' wrong metadata and action would be used.
            Dim results() As Object = Me.Invoke("GetVehicleListNotBindForZenriRen", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetVehicleListNotBindForZenriRenAsync(ByVal csn As Integer)
            Me.GetVehicleListNotBindForZenriRenAsync(csn, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form. The result arrives through GetVehicleListNotBindForZenriRenCompleted.
        ''' </summary>
        Public Overloads Sub GetVehicleListNotBindForZenriRenAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.GetVehicleListNotBindForZenriRenOperationCompleted Is Nothing) Then
                Me.GetVehicleListNotBindForZenriRenOperationCompleted = AddressOf Me.OnGetVehicleListNotBindForZenriRenOperationCompleted
            End If
            ' The csn value is sent exactly as in the blocking call.
            Me.InvokeAsync("GetVehicleListNotBindForZenriRen", New Object() {csn}, Me.GetVehicleListNotBindForZenriRenOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVehicleListNotBindForZenriRenOperationCompleted(ByVal arg As Object)
            ' The event fires only when a handler is attached.
            If (Not (Me.GetVehicleListNotBindForZenriRenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVehicleListNotBindForZenriRenCompleted(Me, New GetVehicleListNotBindForZenriRenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same argument list as GetVehicleInfoListByUsernameNoZip. The two differ only in
        ''' operation name, SOAP action and whatever the service returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVehicleListByUsername", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVehicleListByUsername(ByVal userName As String, ByVal pass As String) As String
            ' The userName, pass order must match the parameters, as in the other credential-based
            ' calls.
            Dim results() As Object = Me.Invoke("GetVehicleListByUsername", New Object() {userName, pass})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetVehicleListByUsernameAsync(ByVal userName As String, ByVal pass As String)
            Me.GetVehicleListByUsernameAsync(userName, pass, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the completion delegate on first use, then starts the call.
        ''' </summary>
        Public Overloads Sub GetVehicleListByUsernameAsync(ByVal userName As String, ByVal pass As String, ByVal userState As Object)
            If (Me.GetVehicleListByUsernameOperationCompleted Is Nothing) Then
                Me.GetVehicleListByUsernameOperationCompleted = AddressOf Me.OnGetVehicleListByUsernameOperationCompleted
            End If
            ' Argument array identical to the blocking call's.
            Me.InvokeAsync("GetVehicleListByUsername", New Object() {userName, pass}, Me.GetVehicleListByUsernameOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVehicleListByUsernameOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the returned string is dropped.
            If (Not (Me.GetVehicleListByUsernameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVehicleListByUsernameCompleted(Me, New GetVehicleListByUsernameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Seven parameters map to seven child elements in declaration order. statTime and endTime
        ''' are ULong and are written as XML unsignedLong, so negative values cannot be expressed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPlanetDataByTerminalidNoZip", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPlanetDataByTerminalidNoZip(ByVal terminalid As String, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean) As String
            ' All seven values must be listed in parameter order. The four Booleans sit next to
            ' each other, so a misplaced flag would compile and would silently send one option
            ' under another's element name.
            Dim results() As Object = Me.Invoke("GetPlanetDataByTerminalidNoZip", New Object() {terminalid, statTime, endTime, downloadZero, isReal, isTidLogin, isContainsInvalid})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards all seven arguments plus Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetPlanetDataByTerminalidNoZipAsync(ByVal terminalid As String, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean)
            Me.GetPlanetDataByTerminalidNoZipAsync(terminalid, statTime, endTime, downloadZero, isReal, isTidLogin, isContainsInvalid, Nothing)
        End Sub
        
        ''' <summary>
        ''' The eighth argument, userState, is not sent to the service. It only comes back in the
        ''' completed event.
        ''' </summary>
        Public Overloads Sub GetPlanetDataByTerminalidNoZipAsync(ByVal terminalid As String, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean, ByVal userState As Object)
            If (Me.GetPlanetDataByTerminalidNoZipOperationCompleted Is Nothing) Then
                Me.GetPlanetDataByTerminalidNoZipOperationCompleted = AddressOf Me.OnGetPlanetDataByTerminalidNoZipOperationCompleted
            End If
            ' Serialized with GetPlanetDataByTerminalidNoZip's metadata, so the array order must
            ' match that method's seven parameters.
            Me.InvokeAsync("GetPlanetDataByTerminalidNoZip", New Object() {terminalid, statTime, endTime, downloadZero, isReal, isTidLogin, isContainsInvalid}, Me.GetPlanetDataByTerminalidNoZipOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPlanetDataByTerminalidNoZipOperationCompleted(ByVal arg As Object)
            ' The event is raised only when GetPlanetDataByTerminalidNoZipCompleted has a handler.
            If (Not (Me.GetPlanetDataByTerminalidNoZipCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPlanetDataByTerminalidNoZipCompleted(Me, New GetPlanetDataByTerminalidNoZipCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same seven parameters, types and order as the NoZip variant, but a distinct operation
        ''' name and SOAP action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPlanetDataByTerminalid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPlanetDataByTerminalid(ByVal terminalid As String, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean) As String
            ' The operation name must be GetPlanetDataByTerminalid so that this method's own
            ' attribute and metadata are used instead of those of the NoZip variant.
            Dim results() As Object = Me.Invoke("GetPlanetDataByTerminalid", New Object() {terminalid, statTime, endTime, downloadZero, isReal, isTidLogin, isContainsInvalid})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards the seven arguments to the overload of the same name that also takes a state
        ''' object, passing Nothing as that state.
        ''' </summary>
        Public Overloads Sub GetPlanetDataByTerminalidAsync(ByVal terminalid As String, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean)
            Me.GetPlanetDataByTerminalidAsync(terminalid, statTime, endTime, downloadZero, isReal, isTidLogin, isContainsInvalid, Nothing)
        End Sub
        
    End Class
    
End Namespace
