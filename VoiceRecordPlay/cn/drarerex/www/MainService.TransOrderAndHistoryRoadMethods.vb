' Exposes thirteen remote SOAP operations, each as a blocking call and as an event-based
' asynchronous call, all taking an Integer csn first and all returning one String. A blocking call
' passes the operation name and a positional argument array to the base protocol's Invoke, which
' sends the request, waits for the reply and hands back an array whose first element is the
' returned string. An asynchronous call first caches a completion delegate in a field kept for
' that operation alone, then starts InvokeAsync with it. When the exchange ends, that delegate
' turns the base class's InvokeCompletedEventArgs into the operation's own completed event, but
' only if a handler is attached. The short async overloads just forward to the long ones with a
' Nothing user state, so the caching and the dispatch live in one place per operation.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www
    
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Binds the call to a document/literal SOAP message: the first argument becomes the
        ''' SOAPAction header, and with the Wrapped style the parameters travel as child elements of
        ''' a RoadOrdersModify element in the request namespace, the reply being read from the
        ''' response namespace. Renaming a parameter renames its XML element, so the server would no
        ''' longer match it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RoadOrdersModify", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RoadOrdersModify(ByVal csn As Integer, ByVal roadOrderStr As String, ByVal avoideZoneListStr As String) As String
            ' Invoke finds the operation's metadata by this string among the proxy type's methods,
            ' so it must stay equal to the method name. The array is serialized by position, so
            ' its order must follow the parameter list. The call blocks until the reply arrives
            ' and throws on a SOAP fault or a transport failure instead of returning.
            Dim results() As Object = Me.Invoke("RoadOrdersModify", New Object() {csn, roadOrderStr, avoideZoneListStr})
            ' Index 0 holds the operation's return value, and nothing else is expected because no
            ' parameter is ByRef. A nil reply yields Nothing, which the cast passes on unchanged.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RoadOrdersModifyAsync(ByVal csn As Integer, ByVal roadOrderStr As String, ByVal avoideZoneListStr As String)
            ' With Nothing as the user state, a handler cannot tell overlapping RoadOrdersModify
            ' calls apart by their state.
            Me.RoadOrdersModifyAsync(csn, roadOrderStr, avoideZoneListStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Every asynchronous RoadOrdersModify request funnels into this overload, which owns the
        ''' delegate caching and the dispatch.
        ''' </summary>
        Public Overloads Sub RoadOrdersModifyAsync(ByVal csn As Integer, ByVal roadOrderStr As String, ByVal avoideZoneListStr As String, ByVal userState As Object)
            ' The callback delegate is built on first use and kept in the field, so later calls
            ' reuse the same instance instead of allocating a new one each time.
            If (Me.RoadOrdersModifyOperationCompleted Is Nothing) Then
                Me.RoadOrdersModifyOperationCompleted = AddressOf Me.OnRoadOrdersModifyOperationCompleted
            End If
            ' InvokeAsync returns at once. When the exchange ends, the base class calls the cached
            ' delegate with an InvokeCompletedEventArgs, posted to the synchronization context
            ' that was current when this method ran, such as the UI thread in a Windows Forms app.
            ' userState comes back unchanged in the event, and it is also the key the base class's
            ' CancelAsync takes to abort this call.
            Me.InvokeAsync("RoadOrdersModify", New Object() {csn, roadOrderStr, avoideZoneListStr}, Me.RoadOrdersModifyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each finished asynchronous RoadOrdersModify call. arg is the
        ''' InvokeCompletedEventArgs built by InvokeAsync, which is why the cast below matches.
        ''' </summary>
        Private Sub OnRoadOrdersModifyOperationCompleted(ByVal arg As Object)
            ' RoadOrdersModifyCompletedEvent is the hidden delegate field Visual Basic generates
            ' for the RoadOrdersModifyCompleted event. When no handler is attached, the result is
            ' dropped without building an event-args object.
            If (Not (Me.RoadOrdersModifyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error and Cancelled are forwarded as they are, so a server fault or a
                ' network failure reaches handlers through Error instead of being thrown.
                RaiseEvent RoadOrdersModifyCompleted(Me, New RoadOrdersModifyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same document/literal binding as RoadOrdersModify but with its own SOAPAction,
        ''' so the server dispatches on RoadOrdersDelete. Only csn and roadOrderStr are sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RoadOrdersDelete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RoadOrdersDelete(ByVal csn As Integer, ByVal roadOrderStr As String) As String
            ' This blocks the calling thread for the whole round trip, so calling it from a UI
            ' thread freezes the window until the reply arrives or the base class's Timeout
            ' expires.
            Dim results() As Object = Me.Invoke("RoadOrdersDelete", New Object() {csn, roadOrderStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RoadOrdersDeleteAsync(ByVal csn As Integer, ByVal roadOrderStr As String)
            ' Forwards to the full overload with no user state attached.
            Me.RoadOrdersDeleteAsync(csn, roadOrderStr, Nothing)
        End Sub
        
        Public Overloads Sub RoadOrdersDeleteAsync(ByVal csn As Integer, ByVal roadOrderStr As String, ByVal userState As Object)
            ' Each operation has its own cached delegate, so RoadOrdersDelete completions never
            ' reach the RoadOrdersModify handler.
            If (Me.RoadOrdersDeleteOperationCompleted Is Nothing) Then
                Me.RoadOrdersDeleteOperationCompleted = AddressOf Me.OnRoadOrdersDeleteOperationCompleted
            End If
            ' Several RoadOrdersDelete calls may be in flight at once, and each completion can be
            ' matched back to its caller only through the userState given here.
            Me.InvokeAsync("RoadOrdersDelete", New Object() {csn, roadOrderStr}, Me.RoadOrdersDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnRoadOrdersDeleteOperationCompleted(ByVal arg As Object)
            ' Skips the allocation of event args when nothing is subscribed to
            ' RoadOrdersDeleteCompleted.
            If (Not (Me.RoadOrdersDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The reply string stays inside invokeArgs.Results, and
                ' RoadOrdersDeleteCompletedEventArgs carries it to the handler together with the
                ' error and cancellation flags.
                RaiseEvent RoadOrdersDeleteCompleted(Me, New RoadOrdersDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends two ULong values after the id string, which the serializer writes as
        ''' xs:unsignedLong. Nothing here checks that stUlong is below etUlong; both pass through
        ''' untouched.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDriversWorkLogByTidList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDriversWorkLogByTidList(ByVal csn As Integer, ByVal tidList As String, ByVal stUlong As ULong, ByVal etUlong As ULong) As String
            ' tidList is one string, so any list inside it must already be formatted by the
            ' caller; the proxy sends it as a single text element. The four-element array keeps
            ' the order csn, tidList, stUlong, etUlong.
            Dim results() As Object = Me.Invoke("GetDriversWorkLogByTidList", New Object() {csn, tidList, stUlong, etUlong})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetDriversWorkLogByTidListAsync(ByVal csn As Integer, ByVal tidList As String, ByVal stUlong As ULong, ByVal etUlong As ULong)
            ' Forwards with a Nothing state; the two ULong bounds are passed through exactly as
            ' given.
            Me.GetDriversWorkLogByTidListAsync(csn, tidList, stUlong, etUlong, Nothing)
        End Sub
        
        Public Overloads Sub GetDriversWorkLogByTidListAsync(ByVal csn As Integer, ByVal tidList As String, ByVal stUlong As ULong, ByVal etUlong As ULong, ByVal userState As Object)
            ' Builds the GetDriversWorkLogByTidList completion delegate only on the first
            ' asynchronous request.
            If (Me.GetDriversWorkLogByTidListOperationCompleted Is Nothing) Then
                Me.GetDriversWorkLogByTidListOperationCompleted = AddressOf Me.OnGetDriversWorkLogByTidListOperationCompleted
            End If
            ' The argument order here must match the synchronous call's array so that both paths
            ' send the same message.
            Me.InvokeAsync("GetDriversWorkLogByTidList", New Object() {csn, tidList, stUlong, etUlong}, Me.GetDriversWorkLogByTidListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDriversWorkLogByTidListOperationCompleted(ByVal arg As Object)
            ' Tests the Visual Basic backing field of GetDriversWorkLogByTidListCompleted, which
            ' is Nothing until a handler is added.
            If (Not (Me.GetDriversWorkLogByTidListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Any exception from the remote call is delivered here in invokeArgs.Error, and
                ' Cancelled is set when the call was aborted through CancelAsync.
                RaiseEvent GetDriversWorkLogByTidListCompleted(Me, New GetDriversWorkLogByTidListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has the same shape as GetDriversWorkLogByTidList, except the second argument is
        ''' driverNameList, sent as the element of that name under a different SOAPAction.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDriversWorkLogByDriver", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDriversWorkLogByDriver(ByVal csn As Integer, ByVal driverNameList As String, ByVal stUlong As ULong, ByVal etUlong As ULong) As String
            ' driverNameList is forwarded verbatim. The proxy neither splits nor trims it, so its
            ' format is entirely the caller's.
            Dim results() As Object = Me.Invoke("GetDriversWorkLogByDriver", New Object() {csn, driverNameList, stUlong, etUlong})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetDriversWorkLogByDriverAsync(ByVal csn As Integer, ByVal driverNameList As String, ByVal stUlong As ULong, ByVal etUlong As ULong)
            ' Shorthand overload that leaves the user state empty.
            Me.GetDriversWorkLogByDriverAsync(csn, driverNameList, stUlong, etUlong, Nothing)
        End Sub
        
        Public Overloads Sub GetDriversWorkLogByDriverAsync(ByVal csn As Integer, ByVal driverNameList As String, ByVal stUlong As ULong, ByVal etUlong As ULong, ByVal userState As Object)
            If (Me.GetDriversWorkLogByDriverOperationCompleted Is Nothing) Then
                ' Caches the handler for GetDriversWorkLogByDriver so repeated requests share one
                ' delegate.
                Me.GetDriversWorkLogByDriverOperationCompleted = AddressOf Me.OnGetDriversWorkLogByDriverOperationCompleted
            End If
            ' Starts the request without waiting; the reply later arrives through
            ' OnGetDriversWorkLogByDriverOperationCompleted.
            Me.InvokeAsync("GetDriversWorkLogByDriver", New Object() {csn, driverNameList, stUlong, etUlong}, Me.GetDriversWorkLogByDriverOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDriversWorkLogByDriverOperationCompleted(ByVal arg As Object)
            ' Drops the completion silently when GetDriversWorkLogByDriverCompleted has no
            ' subscribers.
            If (Not (Me.GetDriversWorkLogByDriverCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the base class's outcome in the operation-specific args type so handlers
                ' receive a typed event for this call alone.
                RaiseEvent GetDriversWorkLogByDriverCompleted(Me, New GetDriversWorkLogByDriverCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes two Integers, csn and ordersn, and returns the reply string for that pair.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TransOrdersQueryByRoadOrdersn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TransOrdersQueryByRoadOrdersn(ByVal csn As Integer, ByVal ordersn As Integer) As String
            ' Both values are boxed Integers in the array and are written as xs:int elements in
            ' parameter order.
            Dim results() As Object = Me.Invoke("TransOrdersQueryByRoadOrdersn", New Object() {csn, ordersn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TransOrdersQueryByRoadOrdersnAsync(ByVal csn As Integer, ByVal ordersn As Integer)
            ' Passes Nothing as the state, so handlers cannot tell concurrent queries for
            ' different ordersn values apart by state.
            Me.TransOrdersQueryByRoadOrdersnAsync(csn, ordersn, Nothing)
        End Sub
        
        Public Overloads Sub TransOrdersQueryByRoadOrdersnAsync(ByVal csn As Integer, ByVal ordersn As Integer, ByVal userState As Object)
            ' The delegate for TransOrdersQueryByRoadOrdersn is created once and reused
            ' afterwards.
            If (Me.TransOrdersQueryByRoadOrdersnOperationCompleted Is Nothing) Then
                Me.TransOrdersQueryByRoadOrdersnOperationCompleted = AddressOf Me.OnTransOrdersQueryByRoadOrdersnOperationCompleted
            End If
            ' Control returns to the caller immediately, and the completion is posted back to the
            ' caller's synchronization context.
            Me.InvokeAsync("TransOrdersQueryByRoadOrdersn", New Object() {csn, ordersn}, Me.TransOrdersQueryByRoadOrdersnOperationCompleted, userState)
        End Sub
        
        Private Sub OnTransOrdersQueryByRoadOrdersnOperationCompleted(ByVal arg As Object)
            ' Avoids building TransOrdersQueryByRoadOrdersnCompletedEventArgs when no one listens.
            If (Not (Me.TransOrdersQueryByRoadOrdersnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args pass Results through as the raw object array from the base class, with
                ' the same index-0 reply the synchronous path reads.
                RaiseEvent TransOrdersQueryByRoadOrdersnCompleted(Me, New TransOrdersQueryByRoadOrdersnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' startTime and endTime are Doubles, serialized as xs:double. No conversion from dates
        ''' happens in this proxy, so callers supply the numbers in whatever unit the service
        ''' expects.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TransOrdersQueryByDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TransOrdersQueryByDate(ByVal csn As Integer, ByVal startTime As Double, ByVal endTime As Double) As String
            ' The three values go out in the order csn, startTime, endTime. Swapping the two times
            ' here would silently send a reversed range.
            Dim results() As Object = Me.Invoke("TransOrdersQueryByDate", New Object() {csn, startTime, endTime})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TransOrdersQueryByDateAsync(ByVal csn As Integer, ByVal startTime As Double, ByVal endTime As Double)
            ' Convenience form with no user state for TransOrdersQueryByDate.
            Me.TransOrdersQueryByDateAsync(csn, startTime, endTime, Nothing)
        End Sub
        
        Public Overloads Sub TransOrdersQueryByDateAsync(ByVal csn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal userState As Object)
            ' Lazily binds the completion callback for the date query.
            If (Me.TransOrdersQueryByDateOperationCompleted Is Nothing) Then
                Me.TransOrdersQueryByDateOperationCompleted = AddressOf Me.OnTransOrdersQueryByDateOperationCompleted
            End If
            ' The doubles are boxed into the array unchanged; no rounding or range check is done
            ' before sending.
            Me.InvokeAsync("TransOrdersQueryByDate", New Object() {csn, startTime, endTime}, Me.TransOrdersQueryByDateOperationCompleted, userState)
        End Sub
        
        Private Sub OnTransOrdersQueryByDateOperationCompleted(ByVal arg As Object)
            ' Fires TransOrdersQueryByDateCompleted only when a handler exists.
            If (Not (Me.TransOrdersQueryByDateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A fault or timeout surfaces in invokeArgs.Error and is handed to the handler,
                ' not thrown on this thread.
                RaiseEvent TransOrdersQueryByDateCompleted(Me, New TransOrdersQueryByDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Extends the date query with a trailing Integer roadsn, which the wrapped message sends
        ''' as a fourth element after the two Doubles.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TransOrdersQueryByDateRoad", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TransOrdersQueryByDateRoad(ByVal csn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal roadsn As Integer) As String
            ' roadsn must stay last in the array to line up with the fourth parameter that the
            ' serializer reads by position.
            Dim results() As Object = Me.Invoke("TransOrdersQueryByDateRoad", New Object() {csn, startTime, endTime, roadsn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TransOrdersQueryByDateRoadAsync(ByVal csn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal roadsn As Integer)
            ' Forwards all four query values with an empty state.
            Me.TransOrdersQueryByDateRoadAsync(csn, startTime, endTime, roadsn, Nothing)
        End Sub
        
        Public Overloads Sub TransOrdersQueryByDateRoadAsync(ByVal csn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal roadsn As Integer, ByVal userState As Object)
            ' Keeps a delegate dedicated to TransOrdersQueryByDateRoad completions.
            If (Me.TransOrdersQueryByDateRoadOperationCompleted Is Nothing) Then
                Me.TransOrdersQueryByDateRoadOperationCompleted = AddressOf Me.OnTransOrdersQueryByDateRoadOperationCompleted
            End If
            ' Same four-value order as the blocking call, so both paths produce identical
            ' requests.
            Me.InvokeAsync("TransOrdersQueryByDateRoad", New Object() {csn, startTime, endTime, roadsn}, Me.TransOrdersQueryByDateRoadOperationCompleted, userState)
        End Sub
        
        Private Sub OnTransOrdersQueryByDateRoadOperationCompleted(ByVal arg As Object)
            ' No allocation or event when TransOrdersQueryByDateRoadCompleted has no handlers.
            If (Not (Me.TransOrdersQueryByDateRoadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the outcome, including any error or cancellation, to the event in one args
                ' object.
                RaiseEvent TransOrdersQueryByDateRoadCompleted(Me, New TransOrdersQueryByDateRoadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The only operation here whose request carries csn alone.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TransOrdersVehicleState", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TransOrdersVehicleState(ByVal csn As Integer) As String
            ' A one-element array, because the message wraps a single child element.
            Dim results() As Object = Me.Invoke("TransOrdersVehicleState", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TransOrdersVehicleStateAsync(ByVal csn As Integer)
            ' Starts the single-argument request with no caller state.
            Me.TransOrdersVehicleStateAsync(csn, Nothing)
        End Sub
        
        Public Overloads Sub TransOrdersVehicleStateAsync(ByVal csn As Integer, ByVal userState As Object)
            ' Reuses the stored delegate on every later TransOrdersVehicleState request.
            If (Me.TransOrdersVehicleStateOperationCompleted Is Nothing) Then
                Me.TransOrdersVehicleStateOperationCompleted = AddressOf Me.OnTransOrdersVehicleStateOperationCompleted
            End If
            ' Runs on a background request, and the completion is marshalled to the context
            ' captured at this call.
            Me.InvokeAsync("TransOrdersVehicleState", New Object() {csn}, Me.TransOrdersVehicleStateOperationCompleted, userState)
        End Sub
        
        Private Sub OnTransOrdersVehicleStateOperationCompleted(ByVal arg As Object)
            ' Without a subscriber to TransOrdersVehicleStateCompleted, the finished call is
            ' ignored.
            If (Not (Me.TransOrdersVehicleStateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the four fields of the base args into the operation's own args type.
                RaiseEvent TransOrdersVehicleStateCompleted(Me, New TransOrdersVehicleStateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' sortRule is sent as a plain Integer. The proxy does not restrict it to any set of
        ''' values, so an out-of-range number reaches the server as is.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HistoryRoadinfoByRoadName", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HistoryRoadinfoByRoadName(ByVal csn As Integer, ByVal roadName As String, ByVal sortRule As Integer) As String
            ' roadName and sortRule follow csn in declaration order inside the wrapped request.
            Dim results() As Object = Me.Invoke("HistoryRoadinfoByRoadName", New Object() {csn, roadName, sortRule})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HistoryRoadinfoByRoadNameAsync(ByVal csn As Integer, ByVal roadName As String, ByVal sortRule As Integer)
            ' Empty-state overload for HistoryRoadinfoByRoadName.
            Me.HistoryRoadinfoByRoadNameAsync(csn, roadName, sortRule, Nothing)
        End Sub
        
        Public Overloads Sub HistoryRoadinfoByRoadNameAsync(ByVal csn As Integer, ByVal roadName As String, ByVal sortRule As Integer, ByVal userState As Object)
            ' Creates the HistoryRoadinfoByRoadName callback only when it has not yet been set.
            If (Me.HistoryRoadinfoByRoadNameOperationCompleted Is Nothing) Then
                Me.HistoryRoadinfoByRoadNameOperationCompleted = AddressOf Me.OnHistoryRoadinfoByRoadNameOperationCompleted
            End If
            ' The reply string is not returned here; it comes later inside the completed event's
            ' results.
            Me.InvokeAsync("HistoryRoadinfoByRoadName", New Object() {csn, roadName, sortRule}, Me.HistoryRoadinfoByRoadNameOperationCompleted, userState)
        End Sub
        
        Private Sub OnHistoryRoadinfoByRoadNameOperationCompleted(ByVal arg As Object)
            ' Tests the generated backing field of HistoryRoadinfoByRoadNameCompleted for
            ' subscribers.
            If (Not (Me.HistoryRoadinfoByRoadNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards results, error, cancellation flag and state in one event for this
                ' query.
                RaiseEvent HistoryRoadinfoByRoadNameCompleted(Me, New HistoryRoadinfoByRoadNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends two strings and a sort Integer. departure and destination become separate XML
        ''' elements, so their order matters only to the positional array, not to the element names.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HistoryRoadinfoByDepDest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HistoryRoadinfoByDepDest(ByVal csn As Integer, ByVal departure As String, ByVal destination As String, ByVal sortRule As Integer) As String
            ' The array order csn, departure, destination, sortRule mirrors the parameter list
            ' that the serializer walks.
            Dim results() As Object = Me.Invoke("HistoryRoadinfoByDepDest", New Object() {csn, departure, destination, sortRule})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HistoryRoadinfoByDepDestAsync(ByVal csn As Integer, ByVal departure As String, ByVal destination As String, ByVal sortRule As Integer)
            ' Calls the full overload with Nothing for userState.
            Me.HistoryRoadinfoByDepDestAsync(csn, departure, destination, sortRule, Nothing)
        End Sub
        
        Public Overloads Sub HistoryRoadinfoByDepDestAsync(ByVal csn As Integer, ByVal departure As String, ByVal destination As String, ByVal sortRule As Integer, ByVal userState As Object)
            ' Lazily assigns the delegate used for HistoryRoadinfoByDepDest completions.
            If (Me.HistoryRoadinfoByDepDestOperationCompleted Is Nothing) Then
                Me.HistoryRoadinfoByDepDestOperationCompleted = AddressOf Me.OnHistoryRoadinfoByDepDestOperationCompleted
            End If
            ' Non-blocking dispatch; a thrown fault is captured into the completion args instead
            ' of escaping this method.
            Me.InvokeAsync("HistoryRoadinfoByDepDest", New Object() {csn, departure, destination, sortRule}, Me.HistoryRoadinfoByDepDestOperationCompleted, userState)
        End Sub
        
        Private Sub OnHistoryRoadinfoByDepDestOperationCompleted(ByVal arg As Object)
            ' HistoryRoadinfoByDepDestCompleted gets raised only when a handler is registered.
            If (Not (Me.HistoryRoadinfoByDepDestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args give handlers the same index-0 reply that the synchronous method
                ' returns.
                RaiseEvent HistoryRoadinfoByDepDestCompleted(Me, New HistoryRoadinfoByDepDestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the departure and destination names plus an Integer vt, four values in all, and
        ''' sends them in that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HistoryRoadinfoListNoData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HistoryRoadinfoListNoData(ByVal csn As Integer, ByVal departureName As String, ByVal destinationsName As String, ByVal vt As Integer) As String
            ' Unlike HistoryRoadinfoByDepDest, the fourth element here is named vt, so the two
            ' operations are not interchangeable even though their argument types match.
            Dim results() As Object = Me.Invoke("HistoryRoadinfoListNoData", New Object() {csn, departureName, destinationsName, vt})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HistoryRoadinfoListNoDataAsync(ByVal csn As Integer, ByVal departureName As String, ByVal destinationsName As String, ByVal vt As Integer)
            ' Forwards the four values with no state object.
            Me.HistoryRoadinfoListNoDataAsync(csn, departureName, destinationsName, vt, Nothing)
        End Sub
        
        Public Overloads Sub HistoryRoadinfoListNoDataAsync(ByVal csn As Integer, ByVal departureName As String, ByVal destinationsName As String, ByVal vt As Integer, ByVal userState As Object)
            ' Holds one delegate for every HistoryRoadinfoListNoData completion.
            If (Me.HistoryRoadinfoListNoDataOperationCompleted Is Nothing) Then
                Me.HistoryRoadinfoListNoDataOperationCompleted = AddressOf Me.OnHistoryRoadinfoListNoDataOperationCompleted
            End If
            ' Keeps the same four-element order as the synchronous call.
            Me.InvokeAsync("HistoryRoadinfoListNoData", New Object() {csn, departureName, destinationsName, vt}, Me.HistoryRoadinfoListNoDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnHistoryRoadinfoListNoDataOperationCompleted(ByVal arg As Object)
            ' Ignores the completion when HistoryRoadinfoListNoDataCompleted has no listeners.
            If (Not (Me.HistoryRoadinfoListNoDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the outcome on as HistoryRoadinfoListNoDataCompletedEventArgs.
                RaiseEvent HistoryRoadinfoListNoDataCompleted(Me, New HistoryRoadinfoListNoDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Looks up by a single Integer sn next to csn; the signature matches
        ''' HistoryRoadinfoDeleteBySn, and only the SOAPAction and operation name tell the two
        ''' apart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HistoryRoadinfoBySn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HistoryRoadinfoBySn(ByVal csn As Integer, ByVal sn As Integer) As String
            ' Passing the wrong operation string here while keeping these arguments would send a
            ' well-formed request to a different server action, so the string must match this
            ' method.
            Dim results() As Object = Me.Invoke("HistoryRoadinfoBySn", New Object() {csn, sn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HistoryRoadinfoBySnAsync(ByVal csn As Integer, ByVal sn As Integer)
            ' Empty-state overload for HistoryRoadinfoBySn.
            Me.HistoryRoadinfoBySnAsync(csn, sn, Nothing)
        End Sub
        
        Public Overloads Sub HistoryRoadinfoBySnAsync(ByVal csn As Integer, ByVal sn As Integer, ByVal userState As Object)
            ' Initializes the HistoryRoadinfoBySn callback on first use.
            If (Me.HistoryRoadinfoBySnOperationCompleted Is Nothing) Then
                Me.HistoryRoadinfoBySnOperationCompleted = AddressOf Me.OnHistoryRoadinfoBySnOperationCompleted
            End If
            ' Sends csn then sn, and returns before the reply arrives.
            Me.InvokeAsync("HistoryRoadinfoBySn", New Object() {csn, sn}, Me.HistoryRoadinfoBySnOperationCompleted, userState)
        End Sub
        
        Private Sub OnHistoryRoadinfoBySnOperationCompleted(ByVal arg As Object)
            ' Skips the event when HistoryRoadinfoBySnCompleted has no handler.
            If (Not (Me.HistoryRoadinfoBySnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler receives the reply along with any error, checked through the args.
                RaiseEvent HistoryRoadinfoBySnCompleted(Me, New HistoryRoadinfoBySnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shares its two-Integer signature with HistoryRoadinfoBySn, but the SOAPAction routes it
        ''' to the delete operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HistoryRoadinfoDeleteBySn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HistoryRoadinfoDeleteBySn(ByVal csn As Integer, ByVal sn As Integer) As String
            ' The synchronous form blocks until the server answers; the returned string is
            ' whatever the service writes back.
            Dim results() As Object = Me.Invoke("HistoryRoadinfoDeleteBySn", New Object() {csn, sn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HistoryRoadinfoDeleteBySnAsync(ByVal csn As Integer, ByVal sn As Integer)
            ' Forwards csn and sn with Nothing as the state.
            Me.HistoryRoadinfoDeleteBySnAsync(csn, sn, Nothing)
        End Sub
        
        Public Overloads Sub HistoryRoadinfoDeleteBySnAsync(ByVal csn As Integer, ByVal sn As Integer, ByVal userState As Object)
            ' The delegate for HistoryRoadinfoDeleteBySn is created once and then reused.
            If (Me.HistoryRoadinfoDeleteBySnOperationCompleted Is Nothing) Then
                Me.HistoryRoadinfoDeleteBySnOperationCompleted = AddressOf Me.OnHistoryRoadinfoDeleteBySnOperationCompleted
            End If
            ' Dispatches the request in the background with the same argument order as the
            ' blocking form.
            Me.InvokeAsync("HistoryRoadinfoDeleteBySn", New Object() {csn, sn}, Me.HistoryRoadinfoDeleteBySnOperationCompleted, userState)
        End Sub
        
        Private Sub OnHistoryRoadinfoDeleteBySnOperationCompleted(ByVal arg As Object)
            ' Raises HistoryRoadinfoDeleteBySnCompleted only when something is subscribed.
            If (Not (Me.HistoryRoadinfoDeleteBySnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Reports the finished call, whether it succeeded, failed or was cancelled,
                ' through the operation's own args type.
                RaiseEvent HistoryRoadinfoDeleteBySnCompleted(Me, New HistoryRoadinfoDeleteBySnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
