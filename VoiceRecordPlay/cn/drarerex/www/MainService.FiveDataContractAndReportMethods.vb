' Makes client-side SOAP calls to a web service: searches by send address, carrier, receiver
' project and category code; adds, updates and deletes category codes and contracts; and searches,
' deletes and modifies year reports. Every operation except the send-address search has a blocking
' function that passes its arguments to the inherited Invoke and returns the first result as a
' String. It also has two Async subs, where the shorter one passes Nothing as userState to the
' longer. The longer Async sub creates its completion delegate once, keeps it in a per-operation
' field for later calls, and passes it to InvokeAsync. When a request ends, the matching
' On...OperationCompleted method turns the library's InvokeCompletedEventArgs into the operation's
' own event args and raises the completed event, but only if a handler is attached.
Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www
    
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Overloads Sub FiveDataSearchSendAddrAsync(ByVal csn As Integer, ByVal sendAddr As String, ByVal userState As Object)
            ' The delegate is built only when the field is still Nothing, so repeated asynchronous
            ' send-address searches all reuse the same delegate instance instead of allocating one
            ' per call.
            If (Me.FiveDataSearchSendAddrOperationCompleted Is Nothing) Then
                Me.FiveDataSearchSendAddrOperationCompleted = AddressOf Me.OnFiveDataSearchSendAddrOperationCompleted
            End If
            ' The string must match the name of a method on this class that carries the SOAP
            ' attribute, because the base class looks up that method's metadata by name. The array
            ' order, csn then sendAddr, must match that method's parameter order. With csn 3 and
            ' sendAddr "x", the request carries 3 and "x" as child elements in that order.
            Me.InvokeAsync("FiveDataSearchSendAddr", New Object() {csn, sendAddr}, Me.FiveDataSearchSendAddrOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The argument is typed Object because it is passed through a SendOrPostCallback. In
        ''' practice it is the completion record the base class posts when the request finishes,
        ''' fails or is cancelled.
        ''' </summary>
        Private Overloads Sub OnFiveDataSearchSendAddrOperationCompleted(ByVal arg As Object)
            ' VB stores the handlers of the completed event in a hidden field named after the
            ' event with an Event suffix. When that field is Nothing, nobody has subscribed, so
            ' the finished result is dropped without any error.
            If (Not (Me.FiveDataSearchSendAddrCompletedEvent) Is Nothing) Then
                ' The cast holds because InvokeAsync always completes with an
                ' InvokeCompletedEventArgs. It carries the results or the error, the Cancelled
                ' flag, and the userState supplied when the call started.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers run on the synchronization context captured when InvokeAsync was
                ' called, so in a UI application they run on the thread that started the call. A
                ' server fault reaches them through Error instead of being thrown.
                RaiseEvent FiveDataSearchSendAddrCompleted(Me, New FiveDataSearchSendAddrCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataSearchCarrier", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataSearchCarrier(ByVal csn As Integer, ByVal carrier As String) As String
            ' This call blocks until the reply arrives. A SOAP fault returned by the service
            ' surfaces here as a SoapException, and a network failure as a WebException, so
            ' callers must catch these themselves.
            Dim results() As Object = Me.Invoke("FiveDataSearchCarrier", New Object() {csn, carrier})
            ' The wrapped literal response holds a single return value, so only slot zero is read.
            ' CType on a Nothing element gives Nothing rather than failing, so callers should be
            ' ready for a Nothing string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataSearchCarrierAsync(ByVal csn As Integer, ByVal carrier As String)
            ' With Nothing as userState, the completed handler cannot tell this request apart from
            ' others started the same way, and CancelAsync cannot single it out.
            Me.FiveDataSearchCarrierAsync(csn, carrier, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataSearchCarrierAsync(ByVal csn As Integer, ByVal carrier As String, ByVal userState As Object)
            ' The delegate is created on first use only. Replacing this field with a new delegate
            ' on each call would still work but would allocate needlessly.
            If (Me.FiveDataSearchCarrierOperationCompleted Is Nothing) Then
                Me.FiveDataSearchCarrierOperationCompleted = AddressOf Me.OnFiveDataSearchCarrierOperationCompleted
            End If
            ' The values are sent as csn then carrier, in the same order as the parameters of
            ' FiveDataSearchCarrier above.
            Me.InvokeAsync("FiveDataSearchCarrier", New Object() {csn, carrier}, Me.FiveDataSearchCarrierOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataSearchCarrierOperationCompleted(ByVal arg As Object)
            ' No subscribers means the outcome of this asynchronous carrier search, including any
            ' error, is silently discarded.
            If (Not (Me.FiveDataSearchCarrierCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are handed over unchanged. The typed
                ' event args are what expose the returned string to handlers.
                RaiseEvent FiveDataSearchCarrierCompleted(Me, New FiveDataSearchCarrierCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataSearchRcvNameProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataSearchRcvNameProject(ByVal csn As Integer, ByVal proj As String) As String
            ' This follows the same pattern as the carrier search: two values go out and one
            ' string comes back, with proj in the second slot.
            Dim results() As Object = Me.Invoke("FiveDataSearchRcvNameProject", New Object() {csn, proj})
            ' Slot zero holds the only return value. A reply with no value yields Nothing here
            ' instead of an exception.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataSearchRcvNameProjectAsync(ByVal csn As Integer, ByVal proj As String)
            ' This overload exists only to supply Nothing as the state object, so the two-argument
            ' and three-argument forms share a single code path.
            Me.FiveDataSearchRcvNameProjectAsync(csn, proj, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataSearchRcvNameProjectAsync(ByVal csn As Integer, ByVal proj As String, ByVal userState As Object)
            ' The callback field is filled the first time only, so later asynchronous project
            ' searches reuse the same delegate.
            If (Me.FiveDataSearchRcvNameProjectOperationCompleted Is Nothing) Then
                Me.FiveDataSearchRcvNameProjectOperationCompleted = AddressOf Me.OnFiveDataSearchRcvNameProjectOperationCompleted
            End If
            ' The base class keeps userState with the pending request and returns it to the
            ' completed handler, which lets the caller match replies to requests.
            Me.InvokeAsync("FiveDataSearchRcvNameProject", New Object() {csn, proj}, Me.FiveDataSearchRcvNameProjectOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataSearchRcvNameProjectOperationCompleted(ByVal arg As Object)
            ' With no handler attached the event is not raised, and the project-search result is
            ' lost.
            If (Not (Me.FiveDataSearchRcvNameProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is true when the request was stopped through CancelAsync with the same
                ' userState before it completed.
                RaiseEvent FiveDataSearchRcvNameProjectCompleted(Me, New FiveDataSearchRcvNameProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataSearchCategoryCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataSearchCategoryCode(ByVal csn As Integer, ByVal categoryCode As String) As String
            ' The category code travels as a plain string in the second slot, and csn as an
            ' integer element in the first.
            Dim results() As Object = Me.Invoke("FiveDataSearchCategoryCode", New Object() {csn, categoryCode})
            ' The reply string is returned exactly as the service sent it. Any parsing or format
            ' checks are left to the caller.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataSearchCategoryCodeAsync(ByVal csn As Integer, ByVal categoryCode As String)
            ' This forwards to the userState overload with Nothing, so concurrent calls of this
            ' form all share the same Nothing state.
            Me.FiveDataSearchCategoryCodeAsync(csn, categoryCode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataSearchCategoryCodeAsync(ByVal csn As Integer, ByVal categoryCode As String, ByVal userState As Object)
            ' The check-then-assign is not locked. Two threads racing here can each create a
            ' delegate, but either one points to the same handler method.
            If (Me.FiveDataSearchCategoryCodeOperationCompleted Is Nothing) Then
                Me.FiveDataSearchCategoryCodeOperationCompleted = AddressOf Me.OnFiveDataSearchCategoryCodeOperationCompleted
            End If
            ' If a request with the same non-Nothing userState is still pending, the base class
            ' rejects the new one. Concurrent category searches therefore need distinct state
            ' objects or Nothing.
            Me.InvokeAsync("FiveDataSearchCategoryCode", New Object() {csn, categoryCode}, Me.FiveDataSearchCategoryCodeOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataSearchCategoryCodeOperationCompleted(ByVal arg As Object)
            ' The result is delivered only when at least one handler is subscribed to the
            ' completed event.
            If (Not (Me.FiveDataSearchCategoryCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args wrap the raw results array, and handlers should check Error
                ' before reading the result.
                RaiseEvent FiveDataSearchCategoryCodeCompleted(Me, New FiveDataSearchCategoryCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataDeleteCategoryCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataDeleteCategoryCode(ByVal csn As Integer, ByVal categoryStr As String) As String
            ' The name given to Invoke must stay in line with the function name, because the base
            ' class finds this method's SOAP settings by that name.
            Dim results() As Object = Me.Invoke("FiveDataDeleteCategoryCode", New Object() {csn, categoryStr})
            ' The single string returned reports the outcome of the deletion. Its content is
            ' defined by the service, not by this client.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataDeleteCategoryCodeAsync(ByVal csn As Integer, ByVal categoryStr As String)
            ' This is a convenience form with no state object, which leaves the completed handler
            ' unable to correlate overlapping deletions.
            Me.FiveDataDeleteCategoryCodeAsync(csn, categoryStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataDeleteCategoryCodeAsync(ByVal csn As Integer, ByVal categoryStr As String, ByVal userState As Object)
            If (Me.FiveDataDeleteCategoryCodeOperationCompleted Is Nothing) Then
                ' The delegate points to the private completion method below, which converts the
                ' base class result into this operation's event.
                Me.FiveDataDeleteCategoryCodeOperationCompleted = AddressOf Me.OnFiveDataDeleteCategoryCodeOperationCompleted
            End If
            ' categoryStr goes out exactly as given. Any packing of several fields into that one
            ' string is done by the caller.
            Me.InvokeAsync("FiveDataDeleteCategoryCode", New Object() {csn, categoryStr}, Me.FiveDataDeleteCategoryCodeOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataDeleteCategoryCodeOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, a failed asynchronous deletion goes unnoticed.
            If (Not (Me.FiveDataDeleteCategoryCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The error, if any, travels in the event args rather than being thrown, so
                ' handlers must check it.
                RaiseEvent FiveDataDeleteCategoryCodeCompleted(Me, New FiveDataDeleteCategoryCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataUpdateCategoryCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataUpdateCategoryCode(ByVal csn As Integer, ByVal categoryStr As String) As String
            ' This has the same wire shape as the add and delete operations for category codes:
            ' csn plus one string. Only the operation name differs.
            Dim results() As Object = Me.Invoke("FiveDataUpdateCategoryCode", New Object() {csn, categoryStr})
            ' Slot zero holds the service's reply to the update, cast to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataUpdateCategoryCodeAsync(ByVal csn As Integer, ByVal categoryStr As String)
            ' This passes Nothing as userState, so the update cannot be cancelled on its own
            ' through CancelAsync.
            Me.FiveDataUpdateCategoryCodeAsync(csn, categoryStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataUpdateCategoryCodeAsync(ByVal csn As Integer, ByVal categoryStr As String, ByVal userState As Object)
            If (Me.FiveDataUpdateCategoryCodeOperationCompleted Is Nothing) Then
                ' The delegate is cached in this field, so the same callback instance serves every
                ' asynchronous update.
                Me.FiveDataUpdateCategoryCodeOperationCompleted = AddressOf Me.OnFiveDataUpdateCategoryCodeOperationCompleted
            End If
            ' The operation name and the argument order, csn then categoryStr, must agree with
            ' FiveDataUpdateCategoryCode above.
            Me.InvokeAsync("FiveDataUpdateCategoryCode", New Object() {csn, categoryStr}, Me.FiveDataUpdateCategoryCodeOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataUpdateCategoryCodeOperationCompleted(ByVal arg As Object)
            ' This checks the handlers of the update-completed event and skips raising it when the
            ' list is empty.
            If (Not (Me.FiveDataUpdateCategoryCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive this client as sender, so one handler can serve several
                ' instances of this class.
                RaiseEvent FiveDataUpdateCategoryCodeCompleted(Me, New FiveDataUpdateCategoryCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataAddCategoryCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataAddCategoryCode(ByVal csn As Integer, ByVal categoryStr As String) As String
            ' Invoke serializes the two values into the wrapped request element and sends them
            ' with the SOAP action from the attribute above.
            Dim results() As Object = Me.Invoke("FiveDataAddCategoryCode", New Object() {csn, categoryStr})
            ' If the service sends no value back, the cast yields Nothing, so callers should allow
            ' for it.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataAddCategoryCodeAsync(ByVal csn As Integer, ByVal categoryStr As String)
            ' This short overload forwards Nothing as the fourth argument of the full one.
            Me.FiveDataAddCategoryCodeAsync(csn, categoryStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataAddCategoryCodeAsync(ByVal csn As Integer, ByVal categoryStr As String, ByVal userState As Object)
            If (Me.FiveDataAddCategoryCodeOperationCompleted Is Nothing) Then
                ' The callback is created on the first asynchronous add only.
                Me.FiveDataAddCategoryCodeOperationCompleted = AddressOf Me.OnFiveDataAddCategoryCodeOperationCompleted
            End If
            ' The call returns at once. The outcome arrives later through the add-completed event.
            Me.InvokeAsync("FiveDataAddCategoryCode", New Object() {csn, categoryStr}, Me.FiveDataAddCategoryCodeOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataAddCategoryCodeOperationCompleted(ByVal arg As Object)
            ' Without subscribers, the reply to the add is thrown away.
            If (Not (Me.FiveDataAddCategoryCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is passed back unchanged, so a caller can attach the item being added
                ' and find it in the handler.
                RaiseEvent FiveDataAddCategoryCodeCompleted(Me, New FiveDataAddCategoryCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataContractSearch", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataContractSearch(ByVal csn As Integer, ByVal projName As String, ByVal bladeModel As String) As String
            ' Three values go out in the order csn, projName, bladeModel. With csn 2, projName "P"
            ' and bladeModel "B", the array is {2, "P", "B"}. Swapping the two strings here would
            ' still compile but would send each value under the other's element.
            Dim results() As Object = Me.Invoke("FiveDataContractSearch", New Object() {csn, projName, bladeModel})
            ' Only one value is returned, even though three are sent, and it is read from slot
            ' zero.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataContractSearchAsync(ByVal csn As Integer, ByVal projName As String, ByVal bladeModel As String)
            ' The fourth argument, Nothing, becomes the userState of the full overload.
            Me.FiveDataContractSearchAsync(csn, projName, bladeModel, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataContractSearchAsync(ByVal csn As Integer, ByVal projName As String, ByVal bladeModel As String, ByVal userState As Object)
            If (Me.FiveDataContractSearchOperationCompleted Is Nothing) Then
                ' The cached delegate is shared by all asynchronous contract searches on this
                ' instance.
                Me.FiveDataContractSearchOperationCompleted = AddressOf Me.OnFiveDataContractSearchOperationCompleted
            End If
            ' The array must keep the same three-value order as the blocking
            ' FiveDataContractSearch, or the server receives mismatched fields.
            Me.InvokeAsync("FiveDataContractSearch", New Object() {csn, projName, bladeModel}, Me.FiveDataContractSearchOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataContractSearchOperationCompleted(ByVal arg As Object)
            ' The contract-search result is delivered only if a handler is attached.
            If (Not (Me.FiveDataContractSearchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A cancelled search still raises the event, with Cancelled set to true.
                RaiseEvent FiveDataContractSearchCompleted(Me, New FiveDataContractSearchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataContractDelete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataContractDelete(ByVal csn As Integer, ByVal contractStr As String) As String
            ' contractStr is sent as a single string. How its fields are laid out inside it is
            ' agreed between caller and service.
            Dim results() As Object = Me.Invoke("FiveDataContractDelete", New Object() {csn, contractStr})
            ' The delete reply string is returned exactly as received.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataContractDeleteAsync(ByVal csn As Integer, ByVal contractStr As String)
            ' This overload carries no state object, so handlers cannot link the reply to a
            ' specific contract.
            Me.FiveDataContractDeleteAsync(csn, contractStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataContractDeleteAsync(ByVal csn As Integer, ByVal contractStr As String, ByVal userState As Object)
            If (Me.FiveDataContractDeleteOperationCompleted Is Nothing) Then
                ' The first asynchronous delete creates the delegate, and later deletes reuse it.
                Me.FiveDataContractDeleteOperationCompleted = AddressOf Me.OnFiveDataContractDeleteOperationCompleted
            End If
            ' When a userState is supplied, it must not match another pending request on this
            ' instance.
            Me.InvokeAsync("FiveDataContractDelete", New Object() {csn, contractStr}, Me.FiveDataContractDeleteOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataContractDeleteOperationCompleted(ByVal arg As Object)
            ' No handler means the deletion result is dropped.
            If (Not (Me.FiveDataContractDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results array is wrapped without being inspected, so the typed args
                ' decide how the string is read from it.
                RaiseEvent FiveDataContractDeleteCompleted(Me, New FiveDataContractDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataContractUpdate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataContractUpdate(ByVal csn As Integer, ByVal contractStr As String) As String
            ' This has the same two-value request as contract delete and add, with csn first and
            ' contractStr second.
            Dim results() As Object = Me.Invoke("FiveDataContractUpdate", New Object() {csn, contractStr})
            ' Slot zero holds the update reply, cast to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataContractUpdateAsync(ByVal csn As Integer, ByVal contractStr As String)
            ' This forwards with Nothing as the state object.
            Me.FiveDataContractUpdateAsync(csn, contractStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataContractUpdateAsync(ByVal csn As Integer, ByVal contractStr As String, ByVal userState As Object)
            If (Me.FiveDataContractUpdateOperationCompleted Is Nothing) Then
                ' The delegate is created once and cached, so a later asynchronous update reuses
                ' it.
                Me.FiveDataContractUpdateOperationCompleted = AddressOf Me.OnFiveDataContractUpdateOperationCompleted
            End If
            ' The operation name must stay in line with FiveDataContractUpdate, because
            ' InvokeAsync resolves the SOAP settings from it.
            Me.InvokeAsync("FiveDataContractUpdate", New Object() {csn, contractStr}, Me.FiveDataContractUpdateOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataContractUpdateOperationCompleted(ByVal arg As Object)
            ' Raising the event is skipped when nothing is subscribed.
            If (Not (Me.FiveDataContractUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors from the asynchronous update travel in the args rather than being thrown.
                RaiseEvent FiveDataContractUpdateCompleted(Me, New FiveDataContractUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataContractAdd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataContractAdd(ByVal csn As Integer, ByVal contractStr As String) As String
            ' The call blocks until the service replies to the add request.
            Dim results() As Object = Me.Invoke("FiveDataContractAdd", New Object() {csn, contractStr})
            ' The reply is returned as a string, and a missing value gives Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataContractAddAsync(ByVal csn As Integer, ByVal contractStr As String)
            ' The short form passes Nothing as userState.
            Me.FiveDataContractAddAsync(csn, contractStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataContractAddAsync(ByVal csn As Integer, ByVal contractStr As String, ByVal userState As Object)
            If (Me.FiveDataContractAddOperationCompleted Is Nothing) Then
                ' The cached callback is used by every asynchronous contract add on this client.
                Me.FiveDataContractAddOperationCompleted = AddressOf Me.OnFiveDataContractAddOperationCompleted
            End If
            ' The request carries csn and contractStr in the same order as the blocking add.
            Me.InvokeAsync("FiveDataContractAdd", New Object() {csn, contractStr}, Me.FiveDataContractAddOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataContractAddOperationCompleted(ByVal arg As Object)
            ' Without a handler on the add-completed event, the reply is lost.
            If (Not (Me.FiveDataContractAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The sender is this client, and UserState is whatever the caller supplied to the
                ' full Async overload.
                RaiseEvent FiveDataContractAddCompleted(Me, New FiveDataContractAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataYearReportSearch", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataYearReportSearch(ByVal csn As Integer, ByVal projName As String, ByVal bladeModel As String, ByVal yearStr As String) As String
            ' Four values go out: csn, projName, bladeModel and yearStr, in that order. This is
            ' the contract search request with yearStr added as a fourth element.
            Dim results() As Object = Me.Invoke("FiveDataYearReportSearch", New Object() {csn, projName, bladeModel, yearStr})
            ' One string comes back in slot zero, regardless of the four inputs.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataYearReportSearchAsync(ByVal csn As Integer, ByVal projName As String, ByVal bladeModel As String, ByVal yearStr As String)
            ' This fills the fifth parameter, userState, with Nothing.
            Me.FiveDataYearReportSearchAsync(csn, projName, bladeModel, yearStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataYearReportSearchAsync(ByVal csn As Integer, ByVal projName As String, ByVal bladeModel As String, ByVal yearStr As String, ByVal userState As Object)
            If (Me.FiveDataYearReportSearchOperationCompleted Is Nothing) Then
                ' The delegate is built on first use and stored for later year-report searches.
                Me.FiveDataYearReportSearchOperationCompleted = AddressOf Me.OnFiveDataYearReportSearchOperationCompleted
            End If
            ' The argument array must list the four values in the same order as
            ' FiveDataYearReportSearch, or the service receives mismatched fields.
            Me.InvokeAsync("FiveDataYearReportSearch", New Object() {csn, projName, bladeModel, yearStr}, Me.FiveDataYearReportSearchOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataYearReportSearchOperationCompleted(ByVal arg As Object)
            ' The year-report search result is raised only when a handler exists.
            If (Not (Me.FiveDataYearReportSearchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers get the results, error, cancellation flag and state together, and
                ' should check Error first.
                RaiseEvent FiveDataYearReportSearchCompleted(Me, New FiveDataYearReportSearchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataYearReportDelete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataYearReportDelete(ByVal csn As Integer, ByVal yearReportStr As String) As String
            ' yearReportStr is passed as a single string next to csn.
            Dim results() As Object = Me.Invoke("FiveDataYearReportDelete", New Object() {csn, yearReportStr})
            ' The delete reply is returned as a string, or Nothing when no value comes back.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataYearReportDeleteAsync(ByVal csn As Integer, ByVal yearReportStr As String)
            ' With no state object, overlapping deletions cannot be told apart in the handler.
            Me.FiveDataYearReportDeleteAsync(csn, yearReportStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataYearReportDeleteAsync(ByVal csn As Integer, ByVal yearReportStr As String, ByVal userState As Object)
            If (Me.FiveDataYearReportDeleteOperationCompleted Is Nothing) Then
                ' The callback delegate is created once and reused by later year-report deletions.
                Me.FiveDataYearReportDeleteOperationCompleted = AddressOf Me.OnFiveDataYearReportDeleteOperationCompleted
            End If
            ' The request is tagged with userState so the completion can be matched to it.
            Me.InvokeAsync("FiveDataYearReportDelete", New Object() {csn, yearReportStr}, Me.FiveDataYearReportDeleteOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataYearReportDeleteOperationCompleted(ByVal arg As Object)
            ' No subscriber means the deletion outcome is discarded.
            If (Not (Me.FiveDataYearReportDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The library's completion record is converted into the typed args of this
                ' operation's event.
                RaiseEvent FiveDataYearReportDeleteCompleted(Me, New FiveDataYearReportDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataYearReportModify", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataYearReportModify(ByVal csn As Integer, ByVal yearReportStr As String) As String
            ' The modify call sends the same two-value shape as delete: csn and yearReportStr.
            Dim results() As Object = Me.Invoke("FiveDataYearReportModify", New Object() {csn, yearReportStr})
            ' Slot zero holds the service's reply to the modification.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataYearReportModifyAsync(ByVal csn As Integer, ByVal yearReportStr As String)
            ' This forwards with Nothing as userState.
            Me.FiveDataYearReportModifyAsync(csn, yearReportStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataYearReportModifyAsync(ByVal csn As Integer, ByVal yearReportStr As String, ByVal userState As Object)
            If (Me.FiveDataYearReportModifyOperationCompleted Is Nothing) Then
                ' The delegate for year-report modification is cached in this field on first use.
                Me.FiveDataYearReportModifyOperationCompleted = AddressOf Me.OnFiveDataYearReportModifyOperationCompleted
            End If
            ' The call returns at once, and the reply arrives through the modify-completed event.
            Me.InvokeAsync("FiveDataYearReportModify", New Object() {csn, yearReportStr}, Me.FiveDataYearReportModifyOperationCompleted, userState)
        End Sub
        
        Private Overloads Sub OnFiveDataYearReportModifyOperationCompleted(ByVal arg As Object)
            ' The event is raised only if a handler is attached.
            If (Not (Me.FiveDataYearReportModifyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As in the other callbacks, a server fault is delivered in Error rather than
                ' being thrown to the caller.
                RaiseEvent FiveDataYearReportModifyCompleted(Me, New FiveDataYearReportModifyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
