' Client-side proxy for a SOAP web service. MainService gives each remote operation a blocking
' method that returns the first value of the reply. It also gives each operation Async overloads
' that send the request in the background and report back through a Completed event. The full
' Async overload lazily builds one SendOrPostCallback per operation and passes the argument array
' to InvokeAsync. When the call finishes, that callback wraps the base class's
' InvokeCompletedEventArgs in an operation-specific EventArgs and raises the matching event, but
' only if a handler is attached. The EventArgs classes further down keep the raw reply array and
' return its first element only after checking for an error or cancellation. Option Strict Off
' lets this whole file use implicit narrowing conversions and late binding.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www
    
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback that is passed to InvokeAsync for CmdDriveLongTimeAlert. It stays
        ''' Nothing until the first async call creates it, and every later call reuses the same
        ''' delegate.
        ''' </summary>
        Private CmdDriveLongTimeAlertOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same lazily created callback as the field above, here for CmdWeiYiAlert. Each operation
        ''' has its own field, so each completion is sent to its own On...OperationCompleted method
        ''' and event.
        ''' </summary>
        Private CmdWeiYiAlertOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CmdCompressModeOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CmdSealAlertOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetLastWebCommans, created the first time GetLastWebCommansAsync runs with
        ''' a userState.
        ''' </summary>
        Private GetLastWebCommansOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDriverListFromVehicleReginfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback for GetDriverListFromVehicle. It is a separate field from the Reginfo variant
        ''' above even though both operations take the same single argument.
        ''' </summary>
        Private GetDriverListFromVehicleOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Raised once for each finished CmdDriveLongTimeAlert async call, including calls that
        ''' failed or were cancelled. Handlers must check Error and Cancelled on the args before
        ''' using the reply.
        ''' </summary>
        Public Event CmdDriveLongTimeAlertCompleted As CmdDriveLongTimeAlertCompletedEventHandler
        
        Public Event CmdWeiYiAlertCompleted As CmdWeiYiAlertCompletedEventHandler
        
        Public Event CmdCompressModeCompleted As CmdCompressModeCompletedEventHandler
        
        Public Event CmdSealAlertCompleted As CmdSealAlertCompletedEventHandler
        
        ''' <summary>
        ''' Raised when GetLastWebCommansAsync completes. There is no separate cancellation event,
        ''' so a cancelled call also arrives here, with Cancelled set.
        ''' </summary>
        Public Event GetLastWebCommansCompleted As GetLastWebCommansCompletedEventHandler
        
        Public Event GetDriverListFromVehicleReginfoCompleted As GetDriverListFromVehicleReginfoCompletedEventHandler
        
        Public Event GetDriverListFromVehicleCompleted As GetDriverListFromVehicleCompletedEventHandler
        
        ''' <summary>
        ''' Starts CmdDriveLongTimeAlert in the background and returns at once; the reply arrives
        ''' through CmdDriveLongTimeAlertCompleted. The base class tracks pending calls by
        ''' userState, so this object is what CancelAsync must be given to cancel this particular
        ''' call.
        ''' </summary>
        Public Overloads Sub CmdDriveLongTimeAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal oprMode As EnumDriveLongTimeAlertOprMode, ByVal workTime As Integer, ByVal restTime As Integer, ByVal userState As Object)
            ' The delegate is created on first use only, so repeated calls share one instance
            ' instead of allocating a new one each time.
            If (Me.CmdDriveLongTimeAlertOperationCompleted Is Nothing) Then
                Me.CmdDriveLongTimeAlertOperationCompleted = AddressOf Me.OnCmdDriveLongTimeAlertOperationCompleted
            End If
            ' The Object array must list the arguments in the same order as the parameters of the
            ' SOAP method named by the string. The base class serializes them by position against
            ' that method's signature, so reordering these six values would send them under the
            ' wrong element names.
            Me.InvokeAsync("CmdDriveLongTimeAlert", New Object() {csn, tidList, cmdSrc, oprMode, workTime, restTime}, Me.CmdDriveLongTimeAlertOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called by the base class when the request finishes. It runs on the synchronization
        ''' context that was current when the Async call started, which for a Windows Forms caller
        ''' is its UI thread.
        ''' </summary>
        Private Sub OnCmdDriveLongTimeAlertOperationCompleted(ByVal arg As Object)
            ' CmdDriveLongTimeAlertCompletedEvent is the hidden delegate field that Visual Basic
            ' declares behind the event. When no handler is attached, the reply and any error in
            ' it are dropped without notice.
            If (Not (Me.CmdDriveLongTimeAlertCompletedEvent) Is Nothing) Then
                ' The base class passes an InvokeCompletedEventArgs boxed as Object. Its Results
                ' holds the deserialized reply array, while Error and Cancelled report a failure
                ' or a CancelAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args are built from the same four values, so the handler gets one
                ' object with the reply, the error, the cancellation flag and the caller's
                ' userState.
                RaiseEvent CmdDriveLongTimeAlertCompleted(Me, New CmdDriveLongTimeAlertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binds the method to a document/literal, wrapped SOAP operation. The action header and
        ''' the request and response namespaces come from this attribute, and the parameters are
        ''' wrapped in one element named after the operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdWeiYiAlert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdWeiYiAlert(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal distance As Integer) As String
            ' Invoke sends the request and blocks the calling thread until the reply arrives. A
            ' SOAP fault surfaces as a SoapException and a transport failure as a WebException, so
            ' callers need to catch around this call.
            Dim results() As Object = Me.Invoke("CmdWeiYiAlert", New Object() {csn, tidList, cmdSrc, distance})
            ' Element 0 of the returned array is the operation's return value. CType to String
            ' converts at runtime, so a Nothing element gives Nothing and an element that cannot
            ' become a String throws InvalidCastException.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState, so the Completed handler cannot
        ''' tell this call apart from others started the same way.
        ''' </summary>
        Public Overloads Sub CmdWeiYiAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal distance As Integer)
            Me.CmdWeiYiAlertAsync(csn, tidList, cmdSrc, distance, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full overload behind the one above. csn, tidList and cmdSrc come first and distance is
        ''' the fourth SOAP argument, matching the synchronous CmdWeiYiAlert.
        ''' </summary>
        Public Overloads Sub CmdWeiYiAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal distance As Integer, ByVal userState As Object)
            If (Me.CmdWeiYiAlertOperationCompleted Is Nothing) Then
                Me.CmdWeiYiAlertOperationCompleted = AddressOf Me.OnCmdWeiYiAlertOperationCompleted
            End If
            ' Uses the same four-element argument order as the synchronous method, so both paths
            ' send an identical request.
            Me.InvokeAsync("CmdWeiYiAlert", New Object() {csn, tidList, cmdSrc, distance}, Me.CmdWeiYiAlertOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Unwraps the base class's completion args and re-raises them as CmdWeiYiAlertCompleted.
        ''' If nothing is subscribed, the outcome, including any Error, is never seen.
        ''' </summary>
        Private Sub OnCmdWeiYiAlertOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdWeiYiAlertCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdWeiYiAlertCompleted(Me, New CmdWeiYiAlertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as CmdWeiYiAlert: the three shared leading arguments, followed by one
        ''' operation-specific value, here compressMode.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdCompressMode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdCompressMode(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal compressMode As EnumCompressMode) As String
            ' compressMode travels as an EnumCompressMode value and is written out by XML
            ' serialization along with the other three arguments.
            Dim results() As Object = Me.Invoke("CmdCompressMode", New Object() {csn, tidList, cmdSrc, compressMode})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState; see the five-argument overload below for how the
        ''' callback is set up.
        ''' </summary>
        Public Overloads Sub CmdCompressModeAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal compressMode As EnumCompressMode)
            Me.CmdCompressModeAsync(csn, tidList, cmdSrc, compressMode, Nothing)
        End Sub
        
        Public Overloads Sub CmdCompressModeAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal compressMode As EnumCompressMode, ByVal userState As Object)
            If (Me.CmdCompressModeOperationCompleted Is Nothing) Then
                Me.CmdCompressModeOperationCompleted = AddressOf Me.OnCmdCompressModeOperationCompleted
            End If
            ' The completion callback is the lazily created CmdCompressModeOperationCompleted
            ' field, so the result reaches CmdCompressModeCompleted.
            Me.InvokeAsync("CmdCompressMode", New Object() {csn, tidList, cmdSrc, compressMode}, Me.CmdCompressModeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Fires CmdCompressModeCompleted only when a handler is attached; otherwise the reply is
        ''' discarded.
        ''' </summary>
        Private Sub OnCmdCompressModeOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdCompressModeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdCompressModeCompleted(Me, New CmdCompressModeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' cmdStr is passed through unchanged; any format it must follow is decided by the service
        ''' and is not checked here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdSealAlert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdSealAlert(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal cmdStr As String) As String
            ' The argument order is csn, tidList, cmdSrc, cmdStr, and it must stay in step with
            ' the method's parameter list.
            Dim results() As Object = Me.Invoke("CmdSealAlert", New Object() {csn, tidList, cmdSrc, cmdStr})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts CmdSealAlert without a userState, so this call cannot be picked out later by
        ''' CancelAsync.
        ''' </summary>
        Public Overloads Sub CmdSealAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal cmdStr As String)
            Me.CmdSealAlertAsync(csn, tidList, cmdSrc, cmdStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the callback once, then queues the request. The returned String reaches the
        ''' caller only through the CmdSealAlertCompleted event args.
        ''' </summary>
        Public Overloads Sub CmdSealAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal cmdStr As String, ByVal userState As Object)
            If (Me.CmdSealAlertOperationCompleted Is Nothing) Then
                Me.CmdSealAlertOperationCompleted = AddressOf Me.OnCmdSealAlertOperationCompleted
            End If
            Me.InvokeAsync("CmdSealAlert", New Object() {csn, tidList, cmdSrc, cmdStr}, Me.CmdSealAlertOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Same unwrapping as the other completion callbacks, feeding
        ''' CmdSealAlertCompletedEventArgs.
        ''' </summary>
        Private Sub OnCmdSealAlertOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdSealAlertCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdSealAlertCompleted(Me, New CmdSealAlertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' An operation with no arguments whose reply is a single String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLastWebCommans", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLastWebCommans() As String
            ' New Object(-1) {} is a zero-length array (upper bound -1), which is how Invoke is
            ' told the operation has no parameters.
            Dim results() As Object = Me.Invoke("GetLastWebCommans", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetLastWebCommansAsync()
            Me.GetLastWebCommansAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetLastWebCommansAsync(ByVal userState As Object)
            If (Me.GetLastWebCommansOperationCompleted Is Nothing) Then
                Me.GetLastWebCommansOperationCompleted = AddressOf Me.OnGetLastWebCommansOperationCompleted
            End If
            ' Sends the same empty argument array as the synchronous call and routes completion to
            ' OnGetLastWebCommansOperationCompleted through the lazily created field.
            Me.InvokeAsync("GetLastWebCommans", New Object(-1) {}, Me.GetLastWebCommansOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetLastWebCommansCompleted with the reply, error, cancellation flag and userState
        ''' from the base class.
        ''' </summary>
        Private Sub OnGetLastWebCommansOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLastWebCommansCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLastWebCommansCompleted(Me, New GetLastWebCommansCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a single Integer argument, csn, and returns the String reply from element 0.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDriverListFromVehicleReginfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDriverListFromVehicleReginfo(ByVal csn As Integer) As String
            Dim results() As Object = Me.Invoke("GetDriverListFromVehicleReginfo", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards csn with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetDriverListFromVehicleReginfoAsync(ByVal csn As Integer)
            Me.GetDriverListFromVehicleReginfoAsync(csn, Nothing)
        End Sub
        
        Public Overloads Sub GetDriverListFromVehicleReginfoAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.GetDriverListFromVehicleReginfoOperationCompleted Is Nothing) Then
                Me.GetDriverListFromVehicleReginfoOperationCompleted = AddressOf Me.OnGetDriverListFromVehicleReginfoOperationCompleted
            End If
            ' The one-element array carries csn as the only wrapped parameter.
            Me.InvokeAsync("GetDriverListFromVehicleReginfo", New Object() {csn}, Me.GetDriverListFromVehicleReginfoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Re-raises the completion as GetDriverListFromVehicleReginfoCompleted when a handler is
        ''' attached.
        ''' </summary>
        Private Sub OnGetDriverListFromVehicleReginfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDriverListFromVehicleReginfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDriverListFromVehicleReginfoCompleted(Me, New GetDriverListFromVehicleReginfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has the same single csn argument as GetDriverListFromVehicleReginfo but a different SOAP
        ''' action and operation name, so the two names must not be swapped when editing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDriverListFromVehicle", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDriverListFromVehicle(ByVal csn As Integer) As String
            Dim results() As Object = Me.Invoke("GetDriverListFromVehicle", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards csn with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetDriverListFromVehicleAsync(ByVal csn As Integer)
            Me.GetDriverListFromVehicleAsync(csn, Nothing)
        End Sub
        
        Public Overloads Sub GetDriverListFromVehicleAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.GetDriverListFromVehicleOperationCompleted Is Nothing) Then
                Me.GetDriverListFromVehicleOperationCompleted = AddressOf Me.OnGetDriverListFromVehicleOperationCompleted
            End If
            ' Sends the request under the operation name GetDriverListFromVehicle. The string must
            ' match that method's name exactly, or the base class cannot find its SOAP mapping.
            Me.InvokeAsync("GetDriverListFromVehicle", New Object() {csn}, Me.GetDriverListFromVehicleOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Fires GetDriverListFromVehicleCompleted with the unwrapped completion data.
        ''' </summary>
        Private Sub OnGetDriverListFromVehicleOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDriverListFromVehicleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDriverListFromVehicleCompleted(Me, New GetDriverListFromVehicleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base CancelAsync but only forwards to it. Cancelling makes the pending
        ''' call with this userState complete with Cancelled set, so its Completed event still
        ''' fires.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only when the URL's host name equals localhost, ignoring case, and its port
        ''' is 1024 or higher. For example, host LOCALHOST on port 8080 gives True, while the same
        ''' host on the default HTTP port 80 gives False. A numeric loopback host gives False
        ''' because only the name is compared.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing returns False before the Uri constructor runs, so the constructor is never
            ' handed a null.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes this constructor throw UriFormatException, which
            ' this method does not catch.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Port is the explicit port or the scheme's default, so an http URL with no port
            ' yields 80 and fails the 1024 test.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Event data for a TaxiCallRecordQueryByPhone completion. The attributes make the debugger
    ''' step over this class and make designers open it as code; they do not change runtime
    ''' behaviour.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TaxiCallRecordQueryByPhoneCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw reply array from InvokeCompletedEventArgs.Results. It is read only after the error
        ''' and cancellation checks in Result have passed.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can construct it. The array reference is stored as
        ''' given, while the exception, flag and userState go to AsyncCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws instead of returning a value when the call failed or was cancelled.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error if
                ' Error is set, and otherwise throws InvalidOperationException if Cancelled is
                ' True. results(0) below is therefore reached only for a call that completed
                ' normally.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is the operation's String return value; a Nothing element gives
                ' Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a TaxiDriverAckRecordQueryByVno completion, with the same reply storage and
    ''' checked Result as the class above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TaxiDriverAckRecordQueryByVnoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Reading Result in a handler for a failed call throws here, so handlers should
                ' test Error first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a TaxiCallUserinfoQueryByPhone completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TaxiCallUserinfoQueryByPhoneCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a TaxiCallUserinfoRegister completion. Its Result is the String in element 0
    ''' of the reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TaxiCallUserinfoRegisterCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a TaxiCallUserinfoUpdate completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TaxiCallUserinfoUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a SearchVehicleListByRoadRect completion; unlike its neighbours, its Result
    ''' is typed Object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SearchVehicleListByRoadRectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The CType to Object below performs no conversion, so callers get whatever object the
        ''' deserializer produced and must test its runtime type before use.
        ''' </summary>
        Public ReadOnly Property Result() As Object
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Object)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a BatchZenriRenDailyReportSampleImport completion; Result is the String in
    ''' element 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BatchZenriRenDailyReportSampleImportCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a BatchZenriRenYearReportImport completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BatchZenriRenYearReportImportCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a BatchZenriRenMonthReportImport completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BatchZenriRenMonthReportImportCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a BatchZenriRenEntireReportImport completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BatchZenriRenEntireReportImportCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a GetTaxiCallRecordByCsnDate completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetTaxiCallRecordByCsnDateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a DeleteTaxiCallRecordBySn completion. Result carries the service's String
    ''' reply, not a success flag checked here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteTaxiCallRecordBySnCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for an UpdateTaxiCallRecordBySn completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateTaxiCallRecordBySnCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for an AddTaxiCallRecord completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AddTaxiCallRecordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a GetTaxiVoiceCallRecordByDateVno completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetTaxiVoiceCallRecordByDateVnoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a GetTaxiVoiceCallRecordByDateTid completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetTaxiVoiceCallRecordByDateTidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a GetTaxiVoiceCallRecordByDateCallPhone completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetTaxiVoiceCallRecordByDateCallPhoneCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a GetTaxiVoiceCallRecordByDate completion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetTaxiVoiceCallRecordByDateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a TaxiCompanyInfoSearchList completion. As in every class here, Result throws
    ''' on error or cancellation and otherwise returns element 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TaxiCompanyInfoSearchListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
