' Adds SOAP client calls to MainService for vendor records, batch user adds, highway information,
' share-point lists and report queries, and every function here returns the server's reply as a
' String. Most operations come in three forms: a blocking function that calls Invoke and casts the
' first result, an Async overload that passes Nothing as state, and an Async overload with state
' that gives a cached completion callback to InvokeAsync. When a request ends, the private
' On...Completed handler turns the library's InvokeCompletedEventArgs into an operation-specific
' argument and raises the matching Completed event. The name string passed to Invoke and
' InvokeAsync must equal the name of a synchronous method marked with SoapDocumentMethodAttribute,
' because the library finds the call's metadata by that name.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www
    
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Overloads Sub WuLiuVendorsQueryByVendorIdAsync(ByVal csn As Integer, ByVal vendorID As String, ByVal userState As Object)
            ' The callback delegate is created only on the first asynchronous call and then kept
            ' in the field. Later calls reuse that same instance instead of allocating a new one
            ' each time.
            If (Me.WuLiuVendorsQueryByVendorIdOperationCompleted Is Nothing) Then
                Me.WuLiuVendorsQueryByVendorIdOperationCompleted = AddressOf Me.OnWuLiuVendorsQueryByVendorIdOperationCompleted
            End If
            ' InvokeAsync returns at once and the reply arrives later through the callback. The
            ' argument array must follow the parameter order of the synchronous method named in
            ' the string, for example {7, vendorID}, because the values are serialized against
            ' that signature. The userState object identifies this call, and the inherited
            ' CancelAsync uses it as its key.
            Me.InvokeAsync("WuLiuVendorsQueryByVendorId", New Object() {csn, vendorID}, Me.WuLiuVendorsQueryByVendorIdOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the request ends, whether it succeeded, failed or was cancelled. The library
        ''' posts it through the synchronization context captured when InvokeAsync was called, so in
        ''' a UI application the handlers run on the thread that started the call.
        ''' </summary>
        Private Sub OnWuLiuVendorsQueryByVendorIdOperationCompleted(ByVal arg As Object)
            ' WuLiuVendorsQueryByVendorIdCompletedEvent is the hidden backing field Visual Basic
            ' creates for the event. If it is Nothing, no handler is attached and the reply,
            ' including any error, is dropped without building event arguments.
            If (Not (Me.WuLiuVendorsQueryByVendorIdCompletedEvent) Is Nothing) Then
                ' InvokeAsync passes an InvokeCompletedEventArgs to its callback as Object. The
                ' cast recovers the results array, the error, the cancel flag and the caller's
                ' userState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' All four parts are forwarded unchanged, and a failed or cancelled call still
                ' raises the event. Subscribers should check Error and Cancelled before they use
                ' the reply.
                RaiseEvent WuLiuVendorsQueryByVendorIdCompleted(Me, New WuLiuVendorsQueryByVendorIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WuLiuVendorsQueryByVendorIdLike", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WuLiuVendorsQueryByVendorIdLike(ByVal csn As Integer, ByVal vendorID As String) As String
            ' Invoke blocks until the response arrives. It finds this function's
            ' SoapDocumentMethodAttribute by the name passed in, so renaming the function without
            ' changing the string breaks both this call and the asynchronous one. A SOAP fault or
            ' transport failure is thrown as an exception here and is not returned as a value.
            Dim results() As Object = Me.Invoke("WuLiuVendorsQueryByVendorIdLike", New Object() {csn, vendorID})
            ' Invoke returns an Object array in which the return value comes first, so index 0
            ' holds the reply string. If that slot is Nothing, CType passes Nothing through
            ' without raising an error.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub WuLiuVendorsQueryByVendorIdLikeAsync(ByVal csn As Integer, ByVal vendorID As String)
            ' Passing Nothing as userState means a Completed handler cannot tell overlapping calls
            ' of this operation apart. Callers who run several queries at once should use the
            ' overload that takes state.
            Me.WuLiuVendorsQueryByVendorIdLikeAsync(csn, vendorID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub WuLiuVendorsQueryByVendorIdLikeAsync(ByVal csn As Integer, ByVal vendorID As String, ByVal userState As Object)
            ' This operation has its own callback field, separate from
            ' WuLiuVendorsQueryByVendorId, so each reply raises only its own Completed event.
            If (Me.WuLiuVendorsQueryByVendorIdLikeOperationCompleted Is Nothing) Then
                Me.WuLiuVendorsQueryByVendorIdLikeOperationCompleted = AddressOf Me.OnWuLiuVendorsQueryByVendorIdLikeOperationCompleted
            End If
            ' With vendorID and csn swapped, the String would land in the Integer slot of the
            ' WuLiuVendorsQueryByVendorIdLike signature and serialization would fail, so {csn,
            ' vendorID} must keep this order.
            Me.InvokeAsync("WuLiuVendorsQueryByVendorIdLike", New Object() {csn, vendorID}, Me.WuLiuVendorsQueryByVendorIdLikeOperationCompleted, userState)
        End Sub
        
        Private Sub OnWuLiuVendorsQueryByVendorIdLikeOperationCompleted(ByVal arg As Object)
            ' The handler only forwards results; it never throws. An error that reaches it with no
            ' subscriber attached is lost.
            If (Not (Me.WuLiuVendorsQueryByVendorIdLikeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Results is the same kind of array that the synchronous function
                ' indexes at 0, so both paths hand the caller the same reply.
                RaiseEvent WuLiuVendorsQueryByVendorIdLikeCompleted(Me, New WuLiuVendorsQueryByVendorIdLikeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WuLiuVendorsAdd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WuLiuVendorsAdd(ByVal csn As Integer, ByVal vendorStr As String) As String
            ' The vendor data travels as one string beside the Integer csn. For example,
            ' WuLiuVendorsAdd(3, s) posts {3, s}, and the Wrapped parameter style puts both values
            ' inside one element named after the operation.
            Dim results() As Object = Me.Invoke("WuLiuVendorsAdd", New Object() {csn, vendorStr})
            ' The reply string is returned without being parsed, so the caller must decide from
            ' its content whether the add succeeded.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub WuLiuVendorsAddAsync(ByVal csn As Integer, ByVal vendorStr As String)
            ' Delegates to the three-argument overload. Each path therefore shares the single lazy
            ' callback setup below.
            Me.WuLiuVendorsAddAsync(csn, vendorStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub WuLiuVendorsAddAsync(ByVal csn As Integer, ByVal vendorStr As String, ByVal userState As Object)
            ' The callback field is reused across calls. The check only avoids a new delegate; it
            ' does not stop two adds from being outstanding at the same time.
            If (Me.WuLiuVendorsAddOperationCompleted Is Nothing) Then
                Me.WuLiuVendorsAddOperationCompleted = AddressOf Me.OnWuLiuVendorsAddOperationCompleted
            End If
            ' The operation name and the array {csn, vendorStr} mirror the Invoke call in
            ' WuLiuVendorsAdd. The synchronous and asynchronous paths send identical requests.
            Me.InvokeAsync("WuLiuVendorsAdd", New Object() {csn, vendorStr}, Me.WuLiuVendorsAddOperationCompleted, userState)
        End Sub
        
        Private Sub OnWuLiuVendorsAddOperationCompleted(ByVal arg As Object)
            ' Without a subscriber to WuLiuVendorsAddCompleted, the outcome of an asynchronous add
            ' cannot be seen at all.
            If (Not (Me.WuLiuVendorsAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed argument gets the same results array the synchronous function reads.
                ' Error and Cancelled arrive as the library reported them.
                RaiseEvent WuLiuVendorsAddCompleted(Me, New WuLiuVendorsAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WuLiuVendorsUpdate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WuLiuVendorsUpdate(ByVal csn As Integer, ByVal vendorStr As String) As String
            ' Update sends the same pair of values as Add, csn then vendorStr, under its own
            ' SOAPAction. Only the operation name tells the two requests apart.
            Dim results() As Object = Me.Invoke("WuLiuVendorsUpdate", New Object() {csn, vendorStr})
            ' As with the other vendor calls, the string comes back unchanged for the caller to
            ' interpret.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub WuLiuVendorsUpdateAsync(ByVal csn As Integer, ByVal vendorStr As String)
            ' Forwards to the stateful overload with Nothing as its userState.
            Me.WuLiuVendorsUpdateAsync(csn, vendorStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub WuLiuVendorsUpdateAsync(ByVal csn As Integer, ByVal vendorStr As String, ByVal userState As Object)
            If (Me.WuLiuVendorsUpdateOperationCompleted Is Nothing) Then
                ' The delegate points at OnWuLiuVendorsUpdateOperationCompleted. If another
                ' method's handler were assigned here, update replies would raise the wrong event.
                Me.WuLiuVendorsUpdateOperationCompleted = AddressOf Me.OnWuLiuVendorsUpdateOperationCompleted
            End If
            ' The call returns before the server has applied the update. The caller learns the
            ' result only through WuLiuVendorsUpdateCompleted.
            Me.InvokeAsync("WuLiuVendorsUpdate", New Object() {csn, vendorStr}, Me.WuLiuVendorsUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnWuLiuVendorsUpdateOperationCompleted(ByVal arg As Object)
            ' Testing the backing field first avoids allocating
            ' WuLiuVendorsUpdateCompletedEventArgs when nobody listens.
            If (Not (Me.WuLiuVendorsUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors are handed to the subscriber inside the event arguments rather than
                ' thrown. The asynchronous path never surfaces an exception at the call site.
                RaiseEvent WuLiuVendorsUpdateCompleted(Me, New WuLiuVendorsUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WuLiuVendorsDelete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WuLiuVendorsDelete(ByVal csn As Integer, ByVal vendorStr As String) As String
            ' Delete takes the whole vendorStr rather than a separate key. Whatever identifies the
            ' record must be encoded in that string.
            Dim results() As Object = Me.Invoke("WuLiuVendorsDelete", New Object() {csn, vendorStr})
            ' Index 0 is the only slot read, because the operation has no ByRef or out parameters
            ' and so returns a single value.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub WuLiuVendorsDeleteAsync(ByVal csn As Integer, ByVal vendorStr As String)
            ' Forwards with Nothing as state. Overlapping deletes then cannot be matched to their
            ' replies.
            Me.WuLiuVendorsDeleteAsync(csn, vendorStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub WuLiuVendorsDeleteAsync(ByVal csn As Integer, ByVal vendorStr As String, ByVal userState As Object)
            ' This field is independent of the Add and Update callbacks, so the four vendor
            ' operations can run side by side.
            If (Me.WuLiuVendorsDeleteOperationCompleted Is Nothing) Then
                Me.WuLiuVendorsDeleteOperationCompleted = AddressOf Me.OnWuLiuVendorsDeleteOperationCompleted
            End If
            ' The same {csn, vendorStr} order applies here as in the synchronous
            ' WuLiuVendorsDelete.
            Me.InvokeAsync("WuLiuVendorsDelete", New Object() {csn, vendorStr}, Me.WuLiuVendorsDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnWuLiuVendorsDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.WuLiuVendorsDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The cancel flag is forwarded as well. A delete stopped through CancelAsync still
                ' raises this event, with Cancelled set to True.
                RaiseEvent WuLiuVendorsDeleteCompleted(Me, New WuLiuVendorsDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddUsersBatch", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddUsersBatch(ByVal csn As Integer, ByVal urlStr As String) As String
            ' The request carries only csn and urlStr. Everything the batch needs must fit in that
            ' one string, and a single reply string comes back for the whole request.
            Dim results() As Object = Me.Invoke("AddUsersBatch", New Object() {csn, urlStr})
            ' A fault on the server is thrown from Invoke above, before this cast runs. Reaching
            ' this line means a SOAP response was received.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddUsersBatchAsync(ByVal csn As Integer, ByVal urlStr As String)
            ' Forwards with Nothing as userState to the overload that sets up the callback.
            Me.AddUsersBatchAsync(csn, urlStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddUsersBatchAsync(ByVal csn As Integer, ByVal urlStr As String, ByVal userState As Object)
            ' The delegate is created once per proxy instance and kept for later batch calls.
            If (Me.AddUsersBatchOperationCompleted Is Nothing) Then
                Me.AddUsersBatchOperationCompleted = AddressOf Me.OnAddUsersBatchOperationCompleted
            End If
            ' A batch may take longer than a single add, and the caller's thread is not blocked
            ' while it runs. The proxy's Timeout still applies to the request.
            Me.InvokeAsync("AddUsersBatch", New Object() {csn, urlStr}, Me.AddUsersBatchOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddUsersBatchOperationCompleted(ByVal arg As Object)
            ' If nobody subscribes to AddUsersBatchCompleted, the batch still runs on the server
            ' but its reply is discarded.
            If (Not (Me.AddUsersBatchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The subscriber gets the raw results, error and cancel flag unchanged, so it can
                ' tell a rejected batch from a cancelled one.
                RaiseEvent AddUsersBatchCompleted(Me, New AddUsersBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHighWayInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHighWayInfo() As String
            ' New Object(-1) {} is an empty array, because a Visual Basic upper bound of -1 gives
            ' zero elements. The request therefore sends an empty wrapper element with no
            ' parameters. Passing Nothing instead of an empty array would not match the
            ' parameterless signature.
            Dim results() As Object = Me.Invoke("GetHighWayInfo", New Object(-1) {})
            ' The whole answer comes back as a single string in slot 0, and the proxy applies no
            ' further structure to it.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetHighWayInfoAsync()
            ' Forwards with Nothing as userState. This operation has no other arguments to pass
            ' along.
            Me.GetHighWayInfoAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetHighWayInfoAsync(ByVal userState As Object)
            ' The callback field is filled once and reused by every later GetHighWayInfoAsync
            ' call.
            If (Me.GetHighWayInfoOperationCompleted Is Nothing) Then
                Me.GetHighWayInfoOperationCompleted = AddressOf Me.OnGetHighWayInfoOperationCompleted
            End If
            ' The empty array again stands for the parameterless signature of GetHighWayInfo. Even
            ' with no arguments, the array argument is still required.
            Me.InvokeAsync("GetHighWayInfo", New Object(-1) {}, Me.GetHighWayInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetHighWayInfoOperationCompleted(ByVal arg As Object)
            ' Checks the event's backing field, so an unobserved highway query costs no
            ' event-argument allocation.
            If (Not (Me.GetHighWayInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The reply reaches subscribers through GetHighWayInfoCompletedEventArgs, built
                ' from the same results array the synchronous version reads.
                RaiseEvent GetHighWayInfoCompleted(Me, New GetHighWayInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddSharePointByCenter", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddSharePointByCenter(ByVal csn As Integer, ByVal sharePointStr As String) As String
            ' The share point to add is sent as the string sharePointStr, paired with the Integer
            ' csn in that order.
            Dim results() As Object = Me.Invoke("AddSharePointByCenter", New Object() {csn, sharePointStr})
            ' The reply is passed through as text, and the proxy does not check whether the server
            ' accepted the share point.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddSharePointByCenterAsync(ByVal csn As Integer, ByVal sharePointStr As String)
            ' Forwards with Nothing as state to the overload below.
            Me.AddSharePointByCenterAsync(csn, sharePointStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddSharePointByCenterAsync(ByVal csn As Integer, ByVal sharePointStr As String, ByVal userState As Object)
            ' The callback field is set on first use only, so it persists for the lifetime of this
            ' proxy instance.
            If (Me.AddSharePointByCenterOperationCompleted Is Nothing) Then
                Me.AddSharePointByCenterOperationCompleted = AddressOf Me.OnAddSharePointByCenterOperationCompleted
            End If
            ' For example, AddSharePointByCenterAsync(12, s, token) posts {12, s}. The library
            ' later hands token back in the event arguments so the caller can recognise the reply.
            Me.InvokeAsync("AddSharePointByCenter", New Object() {csn, sharePointStr}, Me.AddSharePointByCenterOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddSharePointByCenterOperationCompleted(ByVal arg As Object)
            ' If no handler is attached to AddSharePointByCenterCompleted, the outcome of the add
            ' is not reported anywhere.
            If (Not (Me.AddSharePointByCenterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddSharePointByCenterCompleted(Me, New AddSharePointByCenterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSharePointListByCenter", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSharePointListByCenter(ByVal csn As Integer) As String
            ' This lookup sends only the Integer csn, as the one-element array {csn}. The list
            ' comes back serialized inside the reply string.
            Dim results() As Object = Me.Invoke("GetSharePointListByCenter", New Object() {csn})
            ' An empty list or a missing reply comes back as whatever string the server sends,
            ' possibly Nothing, so callers should test for Nothing before they parse.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSharePointListByCenterAsync(ByVal csn As Integer)
            ' Forwards with Nothing as state, so callers must not run two of these lookups at once
            ' if they need to tell the replies apart.
            Me.GetSharePointListByCenterAsync(csn, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSharePointListByCenterAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.GetSharePointListByCenterOperationCompleted Is Nothing) Then
                Me.GetSharePointListByCenterOperationCompleted = AddressOf Me.OnGetSharePointListByCenterOperationCompleted
            End If
            ' The array must have exactly one element to match the single-parameter signature. An
            ' extra element would break serialization.
            Me.InvokeAsync("GetSharePointListByCenter", New Object() {csn}, Me.GetSharePointListByCenterOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSharePointListByCenterOperationCompleted(ByVal arg As Object)
            ' Reading the event's backing field avoids raising an event that has no listeners.
            If (Not (Me.GetSharePointListByCenterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSharePointListByCenterCompleted(Me, New GetSharePointListByCenterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteSharePointListByCenter", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteSharePointListByCenter(ByVal csn As Integer, ByVal sharePointStr As String) As String
            ' Deletion is keyed by csn together with sharePointStr, and the server's answer comes
            ' back as a string.
            Dim results() As Object = Me.Invoke("DeleteSharePointListByCenter", New Object() {csn, sharePointStr})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeleteSharePointListByCenterAsync(ByVal csn As Integer, ByVal sharePointStr As String)
            ' Forwards to the stateful overload with Nothing as userState.
            Me.DeleteSharePointListByCenterAsync(csn, sharePointStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeleteSharePointListByCenterAsync(ByVal csn As Integer, ByVal sharePointStr As String, ByVal userState As Object)
            ' This callback is separate from the add and list callbacks, so replies from the three
            ' share-point operations never cross.
            If (Me.DeleteSharePointListByCenterOperationCompleted Is Nothing) Then
                Me.DeleteSharePointListByCenterOperationCompleted = AddressOf Me.OnDeleteSharePointListByCenterOperationCompleted
            End If
            ' The {csn, sharePointStr} order matches DeleteSharePointListByCenter exactly.
            Me.InvokeAsync("DeleteSharePointListByCenter", New Object() {csn, sharePointStr}, Me.DeleteSharePointListByCenterOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteSharePointListByCenterOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteSharePointListByCenterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled travel with the results, so a subscriber can tell whether
                ' the delete actually reached the server.
                RaiseEvent DeleteSharePointListByCenterCompleted(Me, New DeleteSharePointListByCenterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSharePointListByTerminalid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSharePointListByTerminalid(ByVal tid As String) As String
            ' Unlike the center queries, this one sends no Integer at all. The single String tid
            ' is the only value in the request.
            Dim results() As Object = Me.Invoke("GetSharePointListByTerminalid", New Object() {tid})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSharePointListByTerminalidAsync(ByVal tid As String)
            ' Forwards with Nothing as state.
            Me.GetSharePointListByTerminalidAsync(tid, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSharePointListByTerminalidAsync(ByVal tid As String, ByVal userState As Object)
            If (Me.GetSharePointListByTerminalidOperationCompleted Is Nothing) Then
                Me.GetSharePointListByTerminalidOperationCompleted = AddressOf Me.OnGetSharePointListByTerminalidOperationCompleted
            End If
            ' The one-element array {tid} matches the single String parameter of
            ' GetSharePointListByTerminalid.
            Me.InvokeAsync("GetSharePointListByTerminalid", New Object() {tid}, Me.GetSharePointListByTerminalidOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSharePointListByTerminalidOperationCompleted(ByVal arg As Object)
            ' The event is raised only when a handler is attached. Otherwise the list reply is
            ' dropped.
            If (Not (Me.GetSharePointListByTerminalidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSharePointListByTerminalidCompleted(Me, New GetSharePointListByTerminalidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSharePointListByImei", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSharePointListByImei(ByVal imei As String) As String
            ' The lookup sends one String, imei, and returns the server's string reply unchanged.
            Dim results() As Object = Me.Invoke("GetSharePointListByImei", New Object() {imei})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSharePointListByImeiAsync(ByVal imei As String)
            Me.GetSharePointListByImeiAsync(imei, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSharePointListByImeiAsync(ByVal imei As String, ByVal userState As Object)
            ' The callback is created lazily here, as in every other asynchronous operation in
            ' this class.
            If (Me.GetSharePointListByImeiOperationCompleted Is Nothing) Then
                Me.GetSharePointListByImeiOperationCompleted = AddressOf Me.OnGetSharePointListByImeiOperationCompleted
            End If
            ' The array {imei} mirrors the synchronous call. The value is sent without any format
            ' check, so validation is left to the server.
            Me.InvokeAsync("GetSharePointListByImei", New Object() {imei}, Me.GetSharePointListByImeiOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSharePointListByImeiOperationCompleted(ByVal arg As Object)
            ' Replies for this lookup go only to GetSharePointListByImeiCompleted subscribers.
            If (Not (Me.GetSharePointListByImeiCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSharePointListByImeiCompleted(Me, New GetSharePointListByImeiCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetZenriRenOnlineReportListByFiveDataID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetZenriRenOnlineReportListByFiveDataID(ByVal csn As Integer, ByVal fivedataId As String) As String
            ' The report lookup pairs the Integer csn with the String fivedataId. Both must be
            ' given, in that order.
            Dim results() As Object = Me.Invoke("GetZenriRenOnlineReportListByFiveDataID", New Object() {csn, fivedataId})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetZenriRenOnlineReportListByFiveDataIDAsync(ByVal csn As Integer, ByVal fivedataId As String)
            ' Forwards with Nothing as state to the overload that starts the request.
            Me.GetZenriRenOnlineReportListByFiveDataIDAsync(csn, fivedataId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetZenriRenOnlineReportListByFiveDataIDAsync(ByVal csn As Integer, ByVal fivedataId As String, ByVal userState As Object)
            If (Me.GetZenriRenOnlineReportListByFiveDataIDOperationCompleted Is Nothing) Then
                Me.GetZenriRenOnlineReportListByFiveDataIDOperationCompleted = AddressOf Me.OnGetZenriRenOnlineReportListByFiveDataIDOperationCompleted
            End If
            ' For example, a call with csn 4 sends {4, fivedataId}, and the reply arrives later
            ' through GetZenriRenOnlineReportListByFiveDataIDCompleted.
            Me.InvokeAsync("GetZenriRenOnlineReportListByFiveDataID", New Object() {csn, fivedataId}, Me.GetZenriRenOnlineReportListByFiveDataIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetZenriRenOnlineReportListByFiveDataIDOperationCompleted(ByVal arg As Object)
            ' If no subscriber is attached, the report list fetched in the background is never
            ' delivered.
            If (Not (Me.GetZenriRenOnlineReportListByFiveDataIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetZenriRenOnlineReportListByFiveDataIDCompleted(Me, New GetZenriRenOnlineReportListByFiveDataIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetZenriRenUnXieHuoFDListByOA", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetZenriRenUnXieHuoFDListByOA(ByVal csn As Integer, ByVal oa As String, ByVal categoryType As Integer) As String
            ' This is the only call here with three parameters, and two of them are Integers. The
            ' array must read {csn, oa, categoryType}, for example {2, oa, 1}, because swapping
            ' the Integers would still serialize but would send the values in the wrong roles.
            Dim results() As Object = Me.Invoke("GetZenriRenUnXieHuoFDListByOA", New Object() {csn, oa, categoryType})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetZenriRenUnXieHuoFDListByOAAsync(ByVal csn As Integer, ByVal oa As String, ByVal categoryType As Integer)
            ' Forwards all three values in the same order, with Nothing as state.
            Me.GetZenriRenUnXieHuoFDListByOAAsync(csn, oa, categoryType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetZenriRenUnXieHuoFDListByOAAsync(ByVal csn As Integer, ByVal oa As String, ByVal categoryType As Integer, ByVal userState As Object)
            If (Me.GetZenriRenUnXieHuoFDListByOAOperationCompleted Is Nothing) Then
                Me.GetZenriRenUnXieHuoFDListByOAOperationCompleted = AddressOf Me.OnGetZenriRenUnXieHuoFDListByOAOperationCompleted
            End If
            ' The three-element array repeats the exact order of the synchronous signature. If a
            ' parameter is added there, it must be added here too.
            Me.InvokeAsync("GetZenriRenUnXieHuoFDListByOA", New Object() {csn, oa, categoryType}, Me.GetZenriRenUnXieHuoFDListByOAOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetZenriRenUnXieHuoFDListByOAOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetZenriRenUnXieHuoFDListByOACompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers receive the raw results array. The reply string sits in its first
                ' element, as in the synchronous call.
                RaiseEvent GetZenriRenUnXieHuoFDListByOACompleted(Me, New GetZenriRenUnXieHuoFDListByOACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetZenriRenUnSignedFDListByOA", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetZenriRenUnSignedFDListByOA(ByVal csn As Integer, ByVal oa As String) As String
            ' Sends csn and oa and blocks until the reply arrives. Like the other synchronous
            ' calls, it throws on a SOAP fault rather than returning an error string.
            Dim results() As Object = Me.Invoke("GetZenriRenUnSignedFDListByOA", New Object() {csn, oa})
            ' The first and only result is cast to String and returned unchanged.
            Return CType(results(0),String)
        End Function
        
    End Class
    
End Namespace
