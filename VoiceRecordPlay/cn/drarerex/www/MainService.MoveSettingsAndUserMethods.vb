' Sends SOAP requests for a family of remote web methods that each take an integer csn plus a few
' strings or integers and return one string. Every operation has a blocking function that calls
' Invoke and returns element 0 of the result array, and asynchronous overloads that call
' InvokeAsync with a completion delegate created on first use. When an asynchronous call finishes,
' InvokeAsync hands an InvokeCompletedEventArgs to the matching private completion method, which
' wraps results, error, cancel flag and user state in an operation-specific event args object and
' raises the public Completed event. The name string passed to Invoke or InvokeAsync must match
' the synchronous function carrying the SOAP method attribute, and the object array must list
' arguments in that function's parameter order.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www
    
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Private Sub OnMoveInLineSettingsOperationCompleted(ByVal arg As Object)
            ' VB keeps an event's handlers in a hidden field named after the event plus the suffix
            ' Event, and that field is Nothing until a handler is attached. Testing it first skips
            ' the cast and the event-args allocation when nobody listens, and in that case the
            ' finished call's result and any error it carries are not delivered anywhere.
            If (Not (Me.MoveInLineSettingsCompletedEvent) Is Nothing) Then
                ' InvokeAsync passes an InvokeCompletedEventArgs as the callback argument, so this
                ' cast holds for callbacks registered through InvokeAsync; any other object passed
                ' here would throw InvalidCastException.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failed or cancelled call still reaches handlers, because Error and Cancelled
                ' are copied through, so handlers must check them before using the results.
                ' UserState is the object given to the four-argument async overload, or Nothing
                ' when the shorter overload started the call.
                RaiseEvent MoveInLineSettingsCompleted(Me, New MoveInLineSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveInPointSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MoveInPointSettings(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String) As String
            ' Invoke looks up the SOAP metadata by this method name, serializes the array in
            ' parameter order into a wrapped, literal body whose child elements carry the
            ' parameter names, and blocks until a response or failure arrives. For csn 7,
            ' vsnStrList "A" and mapStr "B" the body holds a MoveInPointSettings element with
            ' children csn 7, vsnStrList A and mapStr B. A SOAP fault surfaces here as a
            ' SoapException thrown to the caller.
            Dim results() As Object = Me.Invoke("MoveInPointSettings", New Object() {csn, vsnStrList, mapStr})
            ' The returned array holds the return value first, followed by any out parameters;
            ' this method has none, so index 0 is the only entry. A Nothing entry stays Nothing
            ' after CType rather than becoming an empty string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MoveInPointSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String)
            ' With Nothing as userState, handlers of MoveInPointSettingsCompleted receive Nothing
            ' in UserState and cannot tell this call apart from other concurrent calls started the
            ' same way.
            Me.MoveInPointSettingsAsync(csn, vsnStrList, mapStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MoveInPointSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String, ByVal userState As Object)
            ' The completion delegate is built on the first asynchronous call and then kept in the
            ' field, so every later call of this operation reuses the same SendOrPostCallback
            ' instead of allocating a new one.
            If (Me.MoveInPointSettingsOperationCompleted Is Nothing) Then
                Me.MoveInPointSettingsOperationCompleted = AddressOf Me.OnMoveInPointSettingsOperationCompleted
            End If
            ' InvokeAsync returns at once while the request runs in the background. The callback
            ' is posted through the synchronization context captured at this point, so in a UI
            ' application the completed event fires on the thread that started the call.
            Me.InvokeAsync("MoveInPointSettings", New Object() {csn, vsnStrList, mapStr}, Me.MoveInPointSettingsOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnMoveInPointSettingsOperationCompleted(ByVal arg As Object)
            ' Same listener check as the other completion methods: with no subscriber to
            ' MoveInPointSettingsCompleted the outcome stops here.
            If (Not (Me.MoveInPointSettingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MoveInPointSettingsCompleted(Me, New MoveInPointSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveInZoneSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MoveInZoneSettings(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String) As String
            ' Here the SOAP action, the request element and the lookup string all use the name
            ' MoveInZoneSettings. Renaming this function without changing the string would leave
            ' Invoke unable to find the method's metadata at run time, with no compile-time error.
            Dim results() As Object = Me.Invoke("MoveInZoneSettings", New Object() {csn, vsnStrList, mapStr})
            ' The service's string is returned unchanged; any parsing of its contents is left to
            ' the caller.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MoveInZoneSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String)
            ' Forwards with a Nothing userState, so the completed event carries no caller token
            ' for this call.
            Me.MoveInZoneSettingsAsync(csn, vsnStrList, mapStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MoveInZoneSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String, ByVal userState As Object)
            If (Me.MoveInZoneSettingsOperationCompleted Is Nothing) Then
                ' AddressOf binds the private completion method of this instance, so the callback
                ' raises MoveInZoneSettingsCompleted on the same proxy that started the request.
                Me.MoveInZoneSettingsOperationCompleted = AddressOf Me.OnMoveInZoneSettingsOperationCompleted
            End If
            ' The name string must be the synchronous function's name, not this Async method's,
            ' because the metadata lookup is by that name.
            Me.InvokeAsync("MoveInZoneSettings", New Object() {csn, vsnStrList, mapStr}, Me.MoveInZoneSettingsOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnMoveInZoneSettingsOperationCompleted(ByVal arg As Object)
            ' Nothing is raised when MoveInZoneSettingsCompleted has no handlers.
            If (Not (Me.MoveInZoneSettingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed whole; the string reply sits at index 0 of that array when the
                ' call succeeded.
                RaiseEvent MoveInZoneSettingsCompleted(Me, New MoveInZoneSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveOutLineSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MoveOutLineSettings(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String) As String
            ' Same three-argument shape as the MoveIn operations: csn, vsnStrList and mapStr go
            ' out in that order. Because the array is typed Object, swapping the two strings
            ' compiles and sends each value under the other element name.
            Dim results() As Object = Me.Invoke("MoveOutLineSettings", New Object() {csn, vsnStrList, mapStr})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MoveOutLineSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String)
            ' Shorter overload; the call proceeds exactly as the four-argument version with
            ' userState Nothing.
            Me.MoveOutLineSettingsAsync(csn, vsnStrList, mapStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MoveOutLineSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String, ByVal userState As Object)
            If (Me.MoveOutLineSettingsOperationCompleted Is Nothing) Then
                ' Set once per proxy instance and reused by every later MoveOutLineSettingsAsync
                ' call.
                Me.MoveOutLineSettingsOperationCompleted = AddressOf Me.OnMoveOutLineSettingsOperationCompleted
            End If
            ' The argument array must mirror the blocking function's parameters, since both paths
            ' share the same method metadata.
            Me.InvokeAsync("MoveOutLineSettings", New Object() {csn, vsnStrList, mapStr}, Me.MoveOutLineSettingsOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnMoveOutLineSettingsOperationCompleted(ByVal arg As Object)
            ' An absent handler means the reply and any exception it carries are dropped.
            If (Not (Me.MoveOutLineSettingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is copied so handlers can tell an aborted request from a completed
                ' one.
                RaiseEvent MoveOutLineSettingsCompleted(Me, New MoveOutLineSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveOutPointSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MoveOutPointSettings(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String) As String
            ' Blocks the calling thread until the MoveOutPointSettings reply arrives or the
            ' request fails; on a UI thread the asynchronous overloads avoid that wait.
            Dim results() As Object = Me.Invoke("MoveOutPointSettings", New Object() {csn, vsnStrList, mapStr})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MoveOutPointSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String)
            ' Forwards with userState Nothing.
            Me.MoveOutPointSettingsAsync(csn, vsnStrList, mapStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MoveOutPointSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String, ByVal userState As Object)
            If (Me.MoveOutPointSettingsOperationCompleted Is Nothing) Then
                ' Created only while the field is still Nothing, so repeated calls keep the first
                ' delegate.
                Me.MoveOutPointSettingsOperationCompleted = AddressOf Me.OnMoveOutPointSettingsOperationCompleted
            End If
            ' userState travels with the request and comes back unchanged in the event args,
            ' letting one handler match replies to the calls that caused them.
            Me.InvokeAsync("MoveOutPointSettings", New Object() {csn, vsnStrList, mapStr}, Me.MoveOutPointSettingsOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnMoveOutPointSettingsOperationCompleted(ByVal arg As Object)
            ' Skips the cast and event construction when MoveOutPointSettingsCompleted has no
            ' subscribers.
            If (Not (Me.MoveOutPointSettingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MoveOutPointSettingsCompleted(Me, New MoveOutPointSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveOutZoneSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MoveOutZoneSettings(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String) As String
            ' Sends csn as an integer element and the two strings as text elements, in parameter
            ' order, under the MoveOutZoneSettings action.
            Dim results() As Object = Me.Invoke("MoveOutZoneSettings", New Object() {csn, vsnStrList, mapStr})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MoveOutZoneSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String)
            ' Forwards with a Nothing userState.
            Me.MoveOutZoneSettingsAsync(csn, vsnStrList, mapStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MoveOutZoneSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal mapStr As String, ByVal userState As Object)
            If (Me.MoveOutZoneSettingsOperationCompleted Is Nothing) Then
                Me.MoveOutZoneSettingsOperationCompleted = AddressOf Me.OnMoveOutZoneSettingsOperationCompleted
            End If
            ' Returns before the request completes; the outcome arrives only through
            ' MoveOutZoneSettingsCompleted.
            Me.InvokeAsync("MoveOutZoneSettings", New Object() {csn, vsnStrList, mapStr}, Me.MoveOutZoneSettingsOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnMoveOutZoneSettingsOperationCompleted(ByVal arg As Object)
            ' No subscribers means the completion is not observed anywhere.
            If (Not (Me.MoveOutZoneSettingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MoveOutZoneSettingsCompleted(Me, New MoveOutZoneSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveOutLineAllSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MoveOutLineAllSettings(ByVal csn As Integer, ByVal vsnStrList As String) As String
            ' The All variants send only csn and vsnStrList, so the request carries two child
            ' elements and the array must hold exactly these two values in this order.
            Dim results() As Object = Me.Invoke("MoveOutLineAllSettings", New Object() {csn, vsnStrList})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MoveOutLineAllSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String)
            ' Three-argument overload with userState Nothing.
            Me.MoveOutLineAllSettingsAsync(csn, vsnStrList, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MoveOutLineAllSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal userState As Object)
            ' Lazily creates the delegate on the first asynchronous MoveOutLineAllSettings call.
            If (Me.MoveOutLineAllSettingsOperationCompleted Is Nothing) Then
                Me.MoveOutLineAllSettingsOperationCompleted = AddressOf Me.OnMoveOutLineAllSettingsOperationCompleted
            End If
            ' Same two-element array as the blocking function; adding an element here without a
            ' matching parameter would break serialization at run time.
            Me.InvokeAsync("MoveOutLineAllSettings", New Object() {csn, vsnStrList}, Me.MoveOutLineAllSettingsOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnMoveOutLineAllSettingsOperationCompleted(ByVal arg As Object)
            ' Drops the completion when MoveOutLineAllSettingsCompleted has no handlers.
            If (Not (Me.MoveOutLineAllSettingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MoveOutLineAllSettingsCompleted(Me, New MoveOutLineAllSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveOutPointAllSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MoveOutPointAllSettings(ByVal csn As Integer, ByVal vsnStrList As String) As String
            ' Two-argument request under the MoveOutPointAllSettings action; the reply string is
            ' element 0.
            Dim results() As Object = Me.Invoke("MoveOutPointAllSettings", New Object() {csn, vsnStrList})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MoveOutPointAllSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String)
            ' Forwards with userState Nothing.
            Me.MoveOutPointAllSettingsAsync(csn, vsnStrList, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MoveOutPointAllSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal userState As Object)
            If (Me.MoveOutPointAllSettingsOperationCompleted Is Nothing) Then
                Me.MoveOutPointAllSettingsOperationCompleted = AddressOf Me.OnMoveOutPointAllSettingsOperationCompleted
            End If
            ' Starts the background request and returns immediately.
            Me.InvokeAsync("MoveOutPointAllSettings", New Object() {csn, vsnStrList}, Me.MoveOutPointAllSettingsOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnMoveOutPointAllSettingsOperationCompleted(ByVal arg As Object)
            ' No handler, no event, and any error in the result is not seen.
            If (Not (Me.MoveOutPointAllSettingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MoveOutPointAllSettingsCompleted(Me, New MoveOutPointAllSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveOutZoneAllSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MoveOutZoneAllSettings(ByVal csn As Integer, ByVal vsnStrList As String) As String
            ' Two-argument request under the MoveOutZoneAllSettings action, following the same
            ' layout as the other All variants.
            Dim results() As Object = Me.Invoke("MoveOutZoneAllSettings", New Object() {csn, vsnStrList})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MoveOutZoneAllSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String)
            ' Forwards with userState Nothing.
            Me.MoveOutZoneAllSettingsAsync(csn, vsnStrList, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MoveOutZoneAllSettingsAsync(ByVal csn As Integer, ByVal vsnStrList As String, ByVal userState As Object)
            If (Me.MoveOutZoneAllSettingsOperationCompleted Is Nothing) Then
                Me.MoveOutZoneAllSettingsOperationCompleted = AddressOf Me.OnMoveOutZoneAllSettingsOperationCompleted
            End If
            ' The reply reaches the caller only via MoveOutZoneAllSettingsCompleted.
            Me.InvokeAsync("MoveOutZoneAllSettings", New Object() {csn, vsnStrList}, Me.MoveOutZoneAllSettingsOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnMoveOutZoneAllSettingsOperationCompleted(ByVal arg As Object)
            ' Completion is dropped when nobody subscribes.
            If (Not (Me.MoveOutZoneAllSettingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MoveOutZoneAllSettingsCompleted(Me, New MoveOutZoneAllSettingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveUsersToOther", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MoveUsersToOther(ByVal csn As Integer, ByVal centersnSrcStrList As String, ByVal dstCsn As Integer) As String
            ' Mixes two integers and one string: csn and dstCsn travel as integer elements and
            ' centersnSrcStrList as text, in the order csn, centersnSrcStrList, dstCsn. Swapping
            ' csn and dstCsn in the array compiles and sends each number under the other element
            ' name.
            Dim results() As Object = Me.Invoke("MoveUsersToOther", New Object() {csn, centersnSrcStrList, dstCsn})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MoveUsersToOtherAsync(ByVal csn As Integer, ByVal centersnSrcStrList As String, ByVal dstCsn As Integer)
            ' Forwards with a Nothing userState.
            Me.MoveUsersToOtherAsync(csn, centersnSrcStrList, dstCsn, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MoveUsersToOtherAsync(ByVal csn As Integer, ByVal centersnSrcStrList As String, ByVal dstCsn As Integer, ByVal userState As Object)
            If (Me.MoveUsersToOtherOperationCompleted Is Nothing) Then
                Me.MoveUsersToOtherOperationCompleted = AddressOf Me.OnMoveUsersToOtherOperationCompleted
            End If
            ' The three-element array must keep the same order as the blocking MoveUsersToOther
            ' function.
            Me.InvokeAsync("MoveUsersToOther", New Object() {csn, centersnSrcStrList, dstCsn}, Me.MoveUsersToOtherOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnMoveUsersToOtherOperationCompleted(ByVal arg As Object)
            If (Not (Me.MoveUsersToOtherCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive Error set and Cancelled copied through, even when no result
                ' came back.
                RaiseEvent MoveUsersToOtherCompleted(Me, New MoveUsersToOtherCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExportAllUserinfoInCurrentUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExportAllUserinfoInCurrentUser(ByVal csn As Integer) As String
            ' Single-argument call: the request carries only csn, and the whole reply comes back
            ' as one string, however large, which this method holds entirely in memory.
            Dim results() As Object = Me.Invoke("ExportAllUserinfoInCurrentUser", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ExportAllUserinfoInCurrentUserAsync(ByVal csn As Integer)
            ' Forwards with userState Nothing.
            Me.ExportAllUserinfoInCurrentUserAsync(csn, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ExportAllUserinfoInCurrentUserAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.ExportAllUserinfoInCurrentUserOperationCompleted Is Nothing) Then
                Me.ExportAllUserinfoInCurrentUserOperationCompleted = AddressOf Me.OnExportAllUserinfoInCurrentUserOperationCompleted
            End If
            ' One-element array holding csn; the callback later raises
            ' ExportAllUserinfoInCurrentUserCompleted.
            Me.InvokeAsync("ExportAllUserinfoInCurrentUser", New Object() {csn}, Me.ExportAllUserinfoInCurrentUserOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnExportAllUserinfoInCurrentUserOperationCompleted(ByVal arg As Object)
            ' The reply is discarded when no handler is attached.
            If (Not (Me.ExportAllUserinfoInCurrentUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExportAllUserinfoInCurrentUserCompleted(Me, New ExportAllUserinfoInCurrentUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllUnRegisterVehicles", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllUnRegisterVehicles(ByVal csn As Integer) As String
            ' Another single-argument request; only csn is sent and the reply string is returned
            ' unchanged.
            Dim results() As Object = Me.Invoke("GetAllUnRegisterVehicles", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllUnRegisterVehiclesAsync(ByVal csn As Integer)
            ' Forwards with userState Nothing.
            Me.GetAllUnRegisterVehiclesAsync(csn, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllUnRegisterVehiclesAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.GetAllUnRegisterVehiclesOperationCompleted Is Nothing) Then
                Me.GetAllUnRegisterVehiclesOperationCompleted = AddressOf Me.OnGetAllUnRegisterVehiclesOperationCompleted
            End If
            ' Starts the request in the background; the delegate field was set just above when
            ' this was the first call.
            Me.InvokeAsync("GetAllUnRegisterVehicles", New Object() {csn}, Me.GetAllUnRegisterVehiclesOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnGetAllUnRegisterVehiclesOperationCompleted(ByVal arg As Object)
            ' No subscriber means no event and no visible error.
            If (Not (Me.GetAllUnRegisterVehiclesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAllUnRegisterVehiclesCompleted(Me, New GetAllUnRegisterVehiclesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SyncUsersObjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SyncUsersObjects(ByVal csn As Integer, ByVal csnSrc As Integer, ByVal dstCsnStr As String) As String
            ' csn and csnSrc are both integers at positions 0 and 1 of the array, so passing them
            ' in the wrong order still compiles and serializes, sending each number under the
            ' other element name; dstCsnStr follows as text.
            Dim results() As Object = Me.Invoke("SyncUsersObjects", New Object() {csn, csnSrc, dstCsnStr})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SyncUsersObjectsAsync(ByVal csn As Integer, ByVal csnSrc As Integer, ByVal dstCsnStr As String)
            ' Forwards with a Nothing userState.
            Me.SyncUsersObjectsAsync(csn, csnSrc, dstCsnStr, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SyncUsersObjectsAsync(ByVal csn As Integer, ByVal csnSrc As Integer, ByVal dstCsnStr As String, ByVal userState As Object)
            If (Me.SyncUsersObjectsOperationCompleted Is Nothing) Then
                Me.SyncUsersObjectsOperationCompleted = AddressOf Me.OnSyncUsersObjectsOperationCompleted
            End If
            ' userState is returned unchanged in SyncUsersObjectsCompletedEventArgs, so callers
            ' can pass, for example, the value of csnSrc to recognise which sync finished.
            Me.InvokeAsync("SyncUsersObjects", New Object() {csn, csnSrc, dstCsnStr}, Me.SyncUsersObjectsOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnSyncUsersObjectsOperationCompleted(ByVal arg As Object)
            ' Completion is dropped when SyncUsersObjectsCompleted has no handlers.
            If (Not (Me.SyncUsersObjectsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SyncUsersObjectsCompleted(Me, New SyncUsersObjectsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataSearchSender", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataSearchSender(ByVal csn As Integer, ByVal senderName As String) As String
            ' Sends csn and senderName as two elements; a Nothing senderName is passed on to the
            ' serializer as is.
            Dim results() As Object = Me.Invoke("FiveDataSearchSender", New Object() {csn, senderName})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataSearchSenderAsync(ByVal csn As Integer, ByVal senderName As String)
            ' Forwards with userState Nothing.
            Me.FiveDataSearchSenderAsync(csn, senderName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FiveDataSearchSenderAsync(ByVal csn As Integer, ByVal senderName As String, ByVal userState As Object)
            If (Me.FiveDataSearchSenderOperationCompleted Is Nothing) Then
                Me.FiveDataSearchSenderOperationCompleted = AddressOf Me.OnFiveDataSearchSenderOperationCompleted
            End If
            ' Two-element array in the same order as the blocking FiveDataSearchSender function.
            Me.InvokeAsync("FiveDataSearchSender", New Object() {csn, senderName}, Me.FiveDataSearchSenderOperationCompleted, userState)
        End Sub
        
        '''<remarks/>
        Private Sub OnFiveDataSearchSenderOperationCompleted(ByVal arg As Object)
            ' No handlers means the search reply is not delivered.
            If (Not (Me.FiveDataSearchSenderCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FiveDataSearchSenderCompleted(Me, New FiveDataSearchSenderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataSearchSendAddr", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataSearchSendAddr(ByVal csn As Integer, ByVal sendAddr As String) As String
            ' Sends csn and sendAddr under the FiveDataSearchSendAddr action and returns the reply
            ' string from index 0.
            Dim results() As Object = Me.Invoke("FiveDataSearchSendAddr", New Object() {csn, sendAddr})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FiveDataSearchSendAddrAsync(ByVal csn As Integer, ByVal sendAddr As String)
            ' Passes Nothing as the user state to the three-argument overload, so handlers cannot
            ' tell these calls apart by UserState.
            Me.FiveDataSearchSendAddrAsync(csn, sendAddr, Nothing)
        End Sub
        
    End Class
    
End Namespace
