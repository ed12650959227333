' Client-side calls to SOAP web operations that handle OilOm samples, an update log, map point,
' line and region additions (add, update and delete), an update file and an online vehicle report;
' every one of them returns the server's reply as a String. Most operations come as a set of
' members: a blocking Function that passes its arguments to the inherited Invoke and reads element
' 0 of the reply, two Async overloads that give the same argument array to InvokeAsync, and a
' private callback that turns the completion into a typed event. The first Async call of an
' operation stores its callback delegate in a per-operation field, and later calls reuse that
' delegate. Asynchronous results reach callers only through the matching Completed event, so a
' handler must be attached before the call finishes or the outcome is lost.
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
        ''' Completion callback for the asynchronous DeleteOilOmSample call. InvokeAsync posts it
        ''' through the SynchronizationContext captured when the call started, so in a UI
        ''' application the event is raised on the thread that made the call.
        ''' </summary>
        Private Sub OnDeleteOilOmSampleOperationCompleted(ByVal arg As Object)
            ' DeleteOilOmSampleCompletedEvent is the backing field that VB generates for the
            ' DeleteOilOmSampleCompleted event. While nobody has subscribed it is Nothing, and the
            ' reply, including any error, is dropped without notice.
            If (Not (Me.DeleteOilOmSampleCompletedEvent) Is Nothing) Then
                ' The callback receives a plain Object. The cast holds because InvokeAsync
                ' completes its callbacks with InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed on unchanged, so a failed or
                ' cancelled call still raises the event. Subscribers should check Error and
                ' Cancelled first, and can use UserState to match the event to the call that
                ' started it.
                RaiseEvent DeleteOilOmSampleCompleted(Me, New DeleteOilOmSampleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Document/literal wrapped binding: the request body is one element named after the
        ''' operation, with csn and ooStr as child elements. The SOAPAction header carries the
        ''' action given as the first argument of this attribute.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/InsertOilOmSample", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InsertOilOmSample(ByVal csn As Integer, ByVal ooStr As String) As String
            ' Invoke finds this client method by the name string and serialises the array by
            ' position. The string must therefore equal the Function name, and the array must
            ' follow the parameter list, csn first and then ooStr. The call blocks until the reply
            ' arrives; a SOAP fault comes back as a SoapException and a transport failure as a
            ' WebException.
            Dim results() As Object = Me.Invoke("InsertOilOmSample", New Object() {csn, ooStr})
            ' The returned array holds the return value at index 0, followed by any out
            ' parameters. There are none here, so only element 0 is read; a nil reply converts to
            ' Nothing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the call with Nothing as the user state, so the completed event reports Nothing
        ''' in UserState and gives no token to tell concurrent InsertOilOmSample calls apart.
        ''' </summary>
        Public Overloads Sub InsertOilOmSampleAsync(ByVal csn As Integer, ByVal ooStr As String)
            Me.InsertOilOmSampleAsync(csn, ooStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once while the request runs in the background; the outcome arrives through
        ''' InsertOilOmSampleCompleted. userState comes back in the event args and is the token
        ''' CancelAsync takes to cancel this particular call.
        ''' </summary>
        Public Overloads Sub InsertOilOmSampleAsync(ByVal csn As Integer, ByVal ooStr As String, ByVal userState As Object)
            ' The callback delegate is created on first use and cached in
            ' InsertOilOmSampleOperationCompleted, so repeated calls share one delegate. The check
            ' and the assignment are not locked; two racing threads would each assign an
            ' equivalent delegate to the same method.
            If (Me.InsertOilOmSampleOperationCompleted Is Nothing) Then
                Me.InsertOilOmSampleOperationCompleted = AddressOf Me.OnInsertOilOmSampleOperationCompleted
            End If
            ' Uses the same operation name and argument order as the blocking InsertOilOmSample,
            ' because InvokeAsync resolves the method metadata by name in the same way Invoke
            ' does.
            Me.InvokeAsync("InsertOilOmSample", New Object() {csn, ooStr}, Me.InsertOilOmSampleOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for InsertOilOmSample. Like the DeleteOilOmSample callback, it raises
        ''' its event only when a handler is attached and otherwise discards the result.
        ''' </summary>
        Private Sub OnInsertOilOmSampleOperationCompleted(ByVal arg As Object)
            If (Not (Me.InsertOilOmSampleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is handed to the event args object as it is; on success
                ' element 0 holds the String reply.
                RaiseEvent InsertOilOmSampleCompleted(Me, New InsertOilOmSampleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding as the other operations, but with no parameters, so the wrapped request
        ''' element has no children.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUpdateLog", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUpdateLog() As String
            ' New Object(-1) {} is a zero-length array (its upper bound is -1), so it has exactly
            ' as many slots as GetUpdateLog has parameters: none.
            Dim results() As Object = Me.Invoke("GetUpdateLog", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Parameterless start that passes Nothing as the user state on to the overload below.
        ''' </summary>
        Public Overloads Sub GetUpdateLogAsync()
            Me.GetUpdateLogAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetUpdateLogAsync(ByVal userState As Object)
            If (Me.GetUpdateLogOperationCompleted Is Nothing) Then
                Me.GetUpdateLogOperationCompleted = AddressOf Me.OnGetUpdateLogOperationCompleted
            End If
            ' Sends the same empty argument array; the completion reaches
            ' OnGetUpdateLogOperationCompleted through the delegate cached in the line above.
            Me.InvokeAsync("GetUpdateLog", New Object(-1) {}, Me.GetUpdateLogOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUpdateLogOperationCompleted(ByVal arg As Object)
            ' Raises GetUpdateLogCompleted only when a handler is attached. Without one, calling
            ' GetUpdateLogAsync costs a network round trip and produces nothing the caller can
            ' observe.
            If (Not (Me.GetUpdateLogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUpdateLogCompleted(Me, New GetUpdateLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Three parameters, serialised in order as children of the wrapped
        ''' UpdateMapAddtionalsPoint element: csn, mmlStr and isTidLogin. The Boolean is written as
        ''' an xsd:boolean value, true or false.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateMapAddtionalsPoint", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateMapAddtionalsPoint(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean) As String
            ' For example, UpdateMapAddtionalsPoint(5, s, True) builds {5, s, True}. Changing the
            ' order would assign the values to the wrong parameters, because Invoke pairs them
            ' with parameters by position and not by name.
            Dim results() As Object = Me.Invoke("UpdateMapAddtionalsPoint", New Object() {csn, mmlStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the state; a caller that runs several point updates at once should use
        ''' the four-argument overload instead so the completions can be told apart.
        ''' </summary>
        Public Overloads Sub UpdateMapAddtionalsPointAsync(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean)
            Me.UpdateMapAddtionalsPointAsync(csn, mmlStr, isTidLogin, Nothing)
        End Sub
        
        Public Overloads Sub UpdateMapAddtionalsPointAsync(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' The delegate is cached per operation, and each operation has its own field and
            ' callback, so completions of different operations never go through the same handler.
            If (Me.UpdateMapAddtionalsPointOperationCompleted Is Nothing) Then
                Me.UpdateMapAddtionalsPointOperationCompleted = AddressOf Me.OnUpdateMapAddtionalsPointOperationCompleted
            End If
            ' Argument order matches the blocking UpdateMapAddtionalsPoint exactly; the two calls
            ' must change together if the service signature changes.
            Me.InvokeAsync("UpdateMapAddtionalsPoint", New Object() {csn, mmlStr, isTidLogin}, Me.UpdateMapAddtionalsPointOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateMapAddtionalsPointOperationCompleted(ByVal arg As Object)
            ' If no handler is attached to UpdateMapAddtionalsPointCompleted, the outcome of the
            ' update is never reported, even when the server returned an error.
            If (Not (Me.UpdateMapAddtionalsPointCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateMapAddtionalsPointCompleted(Me, New UpdateMapAddtionalsPointCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as the point variant, except that the text parameter is mmlZipStr. The proxy
        ''' passes it through as an ordinary string and does no compression or decompression itself.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateMapAddtionalsLine", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateMapAddtionalsLine(ByVal csn As Integer, ByVal mmlZipStr As String, ByVal isTidLogin As Boolean) As String
            ' The argument order is csn, mmlZipStr, isTidLogin; the server must receive the same
            ' string the caller supplied, so any encoding has to happen before this call.
            Dim results() As Object = Me.Invoke("UpdateMapAddtionalsLine", New Object() {csn, mmlZipStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub UpdateMapAddtionalsLineAsync(ByVal csn As Integer, ByVal mmlZipStr As String, ByVal isTidLogin As Boolean)
            Me.UpdateMapAddtionalsLineAsync(csn, mmlZipStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts UpdateMapAddtionalsLine without blocking; the reply string arrives later in
        ''' UpdateMapAddtionalsLineCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub UpdateMapAddtionalsLineAsync(ByVal csn As Integer, ByVal mmlZipStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.UpdateMapAddtionalsLineOperationCompleted Is Nothing) Then
                Me.UpdateMapAddtionalsLineOperationCompleted = AddressOf Me.OnUpdateMapAddtionalsLineOperationCompleted
            End If
            Me.InvokeAsync("UpdateMapAddtionalsLine", New Object() {csn, mmlZipStr, isTidLogin}, Me.UpdateMapAddtionalsLineOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateMapAddtionalsLineOperationCompleted(ByVal arg As Object)
            ' Guard on the event's backing field, so nothing is raised when no handler is attached
            ' to UpdateMapAddtionalsLineCompleted.
            If (Not (Me.UpdateMapAddtionalsLineCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateMapAddtionalsLineCompleted(Me, New UpdateMapAddtionalsLineCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Region update, which takes mmlStr like the point variant and sends the
        ''' UpdateMapAddtionalsRegion action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateMapAddtionalsRegion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateMapAddtionalsRegion(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean) As String
            ' The array is filled in parameter order; the reply's element 0 becomes the return
            ' value.
            Dim results() As Object = Me.Invoke("UpdateMapAddtionalsRegion", New Object() {csn, mmlStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub UpdateMapAddtionalsRegionAsync(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean)
            Me.UpdateMapAddtionalsRegionAsync(csn, mmlStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily wires OnUpdateMapAddtionalsRegionOperationCompleted and then queues the request
        ''' with the caller's state.
        ''' </summary>
        Public Overloads Sub UpdateMapAddtionalsRegionAsync(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.UpdateMapAddtionalsRegionOperationCompleted Is Nothing) Then
                Me.UpdateMapAddtionalsRegionOperationCompleted = AddressOf Me.OnUpdateMapAddtionalsRegionOperationCompleted
            End If
            Me.InvokeAsync("UpdateMapAddtionalsRegion", New Object() {csn, mmlStr, isTidLogin}, Me.UpdateMapAddtionalsRegionOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateMapAddtionalsRegionOperationCompleted(ByVal arg As Object)
            ' A completion with no subscriber is discarded, as in the other callbacks.
            If (Not (Me.UpdateMapAddtionalsRegionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateMapAddtionalsRegionCompleted(Me, New UpdateMapAddtionalsRegionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Add operations have the same signatures as the Update operations and differ only in
        ''' the operation name sent. A copied name string left unchanged would compile and still
        ''' call the wrong server action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddMapAddtionalsPoint", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddMapAddtionalsPoint(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean) As String
            ' Blocking add of a point. The returned String is whatever the service puts in its
            ' response element; this method does not interpret it.
            Dim results() As Object = Me.Invoke("AddMapAddtionalsPoint", New Object() {csn, mmlStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AddMapAddtionalsPointAsync(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean)
            Me.AddMapAddtionalsPointAsync(csn, mmlStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' The caller's userState is carried unchanged through InvokeAsync into
        ''' AddMapAddtionalsPointCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub AddMapAddtionalsPointAsync(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.AddMapAddtionalsPointOperationCompleted Is Nothing) Then
                Me.AddMapAddtionalsPointOperationCompleted = AddressOf Me.OnAddMapAddtionalsPointOperationCompleted
            End If
            Me.InvokeAsync("AddMapAddtionalsPoint", New Object() {csn, mmlStr, isTidLogin}, Me.AddMapAddtionalsPointOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddMapAddtionalsPointOperationCompleted(ByVal arg As Object)
            ' Subscribers of AddMapAddtionalsPointCompleted receive both successful replies and
            ' failures in the same event.
            If (Not (Me.AddMapAddtionalsPointCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddMapAddtionalsPointCompleted(Me, New AddMapAddtionalsPointCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Line add, which takes mmlZipStr and passes it through unchanged, like
        ''' UpdateMapAddtionalsLine.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddMapAddtionalsLine", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddMapAddtionalsLine(ByVal csn As Integer, ByVal mmlZipStr As String, ByVal isTidLogin As Boolean) As String
            ' Positional array of three elements matching the signature: csn, mmlZipStr,
            ' isTidLogin.
            Dim results() As Object = Me.Invoke("AddMapAddtionalsLine", New Object() {csn, mmlZipStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AddMapAddtionalsLineAsync(ByVal csn As Integer, ByVal mmlZipStr As String, ByVal isTidLogin As Boolean)
            Me.AddMapAddtionalsLineAsync(csn, mmlZipStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches OnAddMapAddtionalsLineOperationCompleted on first use so that later calls reuse
        ''' the same delegate.
        ''' </summary>
        Public Overloads Sub AddMapAddtionalsLineAsync(ByVal csn As Integer, ByVal mmlZipStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.AddMapAddtionalsLineOperationCompleted Is Nothing) Then
                Me.AddMapAddtionalsLineOperationCompleted = AddressOf Me.OnAddMapAddtionalsLineOperationCompleted
            End If
            Me.InvokeAsync("AddMapAddtionalsLine", New Object() {csn, mmlZipStr, isTidLogin}, Me.AddMapAddtionalsLineOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddMapAddtionalsLineOperationCompleted(ByVal arg As Object)
            ' When AddMapAddtionalsLineCompletedEvent is Nothing, the callback returns without
            ' doing anything.
            If (Not (Me.AddMapAddtionalsLineCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddMapAddtionalsLineCompleted(Me, New AddMapAddtionalsLineCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Region add, which sends the AddMapAddtionalsRegion action with the same three-part
        ''' payload as the other region calls.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddMapAddtionalsRegion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddMapAddtionalsRegion(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean) As String
            Dim results() As Object = Me.Invoke("AddMapAddtionalsRegion", New Object() {csn, mmlStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub AddMapAddtionalsRegionAsync(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean)
            Me.AddMapAddtionalsRegionAsync(csn, mmlStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking region add; the result is delivered only through
        ''' AddMapAddtionalsRegionCompleted.
        ''' </summary>
        Public Overloads Sub AddMapAddtionalsRegionAsync(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.AddMapAddtionalsRegionOperationCompleted Is Nothing) Then
                Me.AddMapAddtionalsRegionOperationCompleted = AddressOf Me.OnAddMapAddtionalsRegionOperationCompleted
            End If
            Me.InvokeAsync("AddMapAddtionalsRegion", New Object() {csn, mmlStr, isTidLogin}, Me.AddMapAddtionalsRegionOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddMapAddtionalsRegionOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddMapAddtionalsRegionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddMapAddtionalsRegionCompleted(Me, New AddMapAddtionalsRegionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Point delete. The request still carries the full mmlStr text and isTidLogin flag, not
        ''' only an identifier.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteMapAddtionalsPoint", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteMapAddtionalsPoint(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean) As String
            ' Same positional rule: the array order must match the parameter list, or the values
            ' reach the wrong parameters.
            Dim results() As Object = Me.Invoke("DeleteMapAddtionalsPoint", New Object() {csn, mmlStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DeleteMapAddtionalsPointAsync(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean)
            Me.DeleteMapAddtionalsPointAsync(csn, mmlStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Queues the delete and returns at once; a cancelled call is reported with Cancelled set
        ''' in the completed event.
        ''' </summary>
        Public Overloads Sub DeleteMapAddtionalsPointAsync(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.DeleteMapAddtionalsPointOperationCompleted Is Nothing) Then
                Me.DeleteMapAddtionalsPointOperationCompleted = AddressOf Me.OnDeleteMapAddtionalsPointOperationCompleted
            End If
            Me.InvokeAsync("DeleteMapAddtionalsPoint", New Object() {csn, mmlStr, isTidLogin}, Me.DeleteMapAddtionalsPointOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteMapAddtionalsPointOperationCompleted(ByVal arg As Object)
            ' No handler means no report on whether the delete succeeded.
            If (Not (Me.DeleteMapAddtionalsPointCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteMapAddtionalsPointCompleted(Me, New DeleteMapAddtionalsPointCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Line delete, which takes mmlZipStr like the other line operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteMapAddtionalsLine", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteMapAddtionalsLine(ByVal csn As Integer, ByVal mmlZipStr As String, ByVal isTidLogin As Boolean) As String
            Dim results() As Object = Me.Invoke("DeleteMapAddtionalsLine", New Object() {csn, mmlZipStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DeleteMapAddtionalsLineAsync(ByVal csn As Integer, ByVal mmlZipStr As String, ByVal isTidLogin As Boolean)
            Me.DeleteMapAddtionalsLineAsync(csn, mmlZipStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Links the delete-line completion to its own cached delegate and then starts the request.
        ''' </summary>
        Public Overloads Sub DeleteMapAddtionalsLineAsync(ByVal csn As Integer, ByVal mmlZipStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.DeleteMapAddtionalsLineOperationCompleted Is Nothing) Then
                Me.DeleteMapAddtionalsLineOperationCompleted = AddressOf Me.OnDeleteMapAddtionalsLineOperationCompleted
            End If
            Me.InvokeAsync("DeleteMapAddtionalsLine", New Object() {csn, mmlZipStr, isTidLogin}, Me.DeleteMapAddtionalsLineOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteMapAddtionalsLineOperationCompleted(ByVal arg As Object)
            ' Delete-line results are raised only to attached handlers.
            If (Not (Me.DeleteMapAddtionalsLineCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteMapAddtionalsLineCompleted(Me, New DeleteMapAddtionalsLineCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Another parameterless operation with an empty request element. Its whole reply is a
        ''' single String that the caller must interpret.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAndroidUpdateFile", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAndroidUpdateFile() As String
            ' A zero-length argument array, as in GetUpdateLog, because the operation has no
            ' parameters.
            Dim results() As Object = Me.Invoke("GetAndroidUpdateFile", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetAndroidUpdateFileAsync()
            Me.GetAndroidUpdateFileAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the update-file request in the background; the string arrives in
        ''' GetAndroidUpdateFileCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub GetAndroidUpdateFileAsync(ByVal userState As Object)
            If (Me.GetAndroidUpdateFileOperationCompleted Is Nothing) Then
                Me.GetAndroidUpdateFileOperationCompleted = AddressOf Me.OnGetAndroidUpdateFileOperationCompleted
            End If
            Me.InvokeAsync("GetAndroidUpdateFile", New Object(-1) {}, Me.GetAndroidUpdateFileOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAndroidUpdateFileOperationCompleted(ByVal arg As Object)
            ' Raised only when someone listens on GetAndroidUpdateFileCompleted.
            If (Not (Me.GetAndroidUpdateFileCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAndroidUpdateFileCompleted(Me, New GetAndroidUpdateFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Region delete, the last of the nine map-addition operations; it sends
        ''' DeleteMapAddtionalsRegion with csn, mmlStr and isTidLogin.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteMapAddtionalsRegion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteMapAddtionalsRegion(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean) As String
            Dim results() As Object = Me.Invoke("DeleteMapAddtionalsRegion", New Object() {csn, mmlStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DeleteMapAddtionalsRegionAsync(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean)
            Me.DeleteMapAddtionalsRegionAsync(csn, mmlStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily caches OnDeleteMapAddtionalsRegionOperationCompleted and passes userState through
        ''' for later matching.
        ''' </summary>
        Public Overloads Sub DeleteMapAddtionalsRegionAsync(ByVal csn As Integer, ByVal mmlStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.DeleteMapAddtionalsRegionOperationCompleted Is Nothing) Then
                Me.DeleteMapAddtionalsRegionOperationCompleted = AddressOf Me.OnDeleteMapAddtionalsRegionOperationCompleted
            End If
            Me.InvokeAsync("DeleteMapAddtionalsRegion", New Object() {csn, mmlStr, isTidLogin}, Me.DeleteMapAddtionalsRegionOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteMapAddtionalsRegionOperationCompleted(ByVal arg As Object)
            ' The completion of a region delete is dropped when no handler is attached.
            If (Not (Me.DeleteMapAddtionalsRegionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteMapAddtionalsRegionCompleted(Me, New DeleteMapAddtionalsRegionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Two-parameter operation, csn followed by isTidLogin, with no string payload; the report
        ''' comes back as one String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetOnlineVehicleReportByCentersn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOnlineVehicleReportByCentersn(ByVal csn As Integer, ByVal isTidLogin As Boolean) As String
            ' The array length of 2 matches the two parameters, ordered csn then isTidLogin.
            Dim results() As Object = Me.Invoke("GetOnlineVehicleReportByCentersn", New Object() {csn, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the state, so concurrent report requests cannot be told apart in their
        ''' completed events.
        ''' </summary>
        Public Overloads Sub GetOnlineVehicleReportByCentersnAsync(ByVal csn As Integer, ByVal isTidLogin As Boolean)
            Me.GetOnlineVehicleReportByCentersnAsync(csn, isTidLogin, Nothing)
        End Sub
        
        Public Overloads Sub GetOnlineVehicleReportByCentersnAsync(ByVal csn As Integer, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.GetOnlineVehicleReportByCentersnOperationCompleted Is Nothing) Then
                Me.GetOnlineVehicleReportByCentersnOperationCompleted = AddressOf Me.OnGetOnlineVehicleReportByCentersnOperationCompleted
            End If
            ' Same name string and argument order as the blocking
            ' GetOnlineVehicleReportByCentersn.
            Me.InvokeAsync("GetOnlineVehicleReportByCentersn", New Object() {csn, isTidLogin}, Me.GetOnlineVehicleReportByCentersnOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetOnlineVehicleReportByCentersnOperationCompleted(ByVal arg As Object)
            ' The last callback follows the same rule as the others: it raises the event only when
            ' GetOnlineVehicleReportByCentersnCompletedEvent is set.
            If (Not (Me.GetOnlineVehicleReportByCentersnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds the typed event args from the completion data, so handlers receive the
                ' report string together with any error or cancellation.
                RaiseEvent GetOnlineVehicleReportByCentersnCompleted(Me, New GetOnlineVehicleReportByCentersnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
