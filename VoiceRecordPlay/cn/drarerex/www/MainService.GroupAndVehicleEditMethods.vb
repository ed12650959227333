' Client-side SOAP calls that fetch track and stop-point reports and add, update or delete groups
' and vehicles on a remote service. Most operations come as a blocking method plus two
' asynchronous overloads. A blocking method packs its arguments into an object array in declared
' order, passes it to Invoke under the operation name, and casts the first returned element to
' String. The short async overload forwards Nothing as userState to the full overload. The full
' overload caches a completion delegate in a field on first use and then calls InvokeAsync. The
' matching private handler turns the framework's InvokeCompletedEventArgs into the operation's own
' event-args type and raises the public Completed event, but only when a handler is attached.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www
    
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Full asynchronous form of the terminal-id query. userState is passed through untouched
        ''' and comes back in the event args, so a caller can match each completion to its request.
        ''' The same value is what CancelAsync takes to abort that one call.
        ''' </summary>
        Public Overloads Sub GetPlanetDataByTerminalidAsync(ByVal terminalid As String, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean, ByVal userState As Object)
            ' The delegate is created once per proxy instance and then reused by every later call.
            ' A new delegate is not built for each request.
            If (Me.GetPlanetDataByTerminalidOperationCompleted Is Nothing) Then
                Me.GetPlanetDataByTerminalidOperationCompleted = AddressOf Me.OnGetPlanetDataByTerminalidOperationCompleted
            End If
            ' InvokeAsync returns at once. It looks up the SOAP metadata of the proxy method whose
            ' name equals this string, so the string must match that method's name exactly. The
            ' array must follow that method's parameter order, seven values here, or the wrong
            ' values land in the wrong XML elements.
            Me.InvokeAsync("GetPlanetDataByTerminalid", New Object() {terminalid, statTime, endTime, downloadZero, isReal, isTidLogin, isContainsInvalid}, Me.GetPlanetDataByTerminalidOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the request ends, whether it succeeded, failed or was cancelled. InvokeAsync
        ''' routes the call through the synchronization context it captured, so in a Windows Forms
        ''' caller this runs on the UI thread.
        ''' </summary>
        Private Sub OnGetPlanetDataByTerminalidOperationCompleted(ByVal arg As Object)
            ' GetPlanetDataByTerminalidCompletedEvent is the hidden backing field Visual Basic
            ' creates for the event. When it is Nothing, nobody is subscribed and the result,
            ' including any error, is simply dropped.
            If (Not (Me.GetPlanetDataByTerminalidCompletedEvent) Is Nothing) Then
                ' The callback receives a plain Object. The cast expects the
                ' InvokeCompletedEventArgs that InvokeAsync supplies, and would throw
                ' InvalidCastException for anything else.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied as they are. When Error is
                ' set or the call was cancelled, Results holds no usable value, so subscribers
                ' should check those flags before reading the result.
                RaiseEvent GetPlanetDataByTerminalidCompleted(Me, New GetPlanetDataByTerminalidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Literal use with the Wrapped style sends one body element named after the operation,
        ''' with one child element per parameter. That child is named after the parameter itself, so
        ''' renaming a parameter here changes the XML the server receives. The first argument
        ''' becomes the SOAPAction header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPlanetDataByCenterSNVehicleSN", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPlanetDataByCenterSNVehicleSN(ByVal centersn As Integer, ByVal vehicleSn As Integer, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean) As String
            ' Invoke blocks the calling thread until the response arrives or the proxy's Timeout
            ' elapses. A SOAP fault from the server surfaces as a SoapException, and a network
            ' failure as a WebException.
            Dim results() As Object = Me.Invoke("GetPlanetDataByCenterSNVehicleSN", New Object() {centersn, vehicleSn, statTime, endTime, downloadZero, isReal, isTidLogin, isContainsInvalid})
            ' Element 0 carries the operation's return value. If the response holds no value,
            ' CType yields Nothing rather than throwing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Convenience overload: passing Nothing as userState means the caller cannot tell
        ''' concurrent completions of this operation apart by state.
        ''' </summary>
        Public Overloads Sub GetPlanetDataByCenterSNVehicleSNAsync(ByVal centersn As Integer, ByVal vehicleSn As Integer, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean)
            Me.GetPlanetDataByCenterSNVehicleSNAsync(centersn, vehicleSn, statTime, endTime, downloadZero, isReal, isTidLogin, isContainsInvalid, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same eight arguments as the blocking form, plus userState, which flows unchanged into
        ''' the completion event.
        ''' </summary>
        Public Overloads Sub GetPlanetDataByCenterSNVehicleSNAsync(ByVal centersn As Integer, ByVal vehicleSn As Integer, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean, ByVal userState As Object)
            ' Lazily creates the cached completion delegate. Each operation has its own field, so
            ' handlers for different operations never mix.
            If (Me.GetPlanetDataByCenterSNVehicleSNOperationCompleted Is Nothing) Then
                Me.GetPlanetDataByCenterSNVehicleSNOperationCompleted = AddressOf Me.OnGetPlanetDataByCenterSNVehicleSNOperationCompleted
            End If
            ' The array order (centersn, vehicleSn, statTime, endTime and the four flags) mirrors
            ' the blocking method's parameters, which InvokeAsync uses to serialize the request.
            Me.InvokeAsync("GetPlanetDataByCenterSNVehicleSN", New Object() {centersn, vehicleSn, statTime, endTime, downloadZero, isReal, isTidLogin, isContainsInvalid}, Me.GetPlanetDataByCenterSNVehicleSNOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the generic completion data into the typed args for this operation before
        ''' raising the public event.
        ''' </summary>
        Private Sub OnGetPlanetDataByCenterSNVehicleSNOperationCompleted(ByVal arg As Object)
            ' Guards the raise so that a completion with no subscribers does no allocation or
            ' casting.
            If (Not (Me.GetPlanetDataByCenterSNVehicleSNCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The sender passed to subscribers is this proxy instance, so one handler can
                ' serve several proxies.
                RaiseEvent GetPlanetDataByCenterSNVehicleSNCompleted(Me, New GetPlanetDataByCenterSNVehicleSNCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation takes exactly the same parameter list as GetPlanetDataByCenterSNVehicleSN
        ''' and differs only in operation name and SOAPAction. Any difference in the returned string
        ''' comes from the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPlanetDataWithReport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPlanetDataWithReport(ByVal centersn As Integer, ByVal vehicleSn As Integer, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean) As String
            ' Both time bounds are ULong values, sent as they are. The client does no range check,
            ' so a statTime later than endTime still reaches the server unchanged.
            Dim results() As Object = Me.Invoke("GetPlanetDataWithReport", New Object() {centersn, vehicleSn, statTime, endTime, downloadZero, isReal, isTidLogin, isContainsInvalid})
            ' The returned text is handed back without parsing; interpreting its format is up to
            ' the caller.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards to the full overload with no user state.
        ''' </summary>
        Public Overloads Sub GetPlanetDataWithReportAsync(ByVal centersn As Integer, ByVal vehicleSn As Integer, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean)
            Me.GetPlanetDataWithReportAsync(centersn, vehicleSn, statTime, endTime, downloadZero, isReal, isTidLogin, isContainsInvalid, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous counterpart to GetPlanetDataWithReport, taking the same eight values plus
        ''' userState.
        ''' </summary>
        Public Overloads Sub GetPlanetDataWithReportAsync(ByVal centersn As Integer, ByVal vehicleSn As Integer, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean, ByVal userState As Object)
            ' Sets the cached delegate only on the first asynchronous call for this operation.
            If (Me.GetPlanetDataWithReportOperationCompleted Is Nothing) Then
                Me.GetPlanetDataWithReportOperationCompleted = AddressOf Me.OnGetPlanetDataWithReportOperationCompleted
            End If
            ' The operation name must equal the blocking method's name, because InvokeAsync reads
            ' that method's SOAP attribute to build the message.
            Me.InvokeAsync("GetPlanetDataWithReport", New Object() {centersn, vehicleSn, statTime, endTime, downloadZero, isReal, isTidLogin, isContainsInvalid}, Me.GetPlanetDataWithReportOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raised through the context captured when GetPlanetDataWithReportAsync was called, not on
        ''' the thread that received the response.
        ''' </summary>
        Private Sub OnGetPlanetDataWithReportOperationCompleted(ByVal arg As Object)
            ' With no subscribers attached, the finished call leaves no trace.
            If (Not (Me.GetPlanetDataWithReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the shared completion fields in GetPlanetDataWithReportCompletedEventArgs
                ' for typed access by subscribers.
                RaiseEvent GetPlanetDataWithReportCompleted(Me, New GetPlanetDataWithReportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' tidList is one string rather than an array. Whatever separator or format the server
        ''' expects must be built by the caller, since the value is sent unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetStopPointsReport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetStopPointsReport(ByVal centersn As Integer, ByVal tidList As String, ByVal statTime As ULong, ByVal endTime As ULong) As String
            ' Four values in declared order: center number, the tid list string, then start and
            ' end times.
            Dim results() As Object = Me.Invoke("GetStopPointsReport", New Object() {centersn, tidList, statTime, endTime})
            ' The report comes back as one string; no splitting or validation happens here.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Shorthand overload with userState set to Nothing.
        ''' </summary>
        Public Overloads Sub GetStopPointsReportAsync(ByVal centersn As Integer, ByVal tidList As String, ByVal statTime As ULong, ByVal endTime As ULong)
            Me.GetStopPointsReportAsync(centersn, tidList, statTime, endTime, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same four request values as the blocking form, plus state returned in the completion
        ''' event.
        ''' </summary>
        Public Overloads Sub GetStopPointsReportAsync(ByVal centersn As Integer, ByVal tidList As String, ByVal statTime As ULong, ByVal endTime As ULong, ByVal userState As Object)
            ' Builds the completion delegate once, then reuses it for every later stop-point
            ' request on this proxy.
            If (Me.GetStopPointsReportOperationCompleted Is Nothing) Then
                Me.GetStopPointsReportOperationCompleted = AddressOf Me.OnGetStopPointsReportOperationCompleted
            End If
            ' The array order must stay aligned with GetStopPointsReport's parameters, or values
            ' would be serialized under the wrong element names.
            Me.InvokeAsync("GetStopPointsReport", New Object() {centersn, tidList, statTime, endTime}, Me.GetStopPointsReportOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the stop-point report. It is reached only through the delegate
        ''' cached above.
        ''' </summary>
        Private Sub OnGetStopPointsReportOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetStopPointsReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the results array, error, cancellation flag and state into the typed
                ' stop-point event.
                RaiseEvent GetStopPointsReportCompleted(Me, New GetStopPointsReportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Update, add and delete of a group all share this three-value shape: a center number, a
        ''' string describing the group, and the isTidLogin flag. The server tells the actions apart
        ''' only by operation name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateGroupByCenterSnGroupSn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateGroupByCenterSnGroupSn(ByVal centerSn As Integer, ByVal newGroupStr As String, ByVal isTidLogin As Boolean) As String
            ' newGroupStr is sent as a single text element. Building its content is left entirely
            ' to the caller.
            Dim results() As Object = Me.Invoke("UpdateGroupByCenterSnGroupSn", New Object() {centerSn, newGroupStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as state to the four-argument overload.
        ''' </summary>
        Public Overloads Sub UpdateGroupByCenterSnGroupSnAsync(ByVal centerSn As Integer, ByVal newGroupStr As String, ByVal isTidLogin As Boolean)
            Me.UpdateGroupByCenterSnGroupSnAsync(centerSn, newGroupStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous group update; the request is identical to the blocking call apart from the
        ''' added userState.
        ''' </summary>
        Public Overloads Sub UpdateGroupByCenterSnGroupSnAsync(ByVal centerSn As Integer, ByVal newGroupStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' Caches the handler delegate on first use so that repeated updates do not allocate a
            ' new delegate.
            If (Me.UpdateGroupByCenterSnGroupSnOperationCompleted Is Nothing) Then
                Me.UpdateGroupByCenterSnGroupSnOperationCompleted = AddressOf Me.OnUpdateGroupByCenterSnGroupSnOperationCompleted
            End If
            ' The three values keep the blocking method's order: centerSn, newGroupStr,
            ' isTidLogin.
            Me.InvokeAsync("UpdateGroupByCenterSnGroupSn", New Object() {centerSn, newGroupStr, isTidLogin}, Me.UpdateGroupByCenterSnGroupSnOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished asynchronous update, on the captured synchronization context.
        ''' </summary>
        Private Sub OnUpdateGroupByCenterSnGroupSnOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateGroupByCenterSnGroupSnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers receive the server's string result through
                ' UpdateGroupByCenterSnGroupSnCompletedEventArgs.
                RaiseEvent UpdateGroupByCenterSnGroupSnCompleted(Me, New UpdateGroupByCenterSnGroupSnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Add uses the same parameter names as update. Because the Wrapped style names the XML
        ''' elements after the parameters, both requests carry the same child elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddGroupByCenterSnGroupSn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddGroupByCenterSnGroupSn(ByVal centerSn As Integer, ByVal newGroupStr As String, ByVal isTidLogin As Boolean) As String
            ' Blocking add; faults and transport failures propagate as exceptions to the caller.
            Dim results() As Object = Me.Invoke("AddGroupByCenterSnGroupSn", New Object() {centerSn, newGroupStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' State-less shorthand for the asynchronous add.
        ''' </summary>
        Public Overloads Sub AddGroupByCenterSnGroupSnAsync(ByVal centerSn As Integer, ByVal newGroupStr As String, ByVal isTidLogin As Boolean)
            Me.AddGroupByCenterSnGroupSnAsync(centerSn, newGroupStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full asynchronous add, with userState echoed back on completion.
        ''' </summary>
        Public Overloads Sub AddGroupByCenterSnGroupSnAsync(ByVal centerSn As Integer, ByVal newGroupStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' Each operation keeps its own cached delegate field, so an add completion never
            ' reaches the update handler.
            If (Me.AddGroupByCenterSnGroupSnOperationCompleted Is Nothing) Then
                Me.AddGroupByCenterSnGroupSnOperationCompleted = AddressOf Me.OnAddGroupByCenterSnGroupSnOperationCompleted
            End If
            ' Starts the add request and returns without waiting.
            Me.InvokeAsync("AddGroupByCenterSnGroupSn", New Object() {centerSn, newGroupStr, isTidLogin}, Me.AddGroupByCenterSnGroupSnOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises AddGroupByCenterSnGroupSnCompleted only when a subscriber exists.
        ''' </summary>
        Private Sub OnAddGroupByCenterSnGroupSnOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddGroupByCenterSnGroupSnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddGroupByCenterSnGroupSnCompleted(Me, New AddGroupByCenterSnGroupSnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Delete also takes its group description in a parameter named newGroupStr, and sends it
        ''' under that element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteGroupByCenterSnGroupSn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteGroupByCenterSnGroupSn(ByVal centerSn As Integer, ByVal newGroupStr As String, ByVal isTidLogin As Boolean) As String
            ' The call blocks until the server answers the delete request.
            Dim results() As Object = Me.Invoke("DeleteGroupByCenterSnGroupSn", New Object() {centerSn, newGroupStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Delegates to the overload that takes userState, passing Nothing.
        ''' </summary>
        Public Overloads Sub DeleteGroupByCenterSnGroupSnAsync(ByVal centerSn As Integer, ByVal newGroupStr As String, ByVal isTidLogin As Boolean)
            Me.DeleteGroupByCenterSnGroupSnAsync(centerSn, newGroupStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous delete of a group, using the same three values as the blocking delete.
        ''' </summary>
        Public Overloads Sub DeleteGroupByCenterSnGroupSnAsync(ByVal centerSn As Integer, ByVal newGroupStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' Creates the completion delegate only on the first call.
            If (Me.DeleteGroupByCenterSnGroupSnOperationCompleted Is Nothing) Then
                Me.DeleteGroupByCenterSnGroupSnOperationCompleted = AddressOf Me.OnDeleteGroupByCenterSnGroupSnOperationCompleted
            End If
            ' The values are sent in the blocking method's parameter order.
            Me.InvokeAsync("DeleteGroupByCenterSnGroupSn", New Object() {centerSn, newGroupStr, isTidLogin}, Me.DeleteGroupByCenterSnGroupSnOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the raw completion data into DeleteGroupByCenterSnGroupSnCompletedEventArgs.
        ''' </summary>
        Private Sub OnDeleteGroupByCenterSnGroupSnOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteGroupByCenterSnGroupSnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteGroupByCenterSnGroupSnCompleted(Me, New DeleteGroupByCenterSnGroupSnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The vehicle operations mirror the group ones: a center number, one descriptive string
        ''' (newVehicleStr) and the isTidLogin flag.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateVehicleByCenterSnVehicleSn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateVehicleByCenterSnVehicleSn(ByVal centerSn As Integer, ByVal newVehicleStr As String, ByVal isTidLogin As Boolean) As String
            ' The string result is returned to the caller unparsed.
            Dim results() As Object = Me.Invoke("UpdateVehicleByCenterSnVehicleSn", New Object() {centerSn, newVehicleStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Shorthand asynchronous update with no user state.
        ''' </summary>
        Public Overloads Sub UpdateVehicleByCenterSnVehicleSnAsync(ByVal centerSn As Integer, ByVal newVehicleStr As String, ByVal isTidLogin As Boolean)
            Me.UpdateVehicleByCenterSnVehicleSnAsync(centerSn, newVehicleStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full asynchronous vehicle update.
        ''' </summary>
        Public Overloads Sub UpdateVehicleByCenterSnVehicleSnAsync(ByVal centerSn As Integer, ByVal newVehicleStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' Caches the completion delegate for vehicle updates.
            If (Me.UpdateVehicleByCenterSnVehicleSnOperationCompleted Is Nothing) Then
                Me.UpdateVehicleByCenterSnVehicleSnOperationCompleted = AddressOf Me.OnUpdateVehicleByCenterSnVehicleSnOperationCompleted
            End If
            ' The operation name and array order must match UpdateVehicleByCenterSnVehicleSn.
            Me.InvokeAsync("UpdateVehicleByCenterSnVehicleSn", New Object() {centerSn, newVehicleStr, isTidLogin}, Me.UpdateVehicleByCenterSnVehicleSnOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called when the vehicle update finishes, whether it succeeded, failed or was cancelled.
        ''' </summary>
        Private Sub OnUpdateVehicleByCenterSnVehicleSnOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateVehicleByCenterSnVehicleSnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Delivers the result to subscribers of UpdateVehicleByCenterSnVehicleSnCompleted.
                RaiseEvent UpdateVehicleByCenterSnVehicleSnCompleted(Me, New UpdateVehicleByCenterSnVehicleSnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the other vehicle operations, this one takes four strings and no center number.
        ''' Each is serialized as its own element, named after its parameter.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddIMEIVehicleByCenterSnForZenriRen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddIMEIVehicleByCenterSnForZenriRen(ByVal imei As String, ByVal username As String, ByVal phone As String, ByVal loginPwd As String) As String
            ' The order imei, username, phone, loginPwd must stay fixed, because the array is
            ' matched to the parameters by position.
            Dim results() As Object = Me.Invoke("AddIMEIVehicleByCenterSnForZenriRen", New Object() {imei, username, phone, loginPwd})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards to the five-argument overload with Nothing as state.
        ''' </summary>
        Public Overloads Sub AddIMEIVehicleByCenterSnForZenriRenAsync(ByVal imei As String, ByVal username As String, ByVal phone As String, ByVal loginPwd As String)
            Me.AddIMEIVehicleByCenterSnForZenriRenAsync(imei, username, phone, loginPwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of the IMEI registration call.
        ''' </summary>
        Public Overloads Sub AddIMEIVehicleByCenterSnForZenriRenAsync(ByVal imei As String, ByVal username As String, ByVal phone As String, ByVal loginPwd As String, ByVal userState As Object)
            ' Lazily assigns the cached handler delegate.
            If (Me.AddIMEIVehicleByCenterSnForZenriRenOperationCompleted Is Nothing) Then
                Me.AddIMEIVehicleByCenterSnForZenriRenOperationCompleted = AddressOf Me.OnAddIMEIVehicleByCenterSnForZenriRenOperationCompleted
            End If
            ' Sends the four strings without waiting for the server's reply.
            Me.InvokeAsync("AddIMEIVehicleByCenterSnForZenriRen", New Object() {imei, username, phone, loginPwd}, Me.AddIMEIVehicleByCenterSnForZenriRenOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion path for the IMEI registration, executed on the captured context.
        ''' </summary>
        Private Sub OnAddIMEIVehicleByCenterSnForZenriRenOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddIMEIVehicleByCenterSnForZenriRenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the outcome in AddIMEIVehicleByCenterSnForZenriRenCompletedEventArgs.
                RaiseEvent AddIMEIVehicleByCenterSnForZenriRenCompleted(Me, New AddIMEIVehicleByCenterSnForZenriRenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Adds a vehicle described by newVehicleStr under the given center number.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddVehicleByCenterSnVehicleSn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddVehicleByCenterSnVehicleSn(ByVal centerSn As Integer, ByVal newVehicleStr As String, ByVal isTidLogin As Boolean) As String
            ' Blocking call with the same three-value shape as the vehicle update.
            Dim results() As Object = Me.Invoke("AddVehicleByCenterSnVehicleSn", New Object() {centerSn, newVehicleStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' State-less shorthand for the asynchronous vehicle add.
        ''' </summary>
        Public Overloads Sub AddVehicleByCenterSnVehicleSnAsync(ByVal centerSn As Integer, ByVal newVehicleStr As String, ByVal isTidLogin As Boolean)
            Me.AddVehicleByCenterSnVehicleSnAsync(centerSn, newVehicleStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full asynchronous vehicle add, echoing userState back on completion.
        ''' </summary>
        Public Overloads Sub AddVehicleByCenterSnVehicleSnAsync(ByVal centerSn As Integer, ByVal newVehicleStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' The delegate is created once and then kept for later adds.
            If (Me.AddVehicleByCenterSnVehicleSnOperationCompleted Is Nothing) Then
                Me.AddVehicleByCenterSnVehicleSnOperationCompleted = AddressOf Me.OnAddVehicleByCenterSnVehicleSnOperationCompleted
            End If
            ' Sends the request and returns right away; the outcome comes only through the
            ' completion event.
            Me.InvokeAsync("AddVehicleByCenterSnVehicleSn", New Object() {centerSn, newVehicleStr, isTidLogin}, Me.AddVehicleByCenterSnVehicleSnOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises the typed completion event for the vehicle add.
        ''' </summary>
        Private Sub OnAddVehicleByCenterSnVehicleSnOperationCompleted(ByVal arg As Object)
            ' Skips the work entirely when no one has subscribed.
            If (Not (Me.AddVehicleByCenterSnVehicleSnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddVehicleByCenterSnVehicleSnCompleted(Me, New AddVehicleByCenterSnVehicleSnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has the same parameter list as AddVehicleByCenterSnVehicleSn and differs only in
        ''' operation name, so the server alone decides how the two adds behave differently.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddExistsVehicleByCenterSnVehicleSn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddExistsVehicleByCenterSnVehicleSn(ByVal centerSn As Integer, ByVal newVehicleStr As String, ByVal isTidLogin As Boolean) As String
            ' The blocking call returns the server's string response unchanged.
            Dim results() As Object = Me.Invoke("AddExistsVehicleByCenterSnVehicleSn", New Object() {centerSn, newVehicleStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Convenience overload passing Nothing as state.
        ''' </summary>
        Public Overloads Sub AddExistsVehicleByCenterSnVehicleSnAsync(ByVal centerSn As Integer, ByVal newVehicleStr As String, ByVal isTidLogin As Boolean)
            Me.AddExistsVehicleByCenterSnVehicleSnAsync(centerSn, newVehicleStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of the add-existing-vehicle call.
        ''' </summary>
        Public Overloads Sub AddExistsVehicleByCenterSnVehicleSnAsync(ByVal centerSn As Integer, ByVal newVehicleStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' Caches this operation's own completion delegate.
            If (Me.AddExistsVehicleByCenterSnVehicleSnOperationCompleted Is Nothing) Then
                Me.AddExistsVehicleByCenterSnVehicleSnOperationCompleted = AddressOf Me.OnAddExistsVehicleByCenterSnVehicleSnOperationCompleted
            End If
            ' The array follows the blocking method's order: centerSn, newVehicleStr, isTidLogin.
            Me.InvokeAsync("AddExistsVehicleByCenterSnVehicleSn", New Object() {centerSn, newVehicleStr, isTidLogin}, Me.AddExistsVehicleByCenterSnVehicleSnOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the completion into the add-existing event args when a handler is attached.
        ''' </summary>
        Private Sub OnAddExistsVehicleByCenterSnVehicleSnOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddExistsVehicleByCenterSnVehicleSnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers read the server's string through the typed event args.
                RaiseEvent AddExistsVehicleByCenterSnVehicleSnCompleted(Me, New AddExistsVehicleByCenterSnVehicleSnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Vehicle delete also passes its description under the parameter name newVehicleStr, which
        ''' becomes the request's element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteVehicleByCenterSnVehicleSn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteVehicleByCenterSnVehicleSn(ByVal centerSn As Integer, ByVal newVehicleStr As String, ByVal isTidLogin As Boolean) As String
            ' Blocks until the delete response or a fault arrives.
            Dim results() As Object = Me.Invoke("DeleteVehicleByCenterSnVehicleSn", New Object() {centerSn, newVehicleStr, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards to the full overload with no user state.
        ''' </summary>
        Public Overloads Sub DeleteVehicleByCenterSnVehicleSnAsync(ByVal centerSn As Integer, ByVal newVehicleStr As String, ByVal isTidLogin As Boolean)
            Me.DeleteVehicleByCenterSnVehicleSnAsync(centerSn, newVehicleStr, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous vehicle delete using the same three values as the blocking form.
        ''' </summary>
        Public Overloads Sub DeleteVehicleByCenterSnVehicleSnAsync(ByVal centerSn As Integer, ByVal newVehicleStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' Creates the cached delegate on first use.
            If (Me.DeleteVehicleByCenterSnVehicleSnOperationCompleted Is Nothing) Then
                Me.DeleteVehicleByCenterSnVehicleSnOperationCompleted = AddressOf Me.OnDeleteVehicleByCenterSnVehicleSnOperationCompleted
            End If
            ' Starts the delete. Completion is reported through whichever handler the cached
            ' delegate points to.
            Me.InvokeAsync("DeleteVehicleByCenterSnVehicleSn", New Object() {centerSn, newVehicleStr, isTidLogin}, Me.DeleteVehicleByCenterSnVehicleSnOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
