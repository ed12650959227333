' Calls remote SOAP operations over HTTP as one partial part of a client proxy, with each
' operation reached through three public entry points and one private handler. The blocking
' function hands its arguments to the base class Invoke and returns the single string the server
' sends back. The shorter Async overload forwards to the longer one with a Nothing user state. The
' longer one lazily caches a callback delegate in a per-operation field and passes it to
' InvokeAsync. When the response arrives, the base class calls that private handler, which copies
' the InvokeCompletedEventArgs into an operation-specific args object and raises the matching
' Completed event.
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
        ''' The first string is the SOAPAction header of the request. With Document style, Literal
        ''' use and Wrapped parameters, the body is one element named after the operation whose
        ''' children are the parameters, so the names csn and cdStr are part of the wire contract
        ''' and renaming them here changes what the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateDriverVehicleLinkFromVehicle", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateDriverVehicleLinkFromVehicle(ByVal csn As Integer, ByVal cdStr As String) As String
            ' Invoke blocks until the HTTP response is read. It finds this method's SOAP metadata
            ' by the name string, so that string must equal the function's own name, and it
            ' serializes the array in order, so the array must list the arguments in signature
            ' order; an error response from the server surfaces here as an exception, not as a
            ' return value.
            Dim results() As Object = Me.Invoke("UpdateDriverVehicleLinkFromVehicle", New Object() {csn, cdStr})
            ' The response carries one return value, so element zero holds it; CType gives Nothing
            ' when that element is Nothing, and with Option Strict Off a non-string element is
            ' converted at run time instead of being rejected at compile time.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state, so calls started through this overload cannot be told
        ''' apart by UserState in the Completed handler.
        ''' </summary>
        Public Overloads Sub UpdateDriverVehicleLinkFromVehicleAsync(ByVal csn As Integer, ByVal cdStr As String)
            Me.UpdateDriverVehicleLinkFromVehicleAsync(csn, cdStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes back unchanged as UserState in the Completed event args, so a caller
        ''' that starts several requests at once can pass a distinct object per call to match each
        ''' response to its request.
        ''' </summary>
        Public Overloads Sub UpdateDriverVehicleLinkFromVehicleAsync(ByVal csn As Integer, ByVal cdStr As String, ByVal userState As Object)
            ' The callback delegate is created only on the first asynchronous call and is then
            ' reused from this field, so later calls on this proxy share the same handler
            ' instance.
            If (Me.UpdateDriverVehicleLinkFromVehicleOperationCompleted Is Nothing) Then
                Me.UpdateDriverVehicleLinkFromVehicleOperationCompleted = AddressOf Me.OnUpdateDriverVehicleLinkFromVehicleOperationCompleted
            End If
            ' InvokeAsync returns at once; the base class posts the callback through the
            ' synchronization context that was current when the call started, so on a UI thread
            ' the Completed event is raised back on that thread.
            Me.InvokeAsync("UpdateDriverVehicleLinkFromVehicle", New Object() {csn, cdStr}, Me.UpdateDriverVehicleLinkFromVehicleOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished asynchronous request, whether it succeeded, failed or was
        ''' cancelled.
        ''' </summary>
        Private Sub OnUpdateDriverVehicleLinkFromVehicleOperationCompleted(ByVal arg As Object)
            ' VB keeps event handlers in a hidden field with the Event suffix, which is Nothing
            ' while no handler is attached, so this check skips building the args object and the
            ' response is simply dropped when nobody listens.
            If (Not (Me.UpdateDriverVehicleLinkFromVehicleCompletedEvent) Is Nothing) Then
                ' The base class hands its callback an InvokeCompletedEventArgs boxed as Object,
                ' so the cast recovers it; any other object would raise InvalidCastException here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied across unchanged, so a
                ' handler should look at Error and Cancelled before trusting the result.
                RaiseEvent UpdateDriverVehicleLinkFromVehicleCompleted(Me, New UpdateDriverVehicleLinkFromVehicleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shares the binding and both parameters of UpdateDriverVehicleLinkFromVehicle, so the
        ''' server tells the two operations apart only by this SOAPAction and the wrapper element
        ''' name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateDriverVehicleLinkFromVehicleReginfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateDriverVehicleLinkFromVehicleReginfo(ByVal csn As Integer, ByVal cdStr As String) As String
            ' Only the operation name string differs from the call above; csn and cdStr travel in
            ' the same order.
            Dim results() As Object = Me.Invoke("UpdateDriverVehicleLinkFromVehicleReginfo", New Object() {csn, cdStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub UpdateDriverVehicleLinkFromVehicleReginfoAsync(ByVal csn As Integer, ByVal cdStr As String)
            Me.UpdateDriverVehicleLinkFromVehicleReginfoAsync(csn, cdStr, Nothing)
        End Sub
        
        Public Overloads Sub UpdateDriverVehicleLinkFromVehicleReginfoAsync(ByVal csn As Integer, ByVal cdStr As String, ByVal userState As Object)
            If (Me.UpdateDriverVehicleLinkFromVehicleReginfoOperationCompleted Is Nothing) Then
                Me.UpdateDriverVehicleLinkFromVehicleReginfoOperationCompleted = AddressOf Me.OnUpdateDriverVehicleLinkFromVehicleReginfoOperationCompleted
            End If
            ' Uses its own cached delegate field rather than the one above, so each completion is
            ' routed to this operation's handler even when both operations are in flight at once.
            Me.InvokeAsync("UpdateDriverVehicleLinkFromVehicleReginfo", New Object() {csn, cdStr}, Me.UpdateDriverVehicleLinkFromVehicleReginfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateDriverVehicleLinkFromVehicleReginfoOperationCompleted(ByVal arg As Object)
            ' Handlers of UpdateDriverVehicleLinkFromVehicleCompleted never see these responses,
            ' because this handler raises only its own event.
            If (Not (Me.UpdateDriverVehicleLinkFromVehicleReginfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateDriverVehicleLinkFromVehicleReginfoCompleted(Me, New UpdateDriverVehicleLinkFromVehicleReginfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes only vno, with no csn, so the request wrapper holds a single child element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVehicleInfoByVnoLike", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVehicleInfoByVnoLike(ByVal vno As String) As String
            ' A one-element array; its length must match the parameter count of the signature, or
            ' the base class cannot map it onto the request.
            Dim results() As Object = Me.Invoke("GetVehicleInfoByVnoLike", New Object() {vno})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetVehicleInfoByVnoLikeAsync(ByVal vno As String)
            Me.GetVehicleInfoByVnoLikeAsync(vno, Nothing)
        End Sub
        
        ''' <summary>
        ''' For example, GetVehicleInfoByVnoLikeAsync(v) arrives here as (v, Nothing), sends the
        ''' array {v}, and later raises GetVehicleInfoByVnoLikeCompleted with UserState Nothing.
        ''' </summary>
        Public Overloads Sub GetVehicleInfoByVnoLikeAsync(ByVal vno As String, ByVal userState As Object)
            If (Me.GetVehicleInfoByVnoLikeOperationCompleted Is Nothing) Then
                Me.GetVehicleInfoByVnoLikeOperationCompleted = AddressOf Me.OnGetVehicleInfoByVnoLikeOperationCompleted
            End If
            Me.InvokeAsync("GetVehicleInfoByVnoLike", New Object() {vno}, Me.GetVehicleInfoByVnoLikeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVehicleInfoByVnoLikeOperationCompleted(ByVal arg As Object)
            ' Checking the handler field first avoids allocating
            ' GetVehicleInfoByVnoLikeCompletedEventArgs for a result nobody reads.
            If (Not (Me.GetVehicleInfoByVnoLikeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVehicleInfoByVnoLikeCompleted(Me, New GetVehicleInfoByVnoLikeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter list as GetVehicleRegInfoByVno further down but a different operation
        ''' name, so the server decides how vno is matched; this code passes vno unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVehicleRegInfoByVnoLike", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVehicleRegInfoByVnoLike(ByVal csn As Integer, ByVal vno As String) As String
            ' csn is boxed into the Object array; being an Integer it always has a value, so zero
            ' is sent as zero rather than as an absent element.
            Dim results() As Object = Me.Invoke("GetVehicleRegInfoByVnoLike", New Object() {csn, vno})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetVehicleRegInfoByVnoLikeAsync(ByVal csn As Integer, ByVal vno As String)
            Me.GetVehicleRegInfoByVnoLikeAsync(csn, vno, Nothing)
        End Sub
        
        Public Overloads Sub GetVehicleRegInfoByVnoLikeAsync(ByVal csn As Integer, ByVal vno As String, ByVal userState As Object)
            If (Me.GetVehicleRegInfoByVnoLikeOperationCompleted Is Nothing) Then
                Me.GetVehicleRegInfoByVnoLikeOperationCompleted = AddressOf Me.OnGetVehicleRegInfoByVnoLikeOperationCompleted
            End If
            ' Sends {csn, vno} in signature order and registers the cached callback together with
            ' the caller's state.
            Me.InvokeAsync("GetVehicleRegInfoByVnoLike", New Object() {csn, vno}, Me.GetVehicleRegInfoByVnoLikeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVehicleRegInfoByVnoLikeOperationCompleted(ByVal arg As Object)
            ' No handler attached means the result of this lookup is discarded after the request
            ' has completed.
            If (Not (Me.GetVehicleRegInfoByVnoLikeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVehicleRegInfoByVnoLikeCompleted(Me, New GetVehicleRegInfoByVnoLikeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SOAPAction and operation name carry the ForZenriRen suffix as written; the server
        ''' matches the name exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVehicleRegInfoByVnoLikeForZenriRen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVehicleRegInfoByVnoLikeForZenriRen(ByVal loginPwd As String, ByVal vno As String) As String
            Dim results() As Object = Me.Invoke("GetVehicleRegInfoByVnoLikeForZenriRen", New Object() {loginPwd, vno})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetVehicleRegInfoByVnoLikeForZenriRenAsync(ByVal loginPwd As String, ByVal vno As String)
            Me.GetVehicleRegInfoByVnoLikeForZenriRenAsync(loginPwd, vno, Nothing)
        End Sub
        
        Public Overloads Sub GetVehicleRegInfoByVnoLikeForZenriRenAsync(ByVal loginPwd As String, ByVal vno As String, ByVal userState As Object)
            If (Me.GetVehicleRegInfoByVnoLikeForZenriRenOperationCompleted Is Nothing) Then
                Me.GetVehicleRegInfoByVnoLikeForZenriRenOperationCompleted = AddressOf Me.OnGetVehicleRegInfoByVnoLikeForZenriRenOperationCompleted
            End If
            ' loginPwd and vno are sent as two child elements in that order; swapping them in the
            ' array would put each value under the other's name.
            Me.InvokeAsync("GetVehicleRegInfoByVnoLikeForZenriRen", New Object() {loginPwd, vno}, Me.GetVehicleRegInfoByVnoLikeForZenriRenOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVehicleRegInfoByVnoLikeForZenriRenOperationCompleted(ByVal arg As Object)
            ' Raises GetVehicleRegInfoByVnoLikeForZenriRenCompleted only; the plain
            ' GetVehicleRegInfoByVnoLike handlers are not involved.
            If (Not (Me.GetVehicleRegInfoByVnoLikeForZenriRenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVehicleRegInfoByVnoLikeForZenriRenCompleted(Me, New GetVehicleRegInfoByVnoLikeForZenriRenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVehicleRegInfoByVno", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVehicleRegInfoByVno(ByVal csn As Integer, ByVal vno As String) As String
            ' Blocks until the server answers; the returned string is whatever the server encoded,
            ' and this code does not parse it.
            Dim results() As Object = Me.Invoke("GetVehicleRegInfoByVno", New Object() {csn, vno})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetVehicleRegInfoByVnoAsync(ByVal csn As Integer, ByVal vno As String)
            Me.GetVehicleRegInfoByVnoAsync(csn, vno, Nothing)
        End Sub
        
        Public Overloads Sub GetVehicleRegInfoByVnoAsync(ByVal csn As Integer, ByVal vno As String, ByVal userState As Object)
            ' The field starts as Nothing, so the first call on a new proxy instance creates the
            ' delegate and later calls reuse it.
            If (Me.GetVehicleRegInfoByVnoOperationCompleted Is Nothing) Then
                Me.GetVehicleRegInfoByVnoOperationCompleted = AddressOf Me.OnGetVehicleRegInfoByVnoOperationCompleted
            End If
            Me.InvokeAsync("GetVehicleRegInfoByVno", New Object() {csn, vno}, Me.GetVehicleRegInfoByVnoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVehicleRegInfoByVnoOperationCompleted(ByVal arg As Object)
            ' Same pattern as the other handlers: no event args are built unless a handler is
            ' attached.
            If (Not (Me.GetVehicleRegInfoByVnoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVehicleRegInfoByVnoCompleted(Me, New GetVehicleRegInfoByVnoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVehicleRegInfoListByCentersn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVehicleRegInfoListByCentersn(ByVal csn As Integer) As String
            Dim results() As Object = Me.Invoke("GetVehicleRegInfoListByCentersn", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetVehicleRegInfoListByCentersnAsync(ByVal csn As Integer)
            Me.GetVehicleRegInfoListByCentersnAsync(csn, Nothing)
        End Sub
        
        Public Overloads Sub GetVehicleRegInfoListByCentersnAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.GetVehicleRegInfoListByCentersnOperationCompleted Is Nothing) Then
                Me.GetVehicleRegInfoListByCentersnOperationCompleted = AddressOf Me.OnGetVehicleRegInfoListByCentersnOperationCompleted
            End If
            ' Starts the list request without blocking; the caller learns the outcome only through
            ' GetVehicleRegInfoListByCentersnCompleted.
            Me.InvokeAsync("GetVehicleRegInfoListByCentersn", New Object() {csn}, Me.GetVehicleRegInfoListByCentersnOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVehicleRegInfoListByCentersnOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVehicleRegInfoListByCentersnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetVehicleRegInfoListByCentersnCompleted(Me, New GetVehicleRegInfoListByCentersnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllVehicleRegInfoNoZipPublic", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllVehicleRegInfoNoZipPublic(ByVal csn As Integer) As String
            Dim results() As Object = Me.Invoke("GetAllVehicleRegInfoNoZipPublic", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetAllVehicleRegInfoNoZipPublicAsync(ByVal csn As Integer)
            Me.GetAllVehicleRegInfoNoZipPublicAsync(csn, Nothing)
        End Sub
        
        Public Overloads Sub GetAllVehicleRegInfoNoZipPublicAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.GetAllVehicleRegInfoNoZipPublicOperationCompleted Is Nothing) Then
                Me.GetAllVehicleRegInfoNoZipPublicOperationCompleted = AddressOf Me.OnGetAllVehicleRegInfoNoZipPublicOperationCompleted
            End If
            ' The userState given by the caller travels with the request and is returned untouched
            ' in the Completed args.
            Me.InvokeAsync("GetAllVehicleRegInfoNoZipPublic", New Object() {csn}, Me.GetAllVehicleRegInfoNoZipPublicOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllVehicleRegInfoNoZipPublicOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAllVehicleRegInfoNoZipPublicCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results from the base class are passed into
                ' GetAllVehicleRegInfoNoZipPublicCompletedEventArgs, where the returned string is
                ' read.
                RaiseEvent GetAllVehicleRegInfoNoZipPublicCompleted(Me, New GetAllVehicleRegInfoNoZipPublicCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VehicleRegInfoInsert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VehicleRegInfoInsert(ByVal csn As Integer, ByVal viStr As String) As String
            Dim results() As Object = Me.Invoke("VehicleRegInfoInsert", New Object() {csn, viStr})
            ' The insert result arrives as a string, so success or failure is signalled by its
            ' content or by an exception from Invoke.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VehicleRegInfoInsertAsync(ByVal csn As Integer, ByVal viStr As String)
            Me.VehicleRegInfoInsertAsync(csn, viStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' For example, VehicleRegInfoInsertAsync(5, s) reaches here as (5, s, Nothing), sends {5,
        ''' s}, and the handler later raises VehicleRegInfoInsertCompleted with UserState Nothing.
        ''' </summary>
        Public Overloads Sub VehicleRegInfoInsertAsync(ByVal csn As Integer, ByVal viStr As String, ByVal userState As Object)
            If (Me.VehicleRegInfoInsertOperationCompleted Is Nothing) Then
                Me.VehicleRegInfoInsertOperationCompleted = AddressOf Me.OnVehicleRegInfoInsertOperationCompleted
            End If
            Me.InvokeAsync("VehicleRegInfoInsert", New Object() {csn, viStr}, Me.VehicleRegInfoInsertOperationCompleted, userState)
        End Sub
        
        Private Sub OnVehicleRegInfoInsertOperationCompleted(ByVal arg As Object)
            If (Not (Me.VehicleRegInfoInsertCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VehicleRegInfoInsertCompleted(Me, New VehicleRegInfoInsertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VehicleRegInfoUpdate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VehicleRegInfoUpdate(ByVal csn As Integer, ByVal viStr As String) As String
            Dim results() As Object = Me.Invoke("VehicleRegInfoUpdate", New Object() {csn, viStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VehicleRegInfoUpdateAsync(ByVal csn As Integer, ByVal viStr As String)
            Me.VehicleRegInfoUpdateAsync(csn, viStr, Nothing)
        End Sub
        
        Public Overloads Sub VehicleRegInfoUpdateAsync(ByVal csn As Integer, ByVal viStr As String, ByVal userState As Object)
            If (Me.VehicleRegInfoUpdateOperationCompleted Is Nothing) Then
                Me.VehicleRegInfoUpdateOperationCompleted = AddressOf Me.OnVehicleRegInfoUpdateOperationCompleted
            End If
            ' Each asynchronous operation keeps its own callback field, so Insert, Update and
            ' Delete completions never cross over to another operation's event.
            Me.InvokeAsync("VehicleRegInfoUpdate", New Object() {csn, viStr}, Me.VehicleRegInfoUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnVehicleRegInfoUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.VehicleRegInfoUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VehicleRegInfoUpdateCompleted(Me, New VehicleRegInfoUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VehicleRegInfoDelete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VehicleRegInfoDelete(ByVal csn As Integer, ByVal viStr As String) As String
            Dim results() As Object = Me.Invoke("VehicleRegInfoDelete", New Object() {csn, viStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub VehicleRegInfoDeleteAsync(ByVal csn As Integer, ByVal viStr As String)
            Me.VehicleRegInfoDeleteAsync(csn, viStr, Nothing)
        End Sub
        
        Public Overloads Sub VehicleRegInfoDeleteAsync(ByVal csn As Integer, ByVal viStr As String, ByVal userState As Object)
            If (Me.VehicleRegInfoDeleteOperationCompleted Is Nothing) Then
                Me.VehicleRegInfoDeleteOperationCompleted = AddressOf Me.OnVehicleRegInfoDeleteOperationCompleted
            End If
            ' Returns before the delete completes; the caller must wait for
            ' VehicleRegInfoDeleteCompleted to learn the outcome.
            Me.InvokeAsync("VehicleRegInfoDelete", New Object() {csn, viStr}, Me.VehicleRegInfoDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnVehicleRegInfoDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.VehicleRegInfoDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VehicleRegInfoDeleteCompleted(Me, New VehicleRegInfoDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAccAlertSetByTerminalid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAccAlertSetByTerminalid(ByVal csn As Integer, ByVal terminalid As String) As String
            Dim results() As Object = Me.Invoke("GetAccAlertSetByTerminalid", New Object() {csn, terminalid})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetAccAlertSetByTerminalidAsync(ByVal csn As Integer, ByVal terminalid As String)
            Me.GetAccAlertSetByTerminalidAsync(csn, terminalid, Nothing)
        End Sub
        
        Public Overloads Sub GetAccAlertSetByTerminalidAsync(ByVal csn As Integer, ByVal terminalid As String, ByVal userState As Object)
            If (Me.GetAccAlertSetByTerminalidOperationCompleted Is Nothing) Then
                Me.GetAccAlertSetByTerminalidOperationCompleted = AddressOf Me.OnGetAccAlertSetByTerminalidOperationCompleted
            End If
            ' Sends {csn, terminalid} with the cached callback; the response comes back as
            ' GetAccAlertSetByTerminalidCompleted.
            Me.InvokeAsync("GetAccAlertSetByTerminalid", New Object() {csn, terminalid}, Me.GetAccAlertSetByTerminalidOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAccAlertSetByTerminalidOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAccAlertSetByTerminalidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAccAlertSetByTerminalidCompleted(Me, New GetAccAlertSetByTerminalidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddFiveDataWithDetail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddFiveDataWithDetail(ByVal csn As Integer, ByVal fdStr As String, ByVal fdeListStr As String) As String
            Dim results() As Object = Me.Invoke("AddFiveDataWithDetail", New Object() {csn, fdStr, fdeListStr})
            ' All three values must stay in signature order in this array, because the base class
            ' maps array positions onto parameters.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AddFiveDataWithDetailAsync(ByVal csn As Integer, ByVal fdStr As String, ByVal fdeListStr As String)
            ' Adds Nothing as a fourth argument so the call reaches the overload that takes
            ' userState.
            Me.AddFiveDataWithDetailAsync(csn, fdStr, fdeListStr, Nothing)
        End Sub
        
        Public Overloads Sub AddFiveDataWithDetailAsync(ByVal csn As Integer, ByVal fdStr As String, ByVal fdeListStr As String, ByVal userState As Object)
            If (Me.AddFiveDataWithDetailOperationCompleted Is Nothing) Then
                Me.AddFiveDataWithDetailOperationCompleted = AddressOf Me.OnAddFiveDataWithDetailOperationCompleted
            End If
            ' The array holds three values plus the cached callback and state; the handler below
            ' turns the reply into AddFiveDataWithDetailCompleted.
            Me.InvokeAsync("AddFiveDataWithDetail", New Object() {csn, fdStr, fdeListStr}, Me.AddFiveDataWithDetailOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddFiveDataWithDetailOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddFiveDataWithDetailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The last handler follows the same copy-through rule: Results, Error, Cancelled
                ' and UserState pass unchanged into the event args.
                RaiseEvent AddFiveDataWithDetailCompleted(Me, New AddFiveDataWithDetailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
