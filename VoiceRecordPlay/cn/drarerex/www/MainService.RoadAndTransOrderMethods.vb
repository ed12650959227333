' Wraps a set of remote SOAP operations as typed calls on the service client, and offers each one
' in a blocking form and an event-based asynchronous form. A blocking call passes its arguments to
' the inherited Invoke and casts the first returned value to String. An asynchronous call creates
' a completion callback on first use and keeps it in a per-operation field. It then hands that
' callback and the caller's state to InvokeAsync. When the reply arrives, the callback copies the
' inherited completion data into an operation-specific args object and raises that operation's
' Completed event, but only if a handler is subscribed. Every operation shown sends a wrapped
' literal document and returns a single string.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www
    
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Runs when an asynchronous TaxiCompanyInfoUpdate request ends, whether it succeeded,
        ''' failed or was cancelled. The base class passes its InvokeCompletedEventArgs as arg,
        ''' which is why the direct cast below is used.
        ''' </summary>
        Private Sub OnTaxiCompanyInfoUpdateOperationCompleted(ByVal arg As Object)
            ' The hidden event backing field is Nothing while no handler is attached. In that case
            ' the outcome, including any error, is dropped without notice.
            If (Not (Me.TaxiCompanyInfoUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are forwarded unchanged, so a handler
                ' must check Error and Cancelled before it reads the result.
                RaiseEvent TaxiCompanyInfoUpdateCompleted(Me, New TaxiCompanyInfoUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The attribute fixes the SOAP action and the request and response namespaces. Wrapped
        ''' literal style sends the parameters as child elements of one element named after the
        ''' operation. All of these must match the server's contract, or the server will reject or
        ''' misread the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiCompanyInfoAdd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiCompanyInfoAdd(ByVal csn As Integer, ByVal ctcrStr As String) As String
            ' Invoke finds this method by the name string through reflection and maps the object
            ' array to its parameters by position. The string must therefore equal the method
            ' name, and the array must follow the signature order: csn is element 0 and ctcrStr is
            ' element 1. A server fault comes back as a SoapException thrown from here, and a
            ' transport failure as a WebException.
            Dim results() As Object = Me.Invoke("TaxiCompanyInfoAdd", New Object() {csn, ctcrStr})
            ' Element 0 of the results holds the web method's return value. An empty or nil reply
            ' casts to Nothing rather than throwing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as the user state. If several calls are outstanding, their
        ''' completions then cannot be told apart by state.
        ''' </summary>
        Public Overloads Sub TaxiCompanyInfoAddAsync(ByVal csn As Integer, ByVal ctcrStr As String)
            Me.TaxiCompanyInfoAddAsync(csn, ctcrStr, Nothing)
        End Sub
        
        Public Overloads Sub TaxiCompanyInfoAddAsync(ByVal csn As Integer, ByVal ctcrStr As String, ByVal userState As Object)
            ' The delegate is built once and cached in the field, so every later call for this
            ' operation reuses the same callback.
            If (Me.TaxiCompanyInfoAddOperationCompleted Is Nothing) Then
                Me.TaxiCompanyInfoAddOperationCompleted = AddressOf Me.OnTaxiCompanyInfoAddOperationCompleted
            End If
            ' InvokeAsync returns immediately. The callback is posted later through the
            ' synchronization context captured here, so in a UI application the Completed handlers
            ' run on the thread that started the call.
            Me.InvokeAsync("TaxiCompanyInfoAdd", New Object() {csn, ctcrStr}, Me.TaxiCompanyInfoAddOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the generic completion data for TaxiCompanyInfoAdd into its own args type, so
        ''' handlers get a typed result instead of an object array.
        ''' </summary>
        Private Sub OnTaxiCompanyInfoAddOperationCompleted(ByVal arg As Object)
            If (Not (Me.TaxiCompanyInfoAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array is handed over whole. The args class is expected to read the
                ' string reply from element 0 of it.
                RaiseEvent TaxiCompanyInfoAddCompleted(Me, New TaxiCompanyInfoAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetZenriRenDailyReport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetZenriRenDailyReport(ByVal csn As Integer) As String
            ' The single integer is sent as the only child element. If the server returns no
            ' element, element 0 is Nothing and so is the returned string.
            Dim results() As Object = Me.Invoke("GetZenriRenDailyReport", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Use the userState overload when several report requests may be pending at once, so each
        ''' completion can be matched to its request.
        ''' </summary>
        Public Overloads Sub GetZenriRenDailyReportAsync(ByVal csn As Integer)
            Me.GetZenriRenDailyReportAsync(csn, Nothing)
        End Sub
        
        Public Overloads Sub GetZenriRenDailyReportAsync(ByVal csn As Integer, ByVal userState As Object)
            ' The lazy check means the first asynchronous call sets up the callback and later
            ' calls only read it.
            If (Me.GetZenriRenDailyReportOperationCompleted Is Nothing) Then
                Me.GetZenriRenDailyReportOperationCompleted = AddressOf Me.OnGetZenriRenDailyReportOperationCompleted
            End If
            ' The array here has one element because the method takes one parameter. Adding a
            ' parameter to the signature means adding it to this array and to the synchronous
            ' array, in the same position.
            Me.InvokeAsync("GetZenriRenDailyReport", New Object() {csn}, Me.GetZenriRenDailyReportOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetZenriRenDailyReportOperationCompleted(ByVal arg As Object)
            ' No subscribed handler means nothing is raised. The request still went out and the
            ' server-side work still happened.
            If (Not (Me.GetZenriRenDailyReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetZenriRenDailyReportCompleted(Me, New GetZenriRenDailyReportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetGaoDeTipsinfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetGaoDeTipsinfo(ByVal keyword As String) As String
            ' A Nothing keyword is serialized as an absent or nil element, not as an empty string.
            ' The server sees the two cases differently.
            Dim results() As Object = Me.Invoke("GetGaoDeTipsinfo", New Object() {keyword})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetGaoDeTipsinfoAsync(ByVal keyword As String)
            Me.GetGaoDeTipsinfoAsync(keyword, Nothing)
        End Sub
        
        ''' <summary>
        ''' The callback field is per operation, so a cached delegate for another operation is never
        ''' reused here.
        ''' </summary>
        Public Overloads Sub GetGaoDeTipsinfoAsync(ByVal keyword As String, ByVal userState As Object)
            If (Me.GetGaoDeTipsinfoOperationCompleted Is Nothing) Then
                Me.GetGaoDeTipsinfoOperationCompleted = AddressOf Me.OnGetGaoDeTipsinfoOperationCompleted
            End If
            Me.InvokeAsync("GetGaoDeTipsinfo", New Object() {keyword}, Me.GetGaoDeTipsinfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetGaoDeTipsinfoOperationCompleted(ByVal arg As Object)
            ' Handlers for this event can also be detached between the request and the reply. The
            ' check then finds Nothing and the reply is ignored.
            If (Not (Me.GetGaoDeTipsinfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetGaoDeTipsinfoCompleted(Me, New GetGaoDeTipsinfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetVehicleListInZones", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVehicleListInZones(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal zoneNameList As String, ByVal isInAllAccount As Boolean) As String
            ' Array order is csn, startTime, endTime, zoneNameList, isInAllAccount. For example, a
            ' call with 7, 100, 200, a zone string and True puts 100 in position 1, which binds to
            ' startTime, and 200 in position 2, which binds to endTime. Swapping them in the array
            ' would swap the times the server receives.
            Dim results() As Object = Me.Invoke("GetVehicleListInZones", New Object() {csn, startTime, endTime, zoneNameList, isInAllAccount})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetVehicleListInZonesAsync(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal zoneNameList As String, ByVal isInAllAccount As Boolean)
            Me.GetVehicleListInZonesAsync(csn, startTime, endTime, zoneNameList, isInAllAccount, Nothing)
        End Sub
        
        ''' <summary>
        ''' The overloads differ only by the trailing userState. Adding a parameter means updating
        ''' both overloads and the array below in step.
        ''' </summary>
        Public Overloads Sub GetVehicleListInZonesAsync(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal zoneNameList As String, ByVal isInAllAccount As Boolean, ByVal userState As Object)
            If (Me.GetVehicleListInZonesOperationCompleted Is Nothing) Then
                Me.GetVehicleListInZonesOperationCompleted = AddressOf Me.OnGetVehicleListInZonesOperationCompleted
            End If
            ' Any reordering here must match the synchronous array above, because both bind to the
            ' same signature by position.
            Me.InvokeAsync("GetVehicleListInZones", New Object() {csn, startTime, endTime, zoneNameList, isInAllAccount}, Me.GetVehicleListInZonesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetVehicleListInZonesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetVehicleListInZonesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The same five-field copy as the other operations. The caller's userState comes
                ' back in the args for correlation.
                RaiseEvent GetVehicleListInZonesCompleted(Me, New GetVehicleListInZonesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCurrentUrl", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCurrentUrl() As String
            ' New Object(-1) {} is a zero-length array in Visual Basic, because the upper bound is
            ' -1. This matches the parameterless signature, so the request body is just the empty
            ' wrapper element.
            Dim results() As Object = Me.Invoke("GetCurrentUrl", New Object(-1) {})
            ' The only output is the returned string. There are no ByRef parameters, so the
            ' results array carries just this one value.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCurrentUrlAsync()
            ' Passes Nothing as the state. This is fine when only one such request is in flight at
            ' a time.
            Me.GetCurrentUrlAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetCurrentUrlAsync(ByVal userState As Object)
            If (Me.GetCurrentUrlOperationCompleted Is Nothing) Then
                Me.GetCurrentUrlOperationCompleted = AddressOf Me.OnGetCurrentUrlOperationCompleted
            End If
            ' A fresh empty array is built on each call, matching the synchronous form.
            Me.InvokeAsync("GetCurrentUrl", New Object(-1) {}, Me.GetCurrentUrlOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCurrentUrlOperationCompleted(ByVal arg As Object)
            ' The event guard is separate per operation. Subscribing to another operation's
            ' Completed event does not make this one fire.
            If (Not (Me.GetCurrentUrlCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCurrentUrlCompleted(Me, New GetCurrentUrlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetRoadTransReport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRoadTransReport(ByVal csn As Integer, ByVal tidListStr As String, ByVal stUlong As ULong, ByVal etUlong As ULong) As String
            ' Positions are csn, tidListStr, stUlong and etUlong. Changing the signature without
            ' changing this array breaks the positional binding.
            Dim results() As Object = Me.Invoke("GetRoadTransReport", New Object() {csn, tidListStr, stUlong, etUlong})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetRoadTransReportAsync(ByVal csn As Integer, ByVal tidListStr As String, ByVal stUlong As ULong, ByVal etUlong As ULong)
            Me.GetRoadTransReportAsync(csn, tidListStr, stUlong, etUlong, Nothing)
        End Sub
        
        ''' <summary>
        ''' The state object passed here comes back in the completion args. It lets a caller that
        ''' issues many report requests tell the replies apart.
        ''' </summary>
        Public Overloads Sub GetRoadTransReportAsync(ByVal csn As Integer, ByVal tidListStr As String, ByVal stUlong As ULong, ByVal etUlong As ULong, ByVal userState As Object)
            If (Me.GetRoadTransReportOperationCompleted Is Nothing) Then
                Me.GetRoadTransReportOperationCompleted = AddressOf Me.OnGetRoadTransReportOperationCompleted
            End If
            ' The callback is cached on the first asynchronous call, so rewiring it later means
            ' clearing the field first.
            Me.InvokeAsync("GetRoadTransReport", New Object() {csn, tidListStr, stUlong, etUlong}, Me.GetRoadTransReportOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetRoadTransReportOperationCompleted(ByVal arg As Object)
            ' Errors from this call are delivered only through the args Error property, never as
            ' an exception thrown at the caller.
            If (Not (Me.GetRoadTransReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetRoadTransReportCompleted(Me, New GetRoadTransReportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RoadOrdersSave", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RoadOrdersSave(ByVal csn As Integer, ByVal orderName As String, ByVal zoneSnList As String, ByVal avoideSnList As String) As String
            ' The name string is what selects the server operation. A typo compiles fine and fails
            ' only at run time.
            Dim results() As Object = Me.Invoke("RoadOrdersSave", New Object() {csn, orderName, zoneSnList, avoideSnList})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RoadOrdersSaveAsync(ByVal csn As Integer, ByVal orderName As String, ByVal zoneSnList As String, ByVal avoideSnList As String)
            Me.RoadOrdersSaveAsync(csn, orderName, zoneSnList, avoideSnList, Nothing)
        End Sub
        
        ''' <summary>
        ''' Both asynchronous overloads end up here, so this is the single place that starts the
        ''' request.
        ''' </summary>
        Public Overloads Sub RoadOrdersSaveAsync(ByVal csn As Integer, ByVal orderName As String, ByVal zoneSnList As String, ByVal avoideSnList As String, ByVal userState As Object)
            If (Me.RoadOrdersSaveOperationCompleted Is Nothing) Then
                Me.RoadOrdersSaveOperationCompleted = AddressOf Me.OnRoadOrdersSaveOperationCompleted
            End If
            ' The request goes out when InvokeAsync is called. Failures surface later through the
            ' Completed event, not here.
            Me.InvokeAsync("RoadOrdersSave", New Object() {csn, orderName, zoneSnList, avoideSnList}, Me.RoadOrdersSaveOperationCompleted, userState)
        End Sub
        
        Private Sub OnRoadOrdersSaveOperationCompleted(ByVal arg As Object)
            ' The Completed event fires only if at least one handler exists when the reply is
            ' processed.
            If (Not (Me.RoadOrdersSaveCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RoadOrdersSaveCompleted(Me, New RoadOrdersSaveCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RoadOrdersQuery", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RoadOrdersQuery(ByVal csn As Integer) As String
            ' Reflection looks up RoadOrdersQuery on this class. Renaming the method without
            ' changing this string makes Invoke fail.
            Dim results() As Object = Me.Invoke("RoadOrdersQuery", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub RoadOrdersQueryAsync(ByVal csn As Integer)
            Me.RoadOrdersQueryAsync(csn, Nothing)
        End Sub
        
        ''' <summary>
        ''' The lazily set callback follows the same pattern as every other operation in the class.
        ''' </summary>
        Public Overloads Sub RoadOrdersQueryAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.RoadOrdersQueryOperationCompleted Is Nothing) Then
                Me.RoadOrdersQueryOperationCompleted = AddressOf Me.OnRoadOrdersQueryOperationCompleted
            End If
            Me.InvokeAsync("RoadOrdersQuery", New Object() {csn}, Me.RoadOrdersQueryOperationCompleted, userState)
        End Sub
        
        Private Sub OnRoadOrdersQueryOperationCompleted(ByVal arg As Object)
            ' A reply that arrives after all handlers have detached is dropped without notice.
            If (Not (Me.RoadOrdersQueryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RoadOrdersQueryCompleted(Me, New RoadOrdersQueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TangCiInfoQuery", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TangCiInfoQuery(ByVal csn As Integer) As String
            ' The one-element array binds to csn.
            Dim results() As Object = Me.Invoke("TangCiInfoQuery", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TangCiInfoQueryAsync(ByVal csn As Integer)
            Me.TangCiInfoQueryAsync(csn, Nothing)
        End Sub
        
        ''' <summary>
        ''' Pass a distinct userState for each outstanding call when callers need to match replies
        ''' to requests.
        ''' </summary>
        Public Overloads Sub TangCiInfoQueryAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.TangCiInfoQueryOperationCompleted Is Nothing) Then
                Me.TangCiInfoQueryOperationCompleted = AddressOf Me.OnTangCiInfoQueryOperationCompleted
            End If
            Me.InvokeAsync("TangCiInfoQuery", New Object() {csn}, Me.TangCiInfoQueryOperationCompleted, userState)
        End Sub
        
        Private Sub OnTangCiInfoQueryOperationCompleted(ByVal arg As Object)
            ' The guard and raise pair keeps the callback harmless when nothing is listening.
            If (Not (Me.TangCiInfoQueryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TangCiInfoQueryCompleted(Me, New TangCiInfoQueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TransOrdersEnd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TransOrdersEnd(ByVal csn As Integer, ByVal tangCiListStr As String) As String
            ' csn is element 0 and tangCiListStr is element 1. The list string goes out as one
            ' element, not split.
            Dim results() As Object = Me.Invoke("TransOrdersEnd", New Object() {csn, tangCiListStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TransOrdersEndAsync(ByVal csn As Integer, ByVal tangCiListStr As String)
            Me.TransOrdersEndAsync(csn, tangCiListStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Routes through the shared InvokeAsync with this operation's own cached callback.
        ''' </summary>
        Public Overloads Sub TransOrdersEndAsync(ByVal csn As Integer, ByVal tangCiListStr As String, ByVal userState As Object)
            If (Me.TransOrdersEndOperationCompleted Is Nothing) Then
                Me.TransOrdersEndOperationCompleted = AddressOf Me.OnTransOrdersEndOperationCompleted
            End If
            Me.InvokeAsync("TransOrdersEnd", New Object() {csn, tangCiListStr}, Me.TransOrdersEndOperationCompleted, userState)
        End Sub
        
        Private Sub OnTransOrdersEndOperationCompleted(ByVal arg As Object)
            ' Handlers must check Cancelled as well as Error, since both come from the base
            ' completion data.
            If (Not (Me.TransOrdersEndCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TransOrdersEndCompleted(Me, New TransOrdersEndCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TransOrdersCancel", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TransOrdersCancel(ByVal csn As Integer, ByVal tangCiListStr As String) As String
            ' The string must equal the method name exactly, because Invoke resolves it by
            ' reflection.
            Dim results() As Object = Me.Invoke("TransOrdersCancel", New Object() {csn, tangCiListStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TransOrdersCancelAsync(ByVal csn As Integer, ByVal tangCiListStr As String)
            Me.TransOrdersCancelAsync(csn, tangCiListStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' The first call creates and caches the callback. Later calls reuse it.
        ''' </summary>
        Public Overloads Sub TransOrdersCancelAsync(ByVal csn As Integer, ByVal tangCiListStr As String, ByVal userState As Object)
            If (Me.TransOrdersCancelOperationCompleted Is Nothing) Then
                Me.TransOrdersCancelOperationCompleted = AddressOf Me.OnTransOrdersCancelOperationCompleted
            End If
            Me.InvokeAsync("TransOrdersCancel", New Object() {csn, tangCiListStr}, Me.TransOrdersCancelOperationCompleted, userState)
        End Sub
        
        Private Sub OnTransOrdersCancelOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the server's reply is ignored, but the operation has already run
            ' on the server.
            If (Not (Me.TransOrdersCancelCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TransOrdersCancelCompleted(Me, New TransOrdersCancelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TransOrdersToOther", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TransOrdersToOther(ByVal csn As Integer, ByVal tangCiListStr As String) As String
            ' Positional binding again: element 0 goes to csn and element 1 goes to tangCiListStr.
            Dim results() As Object = Me.Invoke("TransOrdersToOther", New Object() {csn, tangCiListStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TransOrdersToOtherAsync(ByVal csn As Integer, ByVal tangCiListStr As String)
            Me.TransOrdersToOtherAsync(csn, tangCiListStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState is passed through untouched, so any object, including Nothing, may be
        ''' supplied.
        ''' </summary>
        Public Overloads Sub TransOrdersToOtherAsync(ByVal csn As Integer, ByVal tangCiListStr As String, ByVal userState As Object)
            If (Me.TransOrdersToOtherOperationCompleted Is Nothing) Then
                Me.TransOrdersToOtherOperationCompleted = AddressOf Me.OnTransOrdersToOtherOperationCompleted
            End If
            Me.InvokeAsync("TransOrdersToOther", New Object() {csn, tangCiListStr}, Me.TransOrdersToOtherOperationCompleted, userState)
        End Sub
        
        Private Sub OnTransOrdersToOtherOperationCompleted(ByVal arg As Object)
            ' Each operation has its own event and backing field, so this fires independently of
            ' the other transport-order events.
            If (Not (Me.TransOrdersToOtherCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TransOrdersToOtherCompleted(Me, New TransOrdersToOtherCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TangCiInfoDelete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TangCiInfoDelete(ByVal csn As Integer, ByVal tangCiListStr As String) As String
            ' The name string must match this method name exactly.
            Dim results() As Object = Me.Invoke("TangCiInfoDelete", New Object() {csn, tangCiListStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TangCiInfoDeleteAsync(ByVal csn As Integer, ByVal tangCiListStr As String)
            Me.TangCiInfoDeleteAsync(csn, tangCiListStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Both overloads reach this method, so it is the single place where the delete request is
        ''' started.
        ''' </summary>
        Public Overloads Sub TangCiInfoDeleteAsync(ByVal csn As Integer, ByVal tangCiListStr As String, ByVal userState As Object)
            If (Me.TangCiInfoDeleteOperationCompleted Is Nothing) Then
                Me.TangCiInfoDeleteOperationCompleted = AddressOf Me.OnTangCiInfoDeleteOperationCompleted
            End If
            Me.InvokeAsync("TangCiInfoDelete", New Object() {csn, tangCiListStr}, Me.TangCiInfoDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnTangCiInfoDeleteOperationCompleted(ByVal arg As Object)
            ' Errors are not thrown to the caller. They arrive only through the Error property of
            ' the event args.
            If (Not (Me.TangCiInfoDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TangCiInfoDeleteCompleted(Me, New TangCiInfoDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TangCiInfoAdd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TangCiInfoAdd(ByVal csn As Integer, ByVal tangCiListStr As String) As String
            ' Keep this array in step with the asynchronous array below. Both bind to the same
            ' parameters by position.
            Dim results() As Object = Me.Invoke("TangCiInfoAdd", New Object() {csn, tangCiListStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TangCiInfoAddAsync(ByVal csn As Integer, ByVal tangCiListStr As String)
            Me.TangCiInfoAddAsync(csn, tangCiListStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' The cached callback means the first asynchronous add wires up completion handling for
        ''' every later one.
        ''' </summary>
        Public Overloads Sub TangCiInfoAddAsync(ByVal csn As Integer, ByVal tangCiListStr As String, ByVal userState As Object)
            If (Me.TangCiInfoAddOperationCompleted Is Nothing) Then
                Me.TangCiInfoAddOperationCompleted = AddressOf Me.OnTangCiInfoAddOperationCompleted
            End If
            Me.InvokeAsync("TangCiInfoAdd", New Object() {csn, tangCiListStr}, Me.TangCiInfoAddOperationCompleted, userState)
        End Sub
        
        Private Sub OnTangCiInfoAddOperationCompleted(ByVal arg As Object)
            ' The final guard follows the same pattern as the rest: the event is raised only when
            ' a handler is attached.
            If (Not (Me.TangCiInfoAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TangCiInfoAddCompleted(Me, New TangCiInfoAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
