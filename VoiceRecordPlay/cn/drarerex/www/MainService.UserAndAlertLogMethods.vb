' Exposes remote SOAP operations as client calls. Each operation here has a blocking function that
' calls Invoke and casts the first result to String. It also has two Async subs that call
' InvokeAsync, and a private callback that turns the completion into a typed event. Caller
' arguments go into a positional Object array and pass through the base SoapHttpClientProtocol to
' the server. They come back either as results(0) or as the Results array inside the completion
' event args. The only per-instance state used here is one cached SendOrPostCallback field per
' operation, created on the first async call and reused afterwards.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www

    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Overload without user state: it forwards Nothing as userState, so the completion event's
        ''' UserState is Nothing and handlers cannot use it to tell concurrent calls of this
        ''' operation apart.
        ''' </summary>
        Public Overloads Sub GetAllNextLevelSubUsersByCenterSNAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal serviceType As Integer)
            Me.GetAllNextLevelSubUsersByCenterSNAsync(centersn, userName, pass, isTidLogin, serviceType, Nothing)
        End Sub

        ''' <summary>
        ''' Starts the operation without blocking; the result arrives later through the
        ''' GetAllNextLevelSubUsersByCenterSNCompleted event, not as a return value. The operation
        ''' name string must match a method of this class that carries the SOAP metadata, because
        ''' InvokeAsync takes the request shape from that method.
        ''' </summary>
        Public Overloads Sub GetAllNextLevelSubUsersByCenterSNAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal serviceType As Integer, ByVal userState As Object)
            ' The callback delegate is built only when the field is still Nothing and is then
            ' cached, so later async calls reuse the same delegate instead of allocating a new
            ' one.
            If (Me.GetAllNextLevelSubUsersByCenterSNOperationCompleted Is Nothing) Then
                Me.GetAllNextLevelSubUsersByCenterSNOperationCompleted = AddressOf Me.OnGetAllNextLevelSubUsersByCenterSNOperationCompleted
            End If
            ' Arguments are listed in the remote operation's parameter order; InvokeAsync maps
            ' them by position, so reordering this array would send values under the wrong element
            ' names.
            Me.InvokeAsync("GetAllNextLevelSubUsersByCenterSN", New Object() {centersn, userName, pass, isTidLogin, serviceType}, Me.GetAllNextLevelSubUsersByCenterSNOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Completion handler given to InvokeAsync; the base class invokes it through the
        ''' synchronization context captured when the call started, so in a UI application the event
        ''' handlers run on the thread that started the call.
        ''' </summary>
        Private Sub OnGetAllNextLevelSubUsersByCenterSNOperationCompleted(ByVal arg As Object)
            ' Tests the event's implicit backing field: with no subscriber the completion is
            ' dropped and no event args object is built.
            If (Not (Me.GetAllNextLevelSubUsersByCenterSNCompletedEvent) Is Nothing) Then
                ' The callback takes Object, so this cast recovers the base class's completion
                ' data: Results holds the deserialized return values, Error any failure, and
                ' Cancelled whether the call was cancelled.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed on unchanged, so a failed call reaches handlers
                ' as data in the event args rather than as an exception thrown here.
                RaiseEvent GetAllNextLevelSubUsersByCenterSNCompleted(Me, New GetAllNextLevelSubUsersByCenterSNCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Document/literal wrapped binding: the request body is one element named after the
        ''' operation, with one child per parameter named after that parameter. Renaming a parameter
        ''' of this function therefore changes the XML sent to the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllSubObjectByCenterSN", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetAllSubObjectByCenterSN(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal serviceType As Integer) As String
            ' Blocks the calling thread until the response arrives; transport failures and SOAP
            ' faults surface as exceptions thrown from Invoke, not as a returned value.
            Dim results() As Object = Me.Invoke("GetAllSubObjectByCenterSN", New Object() {centersn, userName, pass, isTidLogin, serviceType})
            ' The response carries a single return value at index 0; CType passes Nothing through
            ' as Nothing and throws InvalidCastException if the value is not a String.
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Delegates to the full overload with a Nothing user state; the outcome is observable only
        ''' through GetAllSubObjectByCenterSNCompleted.
        ''' </summary>
        Public Overloads Sub GetAllSubObjectByCenterSNAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal serviceType As Integer)
            Me.GetAllSubObjectByCenterSNAsync(centersn, userName, pass, isTidLogin, serviceType, Nothing)
        End Sub

        ''' <summary>
        ''' Non-blocking twin of GetAllSubObjectByCenterSN, sending the same five values in the same
        ''' order.
        ''' </summary>
        Public Overloads Sub GetAllSubObjectByCenterSNAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal serviceType As Integer, ByVal userState As Object)
            ' Lazily binds the cached callback field to the private handler below; every later
            ' call skips this branch.
            If (Me.GetAllSubObjectByCenterSNOperationCompleted Is Nothing) Then
                Me.GetAllSubObjectByCenterSNOperationCompleted = AddressOf Me.OnGetAllSubObjectByCenterSNOperationCompleted
            End If
            ' userState is carried untouched to the completion args, which is how a handler
            ' matches a completion to its call when several are in flight.
            Me.InvokeAsync("GetAllSubObjectByCenterSN", New Object() {centersn, userName, pass, isTidLogin, serviceType}, Me.GetAllSubObjectByCenterSNOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Converts the untyped completion into GetAllSubObjectByCenterSNCompletedEventArgs so
        ''' subscribers receive a typed result.
        ''' </summary>
        Private Sub OnGetAllSubObjectByCenterSNOperationCompleted(ByVal arg As Object)
            ' Skips all work when nobody has subscribed to GetAllSubObjectByCenterSNCompleted.
            If (Not (Me.GetAllSubObjectByCenterSNCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAllSubObjectByCenterSNCompleted(Me, New GetAllSubObjectByCenterSNCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same wrapped literal binding as the operations above; newUserStr is sent as a plain
        ''' string, and this client does not inspect or validate its content.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateUserByCenterSN", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function CreateUserByCenterSN(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal newUserStr As String) As String
            ' The five values become the request element's children in declaration order:
            ' centersn, userName, pass, isTidLogin, newUserStr.
            Dim results() As Object = Me.Invoke("CreateUserByCenterSN", New Object() {centersn, userName, pass, isTidLogin, newUserStr})
            ' Whatever string the server returns is handed back as is; interpreting it is left to
            ' the caller.
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Overload without user state; the outcome is available only through the
        ''' CreateUserByCenterSNCompleted event.
        ''' </summary>
        Public Overloads Sub CreateUserByCenterSNAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal newUserStr As String)
            Me.CreateUserByCenterSNAsync(centersn, userName, pass, isTidLogin, newUserStr, Nothing)
        End Sub

        ''' <summary>
        ''' Starts CreateUserByCenterSN asynchronously and returns at once; exceptions from the call
        ''' arrive later in the event's Error property.
        ''' </summary>
        Public Overloads Sub CreateUserByCenterSNAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal newUserStr As String, ByVal userState As Object)
            If (Me.CreateUserByCenterSNOperationCompleted Is Nothing) Then
                Me.CreateUserByCenterSNOperationCompleted = AddressOf Me.OnCreateUserByCenterSNOperationCompleted
            End If
            ' The operation name passed here must stay identical to the one in the blocking
            ' function, since both resolve the same SOAP metadata by that name.
            Me.InvokeAsync("CreateUserByCenterSN", New Object() {centersn, userName, pass, isTidLogin, newUserStr}, Me.CreateUserByCenterSNOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Wraps the generic completion into CreateUserByCenterSNCompletedEventArgs before raising
        ''' the typed event.
        ''' </summary>
        Private Sub OnCreateUserByCenterSNOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateUserByCenterSNCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateUserByCenterSNCompleted(Me, New CreateUserByCenterSNCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' ModifyUserByCenterSN has exactly the same parameter list as CreateUserByCenterSN. On the
        ''' wire, only the SOAP action and the operation name tell the two requests apart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ModifyUserByCenterSN", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ModifyUserByCenterSN(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal newUserStr As String) As String
            ' Positional arguments for the modify request, in the same order as the function's
            ' parameters.
            Dim results() As Object = Me.Invoke("ModifyUserByCenterSN", New Object() {centersn, userName, pass, isTidLogin, newUserStr})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Overload without user state; the result is available only through
        ''' ModifyUserByCenterSNCompleted.
        ''' </summary>
        Public Overloads Sub ModifyUserByCenterSNAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal newUserStr As String)
            Me.ModifyUserByCenterSNAsync(centersn, userName, pass, isTidLogin, newUserStr, Nothing)
        End Sub

        ''' <summary>
        ''' Non-blocking form of ModifyUserByCenterSN; it reuses one cached callback for every call
        ''' on this instance.
        ''' </summary>
        Public Overloads Sub ModifyUserByCenterSNAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal newUserStr As String, ByVal userState As Object)
            If (Me.ModifyUserByCenterSNOperationCompleted Is Nothing) Then
                Me.ModifyUserByCenterSNOperationCompleted = AddressOf Me.OnModifyUserByCenterSNOperationCompleted
            End If
            Me.InvokeAsync("ModifyUserByCenterSN", New Object() {centersn, userName, pass, isTidLogin, newUserStr}, Me.ModifyUserByCenterSNOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises ModifyUserByCenterSNCompleted with the base class's results, error, cancellation
        ''' flag and user state, only when a handler is attached.
        ''' </summary>
        Private Sub OnModifyUserByCenterSNOperationCompleted(ByVal arg As Object)
            If (Not (Me.ModifyUserByCenterSNCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ModifyUserByCenterSNCompleted(Me, New ModifyUserByCenterSNCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Delete also takes a parameter named newUserStr. Because the wrapped style uses parameter
        ''' names as element names, renaming it here would change the element name sent in the
        ''' request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteUserByCenterSN", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function DeleteUserByCenterSN(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal newUserStr As String) As String
            ' Sends the same five-value shape as create and modify, under the DeleteUserByCenterSN
            ' operation name.
            Dim results() As Object = Me.Invoke("DeleteUserByCenterSN", New Object() {centersn, userName, pass, isTidLogin, newUserStr})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Overload without user state; handlers of DeleteUserByCenterSNCompleted receive Nothing
        ''' as UserState.
        ''' </summary>
        Public Overloads Sub DeleteUserByCenterSNAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal newUserStr As String)
            Me.DeleteUserByCenterSNAsync(centersn, userName, pass, isTidLogin, newUserStr, Nothing)
        End Sub

        ''' <summary>
        ''' Asynchronous delete request; it returns before the server responds.
        ''' </summary>
        Public Overloads Sub DeleteUserByCenterSNAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal newUserStr As String, ByVal userState As Object)
            If (Me.DeleteUserByCenterSNOperationCompleted Is Nothing) Then
                Me.DeleteUserByCenterSNOperationCompleted = AddressOf Me.OnDeleteUserByCenterSNOperationCompleted
            End If
            Me.InvokeAsync("DeleteUserByCenterSN", New Object() {centersn, userName, pass, isTidLogin, newUserStr}, Me.DeleteUserByCenterSNOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises DeleteUserByCenterSNCompleted only when subscribers exist; otherwise the outcome,
        ''' including any error, is discarded.
        ''' </summary>
        Private Sub OnDeleteUserByCenterSNOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteUserByCenterSNCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteUserByCenterSNCompleted(Me, New DeleteUserByCenterSNCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' MoveVehicleFromUser and MoveVehicleToUser share an identical signature and differ only
        ''' in operation name. Swapping the names in either Invoke call would silently reverse the
        ''' request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveVehicleFromUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function MoveVehicleFromUser(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal movingStr As String) As String
            ' movingStr is passed through unchanged as the fifth element of the request.
            Dim results() As Object = Me.Invoke("MoveVehicleFromUser", New Object() {centersn, userName, pass, isTidLogin, movingStr})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Overload without user state for MoveVehicleFromUserAsync.
        ''' </summary>
        Public Overloads Sub MoveVehicleFromUserAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal movingStr As String)
            Me.MoveVehicleFromUserAsync(centersn, userName, pass, isTidLogin, movingStr, Nothing)
        End Sub

        ''' <summary>
        ''' Starts MoveVehicleFromUser without blocking; the result comes through
        ''' MoveVehicleFromUserCompleted.
        ''' </summary>
        Public Overloads Sub MoveVehicleFromUserAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal movingStr As String, ByVal userState As Object)
            If (Me.MoveVehicleFromUserOperationCompleted Is Nothing) Then
                Me.MoveVehicleFromUserOperationCompleted = AddressOf Me.OnMoveVehicleFromUserOperationCompleted
            End If
            Me.InvokeAsync("MoveVehicleFromUser", New Object() {centersn, userName, pass, isTidLogin, movingStr}, Me.MoveVehicleFromUserOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Typed-event bridge for MoveVehicleFromUser completions.
        ''' </summary>
        Private Sub OnMoveVehicleFromUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.MoveVehicleFromUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MoveVehicleFromUserCompleted(Me, New MoveVehicleFromUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Counterpart of MoveVehicleFromUser with the same five parameters, sent under the
        ''' MoveVehicleToUser operation name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveVehicleToUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function MoveVehicleToUser(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal movingStr As String) As String
            ' Blocking call; the server's reply string comes back from index 0 of the results
            ' array.
            Dim results() As Object = Me.Invoke("MoveVehicleToUser", New Object() {centersn, userName, pass, isTidLogin, movingStr})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Overload without user state for MoveVehicleToUserAsync.
        ''' </summary>
        Public Overloads Sub MoveVehicleToUserAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal movingStr As String)
            Me.MoveVehicleToUserAsync(centersn, userName, pass, isTidLogin, movingStr, Nothing)
        End Sub

        ''' <summary>
        ''' Asynchronous form of MoveVehicleToUser, using its own cached callback field, separate
        ''' from the MoveVehicleFromUser one.
        ''' </summary>
        Public Overloads Sub MoveVehicleToUserAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal movingStr As String, ByVal userState As Object)
            If (Me.MoveVehicleToUserOperationCompleted Is Nothing) Then
                Me.MoveVehicleToUserOperationCompleted = AddressOf Me.OnMoveVehicleToUserOperationCompleted
            End If
            Me.InvokeAsync("MoveVehicleToUser", New Object() {centersn, userName, pass, isTidLogin, movingStr}, Me.MoveVehicleToUserOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises MoveVehicleToUserCompleted with the completion data when a handler is attached.
        ''' </summary>
        Private Sub OnMoveVehicleToUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.MoveVehicleToUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MoveVehicleToUserCompleted(Me, New MoveVehicleToUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Unlike the user operations above, this one sends no userName or pass. Its six values end
        ''' with two Boolean flags that follow the three strings.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MoveGroupsToDstGroup", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function MoveGroupsToDstGroup(ByVal centersn As Integer, ByVal srcGroupsStr As String, ByVal dstGroupStr As String, ByVal srcVehiclesStr As String, ByVal isContainsGroup As Boolean, ByVal isEntireCopy As Boolean) As String
            ' The order is centersn, srcGroupsStr, dstGroupStr, srcVehiclesStr, isContainsGroup,
            ' isEntireCopy. Swapping the two Booleans would still serialize without error but
            ' would send each flag under the other's element.
            Dim results() As Object = Me.Invoke("MoveGroupsToDstGroup", New Object() {centersn, srcGroupsStr, dstGroupStr, srcVehiclesStr, isContainsGroup, isEntireCopy})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Overload without user state; it passes all six operation values and Nothing.
        ''' </summary>
        Public Overloads Sub MoveGroupsToDstGroupAsync(ByVal centersn As Integer, ByVal srcGroupsStr As String, ByVal dstGroupStr As String, ByVal srcVehiclesStr As String, ByVal isContainsGroup As Boolean, ByVal isEntireCopy As Boolean)
            Me.MoveGroupsToDstGroupAsync(centersn, srcGroupsStr, dstGroupStr, srcVehiclesStr, isContainsGroup, isEntireCopy, Nothing)
        End Sub

        ''' <summary>
        ''' Non-blocking form of MoveGroupsToDstGroup, with seven parameters counting userState.
        ''' </summary>
        Public Overloads Sub MoveGroupsToDstGroupAsync(ByVal centersn As Integer, ByVal srcGroupsStr As String, ByVal dstGroupStr As String, ByVal srcVehiclesStr As String, ByVal isContainsGroup As Boolean, ByVal isEntireCopy As Boolean, ByVal userState As Object)
            If (Me.MoveGroupsToDstGroupOperationCompleted Is Nothing) Then
                Me.MoveGroupsToDstGroupOperationCompleted = AddressOf Me.OnMoveGroupsToDstGroupOperationCompleted
            End If
            ' The array must mirror the blocking function's parameter order, because both go
            ' through the same SOAP metadata.
            Me.InvokeAsync("MoveGroupsToDstGroup", New Object() {centersn, srcGroupsStr, dstGroupStr, srcVehiclesStr, isContainsGroup, isEntireCopy}, Me.MoveGroupsToDstGroupOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises MoveGroupsToDstGroupCompleted with the wrapped completion data when subscribed.
        ''' </summary>
        Private Sub OnMoveGroupsToDstGroupOperationCompleted(ByVal arg As Object)
            If (Not (Me.MoveGroupsToDstGroupCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MoveGroupsToDstGroupCompleted(Me, New MoveGroupsToDstGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Sends both the current pass and newPwd as plain string elements in the request body;
        ''' this client does no checking of either.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ChangeUserPwd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function ChangeUserPwd(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal newPwd As String) As String
            ' Five positional values, with newPwd last, matching the declared parameter order.
            Dim results() As Object = Me.Invoke("ChangeUserPwd", New Object() {centersn, userName, pass, isTidLogin, newPwd})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Overload without user state for ChangeUserPwdAsync.
        ''' </summary>
        Public Overloads Sub ChangeUserPwdAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal newPwd As String)
            Me.ChangeUserPwdAsync(centersn, userName, pass, isTidLogin, newPwd, Nothing)
        End Sub

        ''' <summary>
        ''' Starts ChangeUserPwd without blocking; success or failure is reported only through
        ''' ChangeUserPwdCompleted.
        ''' </summary>
        Public Overloads Sub ChangeUserPwdAsync(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal newPwd As String, ByVal userState As Object)
            If (Me.ChangeUserPwdOperationCompleted Is Nothing) Then
                Me.ChangeUserPwdOperationCompleted = AddressOf Me.OnChangeUserPwdOperationCompleted
            End If
            Me.InvokeAsync("ChangeUserPwd", New Object() {centersn, userName, pass, isTidLogin, newPwd}, Me.ChangeUserPwdOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Converts the completion into ChangeUserPwdCompletedEventArgs and raises the event if
        ''' anyone listens.
        ''' </summary>
        Private Sub OnChangeUserPwdOperationCompleted(ByVal arg As Object)
            If (Not (Me.ChangeUserPwdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ChangeUserPwdCompleted(Me, New ChangeUserPwdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' startTime and endTime are ULong and serialize as unsigned 64-bit XML values, so they
        ''' cannot be negative. The client does not check that startTime precedes endTime.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAlertLogByTid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetAlertLogByTid(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal tidList As String, ByVal startTime As ULong, ByVal endTime As ULong, ByVal alertTypeList As String) As String
            ' isTidLogin comes second here, unlike the user operations where it follows userName
            ' and pass; the order must match the declared parameters.
            Dim results() As Object = Me.Invoke("GetAlertLogByTid", New Object() {centersn, isTidLogin, tidList, startTime, endTime, alertTypeList})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Overload without user state for GetAlertLogByTidAsync.
        ''' </summary>
        Public Overloads Sub GetAlertLogByTidAsync(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal tidList As String, ByVal startTime As ULong, ByVal endTime As ULong, ByVal alertTypeList As String)
            Me.GetAlertLogByTidAsync(centersn, isTidLogin, tidList, startTime, endTime, alertTypeList, Nothing)
        End Sub

        ''' <summary>
        ''' Asynchronous query with the same six values as the blocking GetAlertLogByTid.
        ''' </summary>
        Public Overloads Sub GetAlertLogByTidAsync(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal tidList As String, ByVal startTime As ULong, ByVal endTime As ULong, ByVal alertTypeList As String, ByVal userState As Object)
            If (Me.GetAlertLogByTidOperationCompleted Is Nothing) Then
                Me.GetAlertLogByTidOperationCompleted = AddressOf Me.OnGetAlertLogByTidOperationCompleted
            End If
            ' Sends the time range and filter lists as they were given; an empty tidList or
            ' alertTypeList is sent as is, with no local check.
            Me.InvokeAsync("GetAlertLogByTid", New Object() {centersn, isTidLogin, tidList, startTime, endTime, alertTypeList}, Me.GetAlertLogByTidOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetAlertLogByTidCompleted only when a handler is attached.
        ''' </summary>
        Private Sub OnGetAlertLogByTidOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAlertLogByTidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAlertLogByTidCompleted(Me, New GetAlertLogByTidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same shape as GetAlertLogByTid, but with vnoList in the third position instead of
        ''' tidList.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAlertLogByVnoForZenriRen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetAlertLogByVnoForZenriRen(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal vnoList As String, ByVal startTime As ULong, ByVal endTime As ULong, ByVal alertTypeList As String) As String
            ' The operation name string must match the attribute's operation exactly, including
            ' its case.
            Dim results() As Object = Me.Invoke("GetAlertLogByVnoForZenriRen", New Object() {centersn, isTidLogin, vnoList, startTime, endTime, alertTypeList})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Overload without user state for GetAlertLogByVnoForZenriRenAsync.
        ''' </summary>
        Public Overloads Sub GetAlertLogByVnoForZenriRenAsync(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal vnoList As String, ByVal startTime As ULong, ByVal endTime As ULong, ByVal alertTypeList As String)
            Me.GetAlertLogByVnoForZenriRenAsync(centersn, isTidLogin, vnoList, startTime, endTime, alertTypeList, Nothing)
        End Sub

        ''' <summary>
        ''' Non-blocking form that reports through GetAlertLogByVnoForZenriRenCompleted.
        ''' </summary>
        Public Overloads Sub GetAlertLogByVnoForZenriRenAsync(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal vnoList As String, ByVal startTime As ULong, ByVal endTime As ULong, ByVal alertTypeList As String, ByVal userState As Object)
            If (Me.GetAlertLogByVnoForZenriRenOperationCompleted Is Nothing) Then
                Me.GetAlertLogByVnoForZenriRenOperationCompleted = AddressOf Me.OnGetAlertLogByVnoForZenriRenOperationCompleted
            End If
            Me.InvokeAsync("GetAlertLogByVnoForZenriRen", New Object() {centersn, isTidLogin, vnoList, startTime, endTime, alertTypeList}, Me.GetAlertLogByVnoForZenriRenOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Wraps the completion into GetAlertLogByVnoForZenriRenCompletedEventArgs for subscribers.
        ''' </summary>
        Private Sub OnGetAlertLogByVnoForZenriRenOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAlertLogByVnoForZenriRenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAlertLogByVnoForZenriRenCompleted(Me, New GetAlertLogByVnoForZenriRenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes five parameters: unlike the two alert operations above, it sends no alert type
        ''' list, and it passes vsnList followed by the time range.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAlertLog", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetAlertLog(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal vsnList As String, ByVal startTime As ULong, ByVal endTime As ULong) As String
            ' With five values, the array ends at endTime; adding an element here without a
            ' matching parameter would no longer fit the operation's declared shape.
            Dim results() As Object = Me.Invoke("GetAlertLog", New Object() {centersn, isTidLogin, vsnList, startTime, endTime})
            Return CType(results(0), String)
        End Function

        ''' <summary>
        ''' Overload without user state for GetAlertLogAsync.
        ''' </summary>
        Public Overloads Sub GetAlertLogAsync(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal vsnList As String, ByVal startTime As ULong, ByVal endTime As ULong)
            Me.GetAlertLogAsync(centersn, isTidLogin, vsnList, startTime, endTime, Nothing)
        End Sub

        ''' <summary>
        ''' Starts GetAlertLog without blocking; callers read the reply from the completion event.
        ''' </summary>
        Public Overloads Sub GetAlertLogAsync(ByVal centersn As Integer, ByVal isTidLogin As Boolean, ByVal vsnList As String, ByVal startTime As ULong, ByVal endTime As ULong, ByVal userState As Object)
            If (Me.GetAlertLogOperationCompleted Is Nothing) Then
                Me.GetAlertLogOperationCompleted = AddressOf Me.OnGetAlertLogOperationCompleted
            End If
            Me.InvokeAsync("GetAlertLog", New Object() {centersn, isTidLogin, vsnList, startTime, endTime}, Me.GetAlertLogOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Typed-event bridge for GetAlertLog completions, skipped when the event has no
        ''' subscribers.
        ''' </summary>
        Private Sub OnGetAlertLogOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAlertLogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args receive the full Results array; the reply string sits at index 0,
                ' as in the blocking function.
                RaiseEvent GetAlertLogCompleted(Me, New GetAlertLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

    End Class

End Namespace
