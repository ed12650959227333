' Client-side calls to a SOAP web service, written as part of the MainService class, which derives
' from SoapHttpClientProtocol. Each remote operation comes as a set: a blocking function that
' calls Invoke and returns the first result as a string, an async overload without user state that
' forwards Nothing, and an async overload that builds a completion callback on first use, stores
' it in a per-operation field and passes it to InvokeAsync. When a request ends, that callback
' receives an InvokeCompletedEventArgs, and the matching private On...Completed handler rewraps it
' in an operation-specific args type and raises the Completed event for that operation. Every
' operation here returns a string, so the meaning of the payloads is set by the service, not by
' this code.
Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www
    
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Document/literal with wrapped parameters: the SOAP action and the request and response
        ''' namespaces come from this attribute, and the arguments are serialized as child elements
        ''' of one wrapper element named after the operation. The name passed to Invoke below must
        ''' equal this method's own name, because the base class finds this attribute's metadata by
        ''' that name; renaming only one of them breaks the call at run time.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateFiveDataWithDetailByID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateFiveDataWithDetailByID(ByVal csn As Integer, ByVal fdStr As String, ByVal fdeListStr As String) As String
            ' Invoke blocks until the response arrives and serializes the array in the order of
            ' this method's parameters, so the array and the parameter list must change together
            ' or values are sent for the wrong parameters. A SOAP fault returned by the service is
            ' thrown here as an exception, not returned as a string.
            Dim results() As Object = Me.Invoke("UpdateFiveDataWithDetailByID", New Object() {csn, fdStr, fdeListStr})
            ' results(0) is the return value; out or ByRef values would follow it, but this
            ' operation has none. A null string from the service comes back as Nothing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' With a Nothing user state, a handler of the Completed event cannot tell overlapping
        ''' calls of this operation apart.
        ''' </summary>
        Public Overloads Sub UpdateFiveDataWithDetailByIDAsync(ByVal csn As Integer, ByVal fdStr As String, ByVal fdeListStr As String)
            Me.UpdateFiveDataWithDetailByIDAsync(csn, fdStr, fdeListStr, Nothing)
        End Sub
        
        Public Overloads Sub UpdateFiveDataWithDetailByIDAsync(ByVal csn As Integer, ByVal fdStr As String, ByVal fdeListStr As String, ByVal userState As Object)
            ' The delegate is created once and kept in the field, so every later async call of
            ' this operation reuses the same instance.
            If (Me.UpdateFiveDataWithDetailByIDOperationCompleted Is Nothing) Then
                Me.UpdateFiveDataWithDetailByIDOperationCompleted = AddressOf Me.OnUpdateFiveDataWithDetailByIDOperationCompleted
            End If
            ' InvokeAsync returns at once. When the exchange ends, whether it succeeds, fails or
            ' is cancelled, the stored callback runs with an InvokeCompletedEventArgs, posted to
            ' the synchronization context captured for this call, such as a UI thread. userState
            ' travels through to the event args and is also the value that CancelAsync takes to
            ' cancel this call.
            Me.InvokeAsync("UpdateFiveDataWithDetailByID", New Object() {csn, fdStr, fdeListStr}, Me.UpdateFiveDataWithDetailByIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateFiveDataWithDetailByIDOperationCompleted(ByVal arg As Object)
            ' Not binds more loosely than Is, so this reads as Not (field Is Nothing). The field
            ' is the hidden backing field the compiler creates for the event, and with no
            ' subscribers the result is dropped without building event args.
            If (Not (Me.UpdateFiveDataWithDetailByIDCompletedEvent) Is Nothing) Then
                ' InvokeAsync hands its callback an object of this type, carrying the result
                ' array, any exception, the cancelled flag and the user state.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results array is passed on unconverted; turning it into a string is left
                ' to the operation-specific args class.
                RaiseEvent UpdateFiveDataWithDetailByIDCompleted(Me, New UpdateFiveDataWithDetailByIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding as the other operations; only the action and the operation name differ.
        ''' This one takes csn and fdStr, in that order, inside the wrapper element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteFiveDataByID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteFiveDataByID(ByVal csn As Integer, ByVal fdStr As String) As String
            ' The two-element array mirrors the parameter order csn, fdStr; no check is made on
            ' either value before it is sent.
            Dim results() As Object = Me.Invoke("DeleteFiveDataByID", New Object() {csn, fdStr})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards to the full overload with Nothing as the user state.
        ''' </summary>
        Public Overloads Sub DeleteFiveDataByIDAsync(ByVal csn As Integer, ByVal fdStr As String)
            Me.DeleteFiveDataByIDAsync(csn, fdStr, Nothing)
        End Sub
        
        Public Overloads Sub DeleteFiveDataByIDAsync(ByVal csn As Integer, ByVal fdStr As String, ByVal userState As Object)
            ' Lazy one-time setup of the completion delegate for this operation, shared by all its
            ' async calls on this instance.
            If (Me.DeleteFiveDataByIDOperationCompleted Is Nothing) Then
                Me.DeleteFiveDataByIDOperationCompleted = AddressOf Me.OnDeleteFiveDataByIDOperationCompleted
            End If
            ' The call is keyed by userState; a caller that needs to cancel or match this request
            ' must supply its own distinct object.
            Me.InvokeAsync("DeleteFiveDataByID", New Object() {csn, fdStr}, Me.DeleteFiveDataByIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteFiveDataByIDOperationCompleted(ByVal arg As Object)
            ' Skips building event args when nothing is subscribed to DeleteFiveDataByIDCompleted.
            If (Not (Me.DeleteFiveDataByIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are forwarded as they are, so subscribers must check them
                ' before reading the result.
                RaiseEvent DeleteFiveDataByIDCompleted(Me, New DeleteFiveDataByIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes csn and docNum; the wrapper element and its children are named from this method
        ''' and its parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFiveDataByID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFiveDataByID(ByVal csn As Integer, ByVal docNum As String) As String
            ' Blocking call; the caller's thread waits for the full HTTP round trip or until the
            ' proxy's Timeout ends it with an exception.
            Dim results() As Object = Me.Invoke("GetFiveDataByID", New Object() {csn, docNum})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing user state.
        ''' </summary>
        Public Overloads Sub GetFiveDataByIDAsync(ByVal csn As Integer, ByVal docNum As String)
            Me.GetFiveDataByIDAsync(csn, docNum, Nothing)
        End Sub
        
        Public Overloads Sub GetFiveDataByIDAsync(ByVal csn As Integer, ByVal docNum As String, ByVal userState As Object)
            ' Built once per instance; after the first call the field is never Nothing again.
            If (Me.GetFiveDataByIDOperationCompleted Is Nothing) Then
                Me.GetFiveDataByIDOperationCompleted = AddressOf Me.OnGetFiveDataByIDOperationCompleted
            End If
            ' The argument array must match the sync method's parameter order, because both calls
            ' share the same operation metadata.
            Me.InvokeAsync("GetFiveDataByID", New Object() {csn, docNum}, Me.GetFiveDataByIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFiveDataByIDOperationCompleted(ByVal arg As Object)
            ' Raises the event only when at least one handler is attached.
            If (Not (Me.GetFiveDataByIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied across in the order the args
                ' constructor takes them.
                RaiseEvent GetFiveDataByIDCompleted(Me, New GetFiveDataByIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The third argument, searchType, is an integer sent as-is; its allowed values are defined
        ''' by the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFiveDataBySearchType", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFiveDataBySearchType(ByVal csn As Integer, ByVal docNum As String, ByVal searchType As Integer) As String
            ' Three values in parameter order: csn, docNum, searchType.
            Dim results() As Object = Me.Invoke("GetFiveDataBySearchType", New Object() {csn, docNum, searchType})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Same operation without user state.
        ''' </summary>
        Public Overloads Sub GetFiveDataBySearchTypeAsync(ByVal csn As Integer, ByVal docNum As String, ByVal searchType As Integer)
            Me.GetFiveDataBySearchTypeAsync(csn, docNum, searchType, Nothing)
        End Sub
        
        Public Overloads Sub GetFiveDataBySearchTypeAsync(ByVal csn As Integer, ByVal docNum As String, ByVal searchType As Integer, ByVal userState As Object)
            ' First async call of this operation stores the callback; later calls find it already
            ' set.
            If (Me.GetFiveDataBySearchTypeOperationCompleted Is Nothing) Then
                Me.GetFiveDataBySearchTypeOperationCompleted = AddressOf Me.OnGetFiveDataBySearchTypeOperationCompleted
            End If
            ' The same three values, in the same order as the sync call.
            Me.InvokeAsync("GetFiveDataBySearchType", New Object() {csn, docNum, searchType}, Me.GetFiveDataBySearchTypeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFiveDataBySearchTypeOperationCompleted(ByVal arg As Object)
            ' No subscribers means the completed result is discarded.
            If (Not (Me.GetFiveDataBySearchTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFiveDataBySearchTypeCompleted(Me, New GetFiveDataBySearchTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the csn-based calls above, this operation identifies its target by docNum and oa,
        ''' both strings.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFiveDataByDocNumDuiChang", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFiveDataByDocNumDuiChang(ByVal docNum As String, ByVal oa As String) As String
            ' Two string arguments, serialized in order; a Nothing value is still sent for its
            ' parameter rather than being skipped by this code.
            Dim results() As Object = Me.Invoke("GetFiveDataByDocNumDuiChang", New Object() {docNum, oa})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Nothing as user state.
        ''' </summary>
        Public Overloads Sub GetFiveDataByDocNumDuiChangAsync(ByVal docNum As String, ByVal oa As String)
            Me.GetFiveDataByDocNumDuiChangAsync(docNum, oa, Nothing)
        End Sub
        
        Public Overloads Sub GetFiveDataByDocNumDuiChangAsync(ByVal docNum As String, ByVal oa As String, ByVal userState As Object)
            ' Creates the completion delegate once and reuses it.
            If (Me.GetFiveDataByDocNumDuiChangOperationCompleted Is Nothing) Then
                Me.GetFiveDataByDocNumDuiChangOperationCompleted = AddressOf Me.OnGetFiveDataByDocNumDuiChangOperationCompleted
            End If
            ' The request is started on a background thread; this method returns before any reply.
            Me.InvokeAsync("GetFiveDataByDocNumDuiChang", New Object() {docNum, oa}, Me.GetFiveDataByDocNumDuiChangOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFiveDataByDocNumDuiChangOperationCompleted(ByVal arg As Object)
            ' Only raises the event when it has handlers.
            If (Not (Me.GetFiveDataByDocNumDuiChangCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFiveDataByDocNumDuiChangCompleted(Me, New GetFiveDataByDocNumDuiChangCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same two string parameters as the previous operation, but a different SOAP action, so
        ''' the service routes it to a separate handler.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFiveDataByDocNumProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFiveDataByDocNumProject(ByVal docNum As String, ByVal oa As String) As String
            ' Parameter order docNum, oa must match the method signature.
            Dim results() As Object = Me.Invoke("GetFiveDataByDocNumProject", New Object() {docNum, oa})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing.
        ''' </summary>
        Public Overloads Sub GetFiveDataByDocNumProjectAsync(ByVal docNum As String, ByVal oa As String)
            Me.GetFiveDataByDocNumProjectAsync(docNum, oa, Nothing)
        End Sub
        
        Public Overloads Sub GetFiveDataByDocNumProjectAsync(ByVal docNum As String, ByVal oa As String, ByVal userState As Object)
            ' Lazy creation of this operation's completion delegate.
            If (Me.GetFiveDataByDocNumProjectOperationCompleted Is Nothing) Then
                Me.GetFiveDataByDocNumProjectOperationCompleted = AddressOf Me.OnGetFiveDataByDocNumProjectOperationCompleted
            End If
            ' userState comes back unchanged in the Completed event args.
            Me.InvokeAsync("GetFiveDataByDocNumProject", New Object() {docNum, oa}, Me.GetFiveDataByDocNumProjectOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFiveDataByDocNumProjectOperationCompleted(ByVal arg As Object)
            ' Checks for subscribers before casting and allocating.
            If (Not (Me.GetFiveDataByDocNumProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFiveDataByDocNumProjectCompleted(Me, New GetFiveDataByDocNumProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Single-argument operation: only oa is sent inside the wrapper element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSignedFailedFiveDataListByOa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSignedFailedFiveDataListByOa(ByVal oa As String) As String
            ' One-element argument array.
            Dim results() As Object = Me.Invoke("GetSignedFailedFiveDataListByOa", New Object() {oa})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as user state.
        ''' </summary>
        Public Overloads Sub GetSignedFailedFiveDataListByOaAsync(ByVal oa As String)
            Me.GetSignedFailedFiveDataListByOaAsync(oa, Nothing)
        End Sub
        
        Public Overloads Sub GetSignedFailedFiveDataListByOaAsync(ByVal oa As String, ByVal userState As Object)
            ' One-time delegate setup shared by all async calls of this operation.
            If (Me.GetSignedFailedFiveDataListByOaOperationCompleted Is Nothing) Then
                Me.GetSignedFailedFiveDataListByOaOperationCompleted = AddressOf Me.OnGetSignedFailedFiveDataListByOaOperationCompleted
            End If
            ' Starts the call and returns immediately; the result arrives through the Completed
            ' event.
            Me.InvokeAsync("GetSignedFailedFiveDataListByOa", New Object() {oa}, Me.GetSignedFailedFiveDataListByOaOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSignedFailedFiveDataListByOaOperationCompleted(ByVal arg As Object)
            ' Event raised only when subscribed.
            If (Not (Me.GetSignedFailedFiveDataListByOaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSignedFailedFiveDataListByOaCompleted(Me, New GetSignedFailedFiveDataListByOaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Single string parameter docNum; no csn is sent with this call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFiveDataByDocNumForTrack", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFiveDataByDocNumForTrack(ByVal docNum As String) As String
            ' Blocking call with a one-element argument array.
            Dim results() As Object = Me.Invoke("GetFiveDataByDocNumForTrack", New Object() {docNum})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing user state.
        ''' </summary>
        Public Overloads Sub GetFiveDataByDocNumForTrackAsync(ByVal docNum As String)
            Me.GetFiveDataByDocNumForTrackAsync(docNum, Nothing)
        End Sub
        
        Public Overloads Sub GetFiveDataByDocNumForTrackAsync(ByVal docNum As String, ByVal userState As Object)
            ' Delegate created on first use only.
            If (Me.GetFiveDataByDocNumForTrackOperationCompleted Is Nothing) Then
                Me.GetFiveDataByDocNumForTrackOperationCompleted = AddressOf Me.OnGetFiveDataByDocNumForTrackOperationCompleted
            End If
            ' Completion is reported through GetFiveDataByDocNumForTrackCompleted.
            Me.InvokeAsync("GetFiveDataByDocNumForTrack", New Object() {docNum}, Me.GetFiveDataByDocNumForTrackOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFiveDataByDocNumForTrackOperationCompleted(ByVal arg As Object)
            ' Avoids work when no one listens.
            If (Not (Me.GetFiveDataByDocNumForTrackCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFiveDataByDocNumForTrackCompleted(Me, New GetFiveDataByDocNumForTrackCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a single tid string; the reply is whatever string the service returns for it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLastPlanetDataByTid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLastPlanetDataByTid(ByVal tid As String) As String
            ' One-element argument array holding tid.
            Dim results() As Object = Me.Invoke("GetLastPlanetDataByTid", New Object() {tid})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing.
        ''' </summary>
        Public Overloads Sub GetLastPlanetDataByTidAsync(ByVal tid As String)
            Me.GetLastPlanetDataByTidAsync(tid, Nothing)
        End Sub
        
        Public Overloads Sub GetLastPlanetDataByTidAsync(ByVal tid As String, ByVal userState As Object)
            ' Stores the callback once for reuse.
            If (Me.GetLastPlanetDataByTidOperationCompleted Is Nothing) Then
                Me.GetLastPlanetDataByTidOperationCompleted = AddressOf Me.OnGetLastPlanetDataByTidOperationCompleted
            End If
            ' The callback runs on the captured synchronization context when the call ends.
            Me.InvokeAsync("GetLastPlanetDataByTid", New Object() {tid}, Me.GetLastPlanetDataByTidOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLastPlanetDataByTidOperationCompleted(ByVal arg As Object)
            ' Raises only with at least one subscriber.
            If (Not (Me.GetLastPlanetDataByTidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLastPlanetDataByTidCompleted(Me, New GetLastPlanetDataByTidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Single docNum argument. The SOAP action differs from the ForTrack variant, so the two
        ''' operations are not interchangeable even though their signatures match.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFiveDataByDocNum", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFiveDataByDocNum(ByVal docNum As String) As String
            ' Blocking call; any fault is thrown as an exception.
            Dim results() As Object = Me.Invoke("GetFiveDataByDocNum", New Object() {docNum})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Nothing as the user state.
        ''' </summary>
        Public Overloads Sub GetFiveDataByDocNumAsync(ByVal docNum As String)
            Me.GetFiveDataByDocNumAsync(docNum, Nothing)
        End Sub
        
        Public Overloads Sub GetFiveDataByDocNumAsync(ByVal docNum As String, ByVal userState As Object)
            ' Delegate built on first use.
            If (Me.GetFiveDataByDocNumOperationCompleted Is Nothing) Then
                Me.GetFiveDataByDocNumOperationCompleted = AddressOf Me.OnGetFiveDataByDocNumOperationCompleted
            End If
            ' Asynchronous counterpart using the same single argument.
            Me.InvokeAsync("GetFiveDataByDocNum", New Object() {docNum}, Me.GetFiveDataByDocNumOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFiveDataByDocNumOperationCompleted(ByVal arg As Object)
            ' Skips raising when no handler is attached.
            If (Not (Me.GetFiveDataByDocNumCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFiveDataByDocNumCompleted(Me, New GetFiveDataByDocNumCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes csn and projName; the project name string is sent as is, with no trimming or
        ''' escaping beyond XML serialization.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFiveDataByProjName", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFiveDataByProjName(ByVal csn As Integer, ByVal projName As String) As String
            ' Parameter order csn, projName.
            Dim results() As Object = Me.Invoke("GetFiveDataByProjName", New Object() {csn, projName})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing.
        ''' </summary>
        Public Overloads Sub GetFiveDataByProjNameAsync(ByVal csn As Integer, ByVal projName As String)
            Me.GetFiveDataByProjNameAsync(csn, projName, Nothing)
        End Sub
        
        Public Overloads Sub GetFiveDataByProjNameAsync(ByVal csn As Integer, ByVal projName As String, ByVal userState As Object)
            ' One-time creation of this operation's callback.
            If (Me.GetFiveDataByProjNameOperationCompleted Is Nothing) Then
                Me.GetFiveDataByProjNameOperationCompleted = AddressOf Me.OnGetFiveDataByProjNameOperationCompleted
            End If
            ' Same argument order as the blocking call.
            Me.InvokeAsync("GetFiveDataByProjName", New Object() {csn, projName}, Me.GetFiveDataByProjNameOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFiveDataByProjNameOperationCompleted(ByVal arg As Object)
            ' Event raised only for subscribers.
            If (Not (Me.GetFiveDataByProjNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFiveDataByProjNameCompleted(Me, New GetFiveDataByProjNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes csn and a tid string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFiveDataByTID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFiveDataByTID(ByVal csn As Integer, ByVal tid As String) As String
            ' Two-element array in parameter order.
            Dim results() As Object = Me.Invoke("GetFiveDataByTID", New Object() {csn, tid})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as the user state.
        ''' </summary>
        Public Overloads Sub GetFiveDataByTIDAsync(ByVal csn As Integer, ByVal tid As String)
            Me.GetFiveDataByTIDAsync(csn, tid, Nothing)
        End Sub
        
        Public Overloads Sub GetFiveDataByTIDAsync(ByVal csn As Integer, ByVal tid As String, ByVal userState As Object)
            ' Callback stored on first use.
            If (Me.GetFiveDataByTIDOperationCompleted Is Nothing) Then
                Me.GetFiveDataByTIDOperationCompleted = AddressOf Me.OnGetFiveDataByTIDOperationCompleted
            End If
            ' Starts the request without blocking the caller.
            Me.InvokeAsync("GetFiveDataByTID", New Object() {csn, tid}, Me.GetFiveDataByTIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFiveDataByTIDOperationCompleted(ByVal arg As Object)
            ' Checks the backing field before raising.
            If (Not (Me.GetFiveDataByTIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFiveDataByTIDCompleted(Me, New GetFiveDataByTIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' st and et are unsigned 64-bit values serialized as xs:unsignedLong, and their meaning is
        ''' up to the service; nothing here checks that st is not after et. workState is an enum,
        ''' which XmlSerializer writes by member name, so a value not defined in EnumFiveDataState
        ''' makes serialization fail with an exception before any request is sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFiveDataByDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFiveDataByDate(ByVal csn As Integer, ByVal st As ULong, ByVal et As ULong, ByVal workState As EnumFiveDataState) As String
            ' Four values in parameter order: csn, st, et, workState.
            Dim results() As Object = Me.Invoke("GetFiveDataByDate", New Object() {csn, st, et, workState})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards all four arguments with a Nothing user state.
        ''' </summary>
        Public Overloads Sub GetFiveDataByDateAsync(ByVal csn As Integer, ByVal st As ULong, ByVal et As ULong, ByVal workState As EnumFiveDataState)
            Me.GetFiveDataByDateAsync(csn, st, et, workState, Nothing)
        End Sub
        
        Public Overloads Sub GetFiveDataByDateAsync(ByVal csn As Integer, ByVal st As ULong, ByVal et As ULong, ByVal workState As EnumFiveDataState, ByVal userState As Object)
            ' Lazy one-time delegate setup.
            If (Me.GetFiveDataByDateOperationCompleted Is Nothing) Then
                Me.GetFiveDataByDateOperationCompleted = AddressOf Me.OnGetFiveDataByDateOperationCompleted
            End If
            ' The async request carries the same four values in the same order.
            Me.InvokeAsync("GetFiveDataByDate", New Object() {csn, st, et, workState}, Me.GetFiveDataByDateOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFiveDataByDateOperationCompleted(ByVal arg As Object)
            ' Only raises when a handler exists.
            If (Not (Me.GetFiveDataByDateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFiveDataByDateCompleted(Me, New GetFiveDataByDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' tidList is a single string, so however several ids are packed into it must match what
        ''' the service expects; the proxy sends it as one element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDistanceTipsLogByDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDistanceTipsLogByDate(ByVal csn As Integer, ByVal st As ULong, ByVal et As ULong, ByVal tidList As String) As String
            ' Blocking call with csn, st, et and tidList in that order.
            Dim results() As Object = Me.Invoke("GetDistanceTipsLogByDate", New Object() {csn, st, et, tidList})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing.
        ''' </summary>
        Public Overloads Sub GetDistanceTipsLogByDateAsync(ByVal csn As Integer, ByVal st As ULong, ByVal et As ULong, ByVal tidList As String)
            Me.GetDistanceTipsLogByDateAsync(csn, st, et, tidList, Nothing)
        End Sub
        
        Public Overloads Sub GetDistanceTipsLogByDateAsync(ByVal csn As Integer, ByVal st As ULong, ByVal et As ULong, ByVal tidList As String, ByVal userState As Object)
            ' Stores the completion callback on first use.
            If (Me.GetDistanceTipsLogByDateOperationCompleted Is Nothing) Then
                Me.GetDistanceTipsLogByDateOperationCompleted = AddressOf Me.OnGetDistanceTipsLogByDateOperationCompleted
            End If
            ' Returns at once; completion goes through the stored callback with userState
            ' attached.
            Me.InvokeAsync("GetDistanceTipsLogByDate", New Object() {csn, st, et, tidList}, Me.GetDistanceTipsLogByDateOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
