' Exposes a group of remote SOAP operations as methods on the client proxy, each in up to three
' forms: a blocking function that calls Invoke and returns the service's string reply, a pair of
' Async subs that start the same call through InvokeAsync, and a private completion handler that
' turns the framework's InvokeCompletedEventArgs into a typed event. Each Async sub gives
' InvokeAsync a delegate held in a per-operation field, created on first use and reused
' afterwards. The operation name string, the delegate field, the handler and the event are tied
' together only by matching names, so renaming one part means renaming them all. Each reply is
' read as element 0 of the result array and cast to String.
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
        ''' Runs when an asynchronous date-based log request finishes; arg is the object InvokeAsync
        ''' hands back, which carries the result array, any error, the cancelled flag and the
        ''' caller's userState.
        ''' </summary>
        Private Sub OnGetDistanceTipsLogByDateOperationCompleted(ByVal arg As Object)
            ' VB exposes the handler list of the GetDistanceTipsLogByDateCompleted event as this
            ' hidden field with the Event suffix; it is Nothing while no handler is attached, and
            ' then the reply is dropped without building event args.
            If (Not (Me.GetDistanceTipsLogByDateCompletedEvent) Is Nothing) Then
                ' The cast assumes arg really is InvokeCompletedEventArgs; any other object would
                ' throw InvalidCastException, so this handler must only be wired to InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors and cancellation are not thrown here; they travel inside the event args,
                ' so a subscriber must check Error and Cancelled before reading the result.
                RaiseEvent GetDistanceTipsLogByDateCompleted(Me, New GetDistanceTipsLogByDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The attribute supplies the SOAP action and the request and response namespaces; literal
        ''' use with wrapped parameters puts each argument in a child element named after the
        ''' parameter, inside one element named after the operation, so renaming csn changes the XML
        ''' the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDistanceTipsLogNoBatchByCsn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDistanceTipsLogNoBatchByCsn(ByVal csn As Integer) As String
            ' Invoke finds this method's metadata by the name passed, so the string must match the
            ' function name exactly, and the array must list the arguments in parameter order. The
            ' call blocks until the reply arrives and throws on a SOAP fault or transport failure.
            Dim results() As Object = Me.Invoke("GetDistanceTipsLogNoBatchByCsn", New Object() {csn})
            ' The service's single return value is element 0; if the reply carries no value, CType
            ' of Nothing to String yields Nothing rather than an empty string.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passing Nothing as userState means handlers cannot tell apart several concurrent calls
        ''' of this operation that all use this overload.
        ''' </summary>
        Public Overloads Sub GetDistanceTipsLogNoBatchByCsnAsync(ByVal csn As Integer)
            Me.GetDistanceTipsLogNoBatchByCsnAsync(csn, Nothing)
        End Sub
        
        Public Overloads Sub GetDistanceTipsLogNoBatchByCsnAsync(ByVal csn As Integer, ByVal userState As Object)
            ' The completion delegate is built on the first async call and stored, so later calls
            ' reuse the same instance instead of creating a new one each time.
            If (Me.GetDistanceTipsLogNoBatchByCsnOperationCompleted Is Nothing) Then
                Me.GetDistanceTipsLogNoBatchByCsnOperationCompleted = AddressOf Me.OnGetDistanceTipsLogNoBatchByCsnOperationCompleted
            End If
            ' InvokeAsync returns at once; when the reply or an error arrives, the stored delegate
            ' is invoked through the synchronization context captured at this call, so on a UI
            ' thread the completion handler runs back on that thread with userState returned
            ' untouched.
            Me.InvokeAsync("GetDistanceTipsLogNoBatchByCsn", New Object() {csn}, Me.GetDistanceTipsLogNoBatchByCsnOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDistanceTipsLogNoBatchByCsnOperationCompleted(ByVal arg As Object)
            ' With no subscriber to GetDistanceTipsLogNoBatchByCsnCompleted the finished call is
            ' silently discarded, even if it failed.
            If (Not (Me.GetDistanceTipsLogNoBatchByCsnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDistanceTipsLogNoBatchByCsnCompleted(Me, New GetDistanceTipsLogNoBatchByCsnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DistanceTipsRefreshByCsn has the same wire shape as the previous operation, one integer
        ''' in and one string out; only the action and element names differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DistanceTipsRefreshByCsn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DistanceTipsRefreshByCsn(ByVal csn As Integer) As String
            ' Example: DistanceTipsRefreshByCsn(12) builds {12}, serialized as a single csn
            ' element holding 12 inside a DistanceTipsRefreshByCsn element.
            Dim results() As Object = Me.Invoke("DistanceTipsRefreshByCsn", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DistanceTipsRefreshByCsnAsync(ByVal csn As Integer)
            ' Forwards with a Nothing userState, which the completion event later reports
            ' unchanged.
            Me.DistanceTipsRefreshByCsnAsync(csn, Nothing)
        End Sub
        
        Public Overloads Sub DistanceTipsRefreshByCsnAsync(ByVal csn As Integer, ByVal userState As Object)
            ' Lazy creation means the delegate field stays Nothing until the first async refresh,
            ' and the completion handler is never reached by the blocking form.
            If (Me.DistanceTipsRefreshByCsnOperationCompleted Is Nothing) Then
                Me.DistanceTipsRefreshByCsnOperationCompleted = AddressOf Me.OnDistanceTipsRefreshByCsnOperationCompleted
            End If
            ' The argument array here must stay in step with the one in the blocking function;
            ' both are built separately, so a change to the parameters needs both updated.
            Me.InvokeAsync("DistanceTipsRefreshByCsn", New Object() {csn}, Me.DistanceTipsRefreshByCsnOperationCompleted, userState)
        End Sub
        
        Private Sub OnDistanceTipsRefreshByCsnOperationCompleted(ByVal arg As Object)
            If (Not (Me.DistanceTipsRefreshByCsnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args are raised on the thread that the synchronization context chose,
                ' so subscribers that touch UI need no further marshaling when the call began on
                ' the UI thread.
                RaiseEvent DistanceTipsRefreshByCsnCompleted(Me, New DistanceTipsRefreshByCsnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DistanceTipsUpdate, DistanceTipsAdd and DistanceTipsDelete share the parameters (csn,
        ''' dtStr); dtStr is sent as plain text, so whatever format it must follow is enforced by
        ''' the server, not by this proxy.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DistanceTipsUpdate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DistanceTipsUpdate(ByVal csn As Integer, ByVal dtStr As String) As String
            ' Example: DistanceTipsUpdate(5, "abc") builds {5, "abc"}; swapping the entries would
            ' place an Integer where dtStr is declared and the request would no longer match the
            ' method's parameter types.
            Dim results() As Object = Me.Invoke("DistanceTipsUpdate", New Object() {csn, dtStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DistanceTipsUpdateAsync(ByVal csn As Integer, ByVal dtStr As String)
            Me.DistanceTipsUpdateAsync(csn, dtStr, Nothing)
        End Sub
        
        Public Overloads Sub DistanceTipsUpdateAsync(ByVal csn As Integer, ByVal dtStr As String, ByVal userState As Object)
            ' The same lazy delegate pattern as the other operations, kept in a field of its own
            ' so this operation's completions reach only DistanceTipsUpdateCompleted.
            If (Me.DistanceTipsUpdateOperationCompleted Is Nothing) Then
                Me.DistanceTipsUpdateOperationCompleted = AddressOf Me.OnDistanceTipsUpdateOperationCompleted
            End If
            Me.InvokeAsync("DistanceTipsUpdate", New Object() {csn, dtStr}, Me.DistanceTipsUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnDistanceTipsUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.DistanceTipsUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DistanceTipsUpdateCompleted(Me, New DistanceTipsUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DistanceTipsAdd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DistanceTipsAdd(ByVal csn As Integer, ByVal dtStr As String) As String
            ' Add sends exactly the same pair as Update and Delete; the SOAP action from the
            ' attribute is the only thing that tells the server which action to take.
            Dim results() As Object = Me.Invoke("DistanceTipsAdd", New Object() {csn, dtStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DistanceTipsAddAsync(ByVal csn As Integer, ByVal dtStr As String)
            Me.DistanceTipsAddAsync(csn, dtStr, Nothing)
        End Sub
        
        Public Overloads Sub DistanceTipsAddAsync(ByVal csn As Integer, ByVal dtStr As String, ByVal userState As Object)
            ' A separate delegate field per operation keeps Add completions from being routed into
            ' another operation's event.
            If (Me.DistanceTipsAddOperationCompleted Is Nothing) Then
                Me.DistanceTipsAddOperationCompleted = AddressOf Me.OnDistanceTipsAddOperationCompleted
            End If
            Me.InvokeAsync("DistanceTipsAdd", New Object() {csn, dtStr}, Me.DistanceTipsAddOperationCompleted, userState)
        End Sub
        
        Private Sub OnDistanceTipsAddOperationCompleted(ByVal arg As Object)
            ' The hidden DistanceTipsAddCompletedEvent field is read once for the Nothing test,
            ' then RaiseEvent reads the handler list again to invoke it.
            If (Not (Me.DistanceTipsAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DistanceTipsAddCompleted(Me, New DistanceTipsAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DistanceTipsDelete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DistanceTipsDelete(ByVal csn As Integer, ByVal dtStr As String) As String
            ' Example: DistanceTipsDelete(5, Nothing) still builds a two-element array {5,
            ' Nothing}; the proxy does not reject an empty or missing dtStr before sending.
            Dim results() As Object = Me.Invoke("DistanceTipsDelete", New Object() {csn, dtStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DistanceTipsDeleteAsync(ByVal csn As Integer, ByVal dtStr As String)
            Me.DistanceTipsDeleteAsync(csn, dtStr, Nothing)
        End Sub
        
        Public Overloads Sub DistanceTipsDeleteAsync(ByVal csn As Integer, ByVal dtStr As String, ByVal userState As Object)
            ' The stored delegate is shared by every pending Delete call, so completions differ
            ' only by the userState each caller passed.
            If (Me.DistanceTipsDeleteOperationCompleted Is Nothing) Then
                Me.DistanceTipsDeleteOperationCompleted = AddressOf Me.OnDistanceTipsDeleteOperationCompleted
            End If
            Me.InvokeAsync("DistanceTipsDelete", New Object() {csn, dtStr}, Me.DistanceTipsDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnDistanceTipsDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.DistanceTipsDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DistanceTipsDeleteCompleted(Me, New DistanceTipsDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The time bounds st and et are Doubles and go out as xs:double values; a Double holds
        ''' whole numbers exactly only up to 2^53 = 9007199254740992, so larger integer-like times
        ''' would be rounded before sending.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMessagesByTid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMessagesByTid(ByVal csn As Integer, ByVal tidList As String, ByVal st As Double, ByVal et As Double) As String
            ' Example: GetMessagesByTid(3, "t", 0, 10) builds {3, "t", 0.0, 10.0}; the order csn,
            ' tidList, st, et must match the parameter list for Invoke to map each element.
            Dim results() As Object = Me.Invoke("GetMessagesByTid", New Object() {csn, tidList, st, et})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetMessagesByTidAsync(ByVal csn As Integer, ByVal tidList As String, ByVal st As Double, ByVal et As Double)
            ' The four-argument overload adds a Nothing userState, so the completion event reports
            ' Nothing in that field.
            Me.GetMessagesByTidAsync(csn, tidList, st, et, Nothing)
        End Sub
        
        Public Overloads Sub GetMessagesByTidAsync(ByVal csn As Integer, ByVal tidList As String, ByVal st As Double, ByVal et As Double, ByVal userState As Object)
            If (Me.GetMessagesByTidOperationCompleted Is Nothing) Then
                Me.GetMessagesByTidOperationCompleted = AddressOf Me.OnGetMessagesByTidOperationCompleted
            End If
            ' The argument array is created anew for each call, so later changes to the caller's
            ' variables do not affect a request already started.
            Me.InvokeAsync("GetMessagesByTid", New Object() {csn, tidList, st, et}, Me.GetMessagesByTidOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetMessagesByTidOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMessagesByTidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMessagesByTidCompleted(Me, New GetMessagesByTidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' All five parameters are Integers, so the compiler cannot catch arguments passed in the
        ''' wrong order; only the position in the array decides which element each value lands in.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateGrouping", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateGrouping(ByVal csn As Integer, ByVal updateId As Integer, ByVal oldParentId As Integer, ByVal newParentId As Integer, ByVal updateType As Integer) As String
            ' Example: UpdateGrouping(1, 40, 2, 9, 0) builds {1, 40, 2, 9, 0}; exchanging
            ' oldParentId and newParentId would still compile and serialize, but would send 9 as
            ' the old parent and 2 as the new one.
            Dim results() As Object = Me.Invoke("UpdateGrouping", New Object() {csn, updateId, oldParentId, newParentId, updateType})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub UpdateGroupingAsync(ByVal csn As Integer, ByVal updateId As Integer, ByVal oldParentId As Integer, ByVal newParentId As Integer, ByVal updateType As Integer)
            Me.UpdateGroupingAsync(csn, updateId, oldParentId, newParentId, updateType, Nothing)
        End Sub
        
        Public Overloads Sub UpdateGroupingAsync(ByVal csn As Integer, ByVal updateId As Integer, ByVal oldParentId As Integer, ByVal newParentId As Integer, ByVal updateType As Integer, ByVal userState As Object)
            If (Me.UpdateGroupingOperationCompleted Is Nothing) Then
                Me.UpdateGroupingOperationCompleted = AddressOf Me.OnUpdateGroupingOperationCompleted
            End If
            ' The async array repeats the same five-value order as the blocking call and must be
            ' kept identical to it.
            Me.InvokeAsync("UpdateGrouping", New Object() {csn, updateId, oldParentId, newParentId, updateType}, Me.UpdateGroupingOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateGroupingOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateGroupingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateGroupingCompleted(Me, New UpdateGroupingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' urlStr is only serialized as text; this proxy neither fetches nor checks it, so any
        ''' reading of that address happens on the server side.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/BatchVehicleRegInfoImport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BatchVehicleRegInfoImport(ByVal csn As Integer, ByVal urlStr As String) As String
            ' Example: BatchVehicleRegInfoImport(4, "u") builds {4, "u"}; the reply string is
            ' returned exactly as the service sends it.
            Dim results() As Object = Me.Invoke("BatchVehicleRegInfoImport", New Object() {csn, urlStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub BatchVehicleRegInfoImportAsync(ByVal csn As Integer, ByVal urlStr As String)
            Me.BatchVehicleRegInfoImportAsync(csn, urlStr, Nothing)
        End Sub
        
        Public Overloads Sub BatchVehicleRegInfoImportAsync(ByVal csn As Integer, ByVal urlStr As String, ByVal userState As Object)
            ' The delegate for this import is created on first async use, independent of the
            ' similar BatchVehicleInfoImport operation below.
            If (Me.BatchVehicleRegInfoImportOperationCompleted Is Nothing) Then
                Me.BatchVehicleRegInfoImportOperationCompleted = AddressOf Me.OnBatchVehicleRegInfoImportOperationCompleted
            End If
            Me.InvokeAsync("BatchVehicleRegInfoImport", New Object() {csn, urlStr}, Me.BatchVehicleRegInfoImportOperationCompleted, userState)
        End Sub
        
        Private Sub OnBatchVehicleRegInfoImportOperationCompleted(ByVal arg As Object)
            If (Not (Me.BatchVehicleRegInfoImportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BatchVehicleRegInfoImportCompleted(Me, New BatchVehicleRegInfoImportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' BatchVehicleInfoImport has the same (csn, urlStr) signature as the previous import; the
        ''' two are told apart on the wire only by the SOAP action and element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/BatchVehicleInfoImport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BatchVehicleInfoImport(ByVal csn As Integer, ByVal urlStr As String) As String
            Dim results() As Object = Me.Invoke("BatchVehicleInfoImport", New Object() {csn, urlStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub BatchVehicleInfoImportAsync(ByVal csn As Integer, ByVal urlStr As String)
            Me.BatchVehicleInfoImportAsync(csn, urlStr, Nothing)
        End Sub
        
        Public Overloads Sub BatchVehicleInfoImportAsync(ByVal csn As Integer, ByVal urlStr As String, ByVal userState As Object)
            ' Keeping a distinct delegate field for each import lets both run at once without
            ' one's completion raising the other's event.
            If (Me.BatchVehicleInfoImportOperationCompleted Is Nothing) Then
                Me.BatchVehicleInfoImportOperationCompleted = AddressOf Me.OnBatchVehicleInfoImportOperationCompleted
            End If
            Me.InvokeAsync("BatchVehicleInfoImport", New Object() {csn, urlStr}, Me.BatchVehicleInfoImportOperationCompleted, userState)
        End Sub
        
        Private Sub OnBatchVehicleInfoImportOperationCompleted(ByVal arg As Object)
            If (Not (Me.BatchVehicleInfoImportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BatchVehicleInfoImportCompleted(Me, New BatchVehicleInfoImportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ustartTime and uendTime are ULong and serialize as xs:unsignedLong, so negative values
        ''' cannot be expressed, while values above Long.MaxValue, 9223372036854775807, are still
        ''' accepted here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDriverWorkLogList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDriverWorkLogList(ByVal csn As Integer, ByVal tidList As String, ByVal ustartTime As ULong, ByVal uendTime As ULong) As String
            ' Example: GetDriverWorkLogList(2, "t", 100, 200) builds {2, "t", 100UL, 200UL}; the
            ' array holds boxed ULongs, matching the declared parameter types.
            Dim results() As Object = Me.Invoke("GetDriverWorkLogList", New Object() {csn, tidList, ustartTime, uendTime})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetDriverWorkLogListAsync(ByVal csn As Integer, ByVal tidList As String, ByVal ustartTime As ULong, ByVal uendTime As ULong)
            Me.GetDriverWorkLogListAsync(csn, tidList, ustartTime, uendTime, Nothing)
        End Sub
        
        Public Overloads Sub GetDriverWorkLogListAsync(ByVal csn As Integer, ByVal tidList As String, ByVal ustartTime As ULong, ByVal uendTime As ULong, ByVal userState As Object)
            ' Lazy creation again: the first async call wires
            ' OnGetDriverWorkLogListOperationCompleted, and all later calls reuse it.
            If (Me.GetDriverWorkLogListOperationCompleted Is Nothing) Then
                Me.GetDriverWorkLogListOperationCompleted = AddressOf Me.OnGetDriverWorkLogListOperationCompleted
            End If
            Me.InvokeAsync("GetDriverWorkLogList", New Object() {csn, tidList, ustartTime, uendTime}, Me.GetDriverWorkLogListOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDriverWorkLogListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDriverWorkLogListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDriverWorkLogListCompleted(Me, New GetDriverWorkLogListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' GetLineSettings, GetPointSettings and GetZoneSettings each take the same (csn, vsn) pair
        ''' of Integers and return a string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLineSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLineSettings(ByVal csn As Integer, ByVal vsn As Integer) As String
            ' Example: GetLineSettings(7, 30) builds {7, 30}; since both are Integers, swapping
            ' csn and vsn would go unnoticed by the compiler.
            Dim results() As Object = Me.Invoke("GetLineSettings", New Object() {csn, vsn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetLineSettingsAsync(ByVal csn As Integer, ByVal vsn As Integer)
            Me.GetLineSettingsAsync(csn, vsn, Nothing)
        End Sub
        
        Public Overloads Sub GetLineSettingsAsync(ByVal csn As Integer, ByVal vsn As Integer, ByVal userState As Object)
            ' This operation's completions are routed only to GetLineSettingsCompleted through its
            ' own stored delegate.
            If (Me.GetLineSettingsOperationCompleted Is Nothing) Then
                Me.GetLineSettingsOperationCompleted = AddressOf Me.OnGetLineSettingsOperationCompleted
            End If
            Me.InvokeAsync("GetLineSettings", New Object() {csn, vsn}, Me.GetLineSettingsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLineSettingsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLineSettingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLineSettingsCompleted(Me, New GetLineSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPointSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPointSettings(ByVal csn As Integer, ByVal vsn As Integer) As String
            ' Same two-integer request as the line settings, differing only in the action name
            ' taken from the attribute and the method name.
            Dim results() As Object = Me.Invoke("GetPointSettings", New Object() {csn, vsn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetPointSettingsAsync(ByVal csn As Integer, ByVal vsn As Integer)
            Me.GetPointSettingsAsync(csn, vsn, Nothing)
        End Sub
        
        Public Overloads Sub GetPointSettingsAsync(ByVal csn As Integer, ByVal vsn As Integer, ByVal userState As Object)
            ' The delegate is stored once; all pending point-settings calls share it and are told
            ' apart by userState.
            If (Me.GetPointSettingsOperationCompleted Is Nothing) Then
                Me.GetPointSettingsOperationCompleted = AddressOf Me.OnGetPointSettingsOperationCompleted
            End If
            Me.InvokeAsync("GetPointSettings", New Object() {csn, vsn}, Me.GetPointSettingsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPointSettingsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPointSettingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPointSettingsCompleted(Me, New GetPointSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetZoneSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetZoneSettings(ByVal csn As Integer, ByVal vsn As Integer) As String
            ' The zone-settings reply is taken from element 0 like every other operation here and
            ' returned as String.
            Dim results() As Object = Me.Invoke("GetZoneSettings", New Object() {csn, vsn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetZoneSettingsAsync(ByVal csn As Integer, ByVal vsn As Integer)
            Me.GetZoneSettingsAsync(csn, vsn, Nothing)
        End Sub
        
        Public Overloads Sub GetZoneSettingsAsync(ByVal csn As Integer, ByVal vsn As Integer, ByVal userState As Object)
            ' First async call for zone settings wires its completion handler; later calls skip
            ' this branch.
            If (Me.GetZoneSettingsOperationCompleted Is Nothing) Then
                Me.GetZoneSettingsOperationCompleted = AddressOf Me.OnGetZoneSettingsOperationCompleted
            End If
            Me.InvokeAsync("GetZoneSettings", New Object() {csn, vsn}, Me.GetZoneSettingsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetZoneSettingsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetZoneSettingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetZoneSettingsCompleted(Me, New GetZoneSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' MoveInLineSettings sends csn with two strings, vsnStrList and mapStr, both passed as
        ''' plain text whose format this proxy does not check.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveInLineSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MoveInLineSettings(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String) As String
            ' Example: MoveInLineSettings(1, "a", "b") builds {1, "a", "b"}; mixing up the two
            ' strings would still compile and serialize, since both are String.
            Dim results() As Object = Me.Invoke("MoveInLineSettings", New Object() {csn, vsnStrList, mapStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub MoveInLineSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String)
            Me.MoveInLineSettingsAsync(csn, vsnStrList, mapStr, Nothing)
        End Sub
        
        Public Overloads Sub MoveInLineSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String, ByVal userState As Object)
            ' The completion delegate is created on the first async move request and kept for
            ' later calls, as with the other operations.
            If (Me.MoveInLineSettingsOperationCompleted Is Nothing) Then
                Me.MoveInLineSettingsOperationCompleted = AddressOf Me.OnMoveInLineSettingsOperationCompleted
            End If
            ' Starts the call without blocking; the three arguments must keep the same order as in
            ' the synchronous MoveInLineSettings.
            Me.InvokeAsync("MoveInLineSettings", New Object() {csn, vsnStrList, mapStr}, Me.MoveInLineSettingsOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
