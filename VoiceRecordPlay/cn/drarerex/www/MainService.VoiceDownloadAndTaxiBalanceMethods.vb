' Wraps a remote SOAP service so that each of its operations can be called like an ordinary
' method. Every operation has a blocking method that sends its arguments and returns the first
' value of the reply. It also has two Async overloads that start the same request in the
' background. The overload without userState passes Nothing to the one with userState. That
' overload caches one callback delegate per operation and hands the request to InvokeAsync. The
' private handler then turns the InvokeCompletedEventArgs into an operation-specific event args
' object and raises the completed event, but only when a handler is attached.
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
        ''' This overload fixes userState at Nothing, so the completed event carries no caller
        ''' token, and concurrent calls started here cannot be told apart by userState.
        ''' </summary>
        Public Overloads Sub GetZenriRenUnSignedFDListByOAAsync(ByVal csn As Integer, ByVal oa As String)
            Me.GetZenriRenUnSignedFDListByOAAsync(csn, oa, Nothing)
        End Sub
        
        Public Overloads Sub GetZenriRenUnSignedFDListByOAAsync(ByVal csn As Integer, ByVal oa As String, ByVal userState As Object)
            ' The callback delegate is built only on the first async call of this operation. The
            ' cached instance is reused by every later call, so no new delegate is allocated per
            ' request.
            If (Me.GetZenriRenUnSignedFDListByOAOperationCompleted Is Nothing) Then
                Me.GetZenriRenUnSignedFDListByOAOperationCompleted = AddressOf Me.OnGetZenriRenUnSignedFDListByOAOperationCompleted
            End If
            ' InvokeAsync finds the operation's SOAP metadata by this exact string on this class,
            ' so it must match the .NET method name. The array supplies the arguments by position
            ' in the order csn, oa. The call returns at once, and the reply arrives later on the
            ' cached callback.
            Me.InvokeAsync("GetZenriRenUnSignedFDListByOA", New Object() {csn, oa}, Me.GetZenriRenUnSignedFDListByOAOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once the background request ends, whether it succeeded, faulted or was cancelled.
        ''' InvokeAsync posts it through the synchronization context captured when the call started,
        ''' so in a UI application the event fires on the starting thread.
        ''' </summary>
        Private Sub OnGetZenriRenUnSignedFDListByOAOperationCompleted(ByVal arg As Object)
            ' When no handler is attached nothing is raised, so a failed or cancelled call with no
            ' subscribers is dropped without any exception reaching the caller.
            If (Not (Me.GetZenriRenUnSignedFDListByOACompletedEvent) Is Nothing) Then
                ' The cast exposes Results, Error, Cancelled and UserState, which the plain Object
                ' parameter does not.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are forwarded unchanged alongside Results, so a handler has
                ' to check them before it relies on any returned value.
                RaiseEvent GetZenriRenUnSignedFDListByOACompleted(Me, New GetZenriRenUnSignedFDListByOACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sets the SOAPAction header value and a document/literal wrapped binding. The request
        ''' body becomes one element named after the operation, holding one child per parameter
        ''' named exactly like the VB parameter, so renaming csn or lineId changes what the service
        ''' receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetZenriRenSignedResult", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetZenriRenSignedResult(ByVal csn As Integer, ByVal lineId As String) As String
            ' Invoke blocks the calling thread until the reply arrives and serializes the array by
            ' position against this method's own parameter list. A SOAP fault from the service
            ' surfaces here as a SoapException, not as a return value.
            Dim results() As Object = Me.Invoke("GetZenriRenSignedResult", New Object() {csn, lineId})
            ' Element zero holds the operation's return value. With Option Strict Off the CType
            ' converts it to String, and a nil return comes back as Nothing.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetZenriRenSignedResultAsync(ByVal csn As Integer, ByVal lineId As String)
            ' Same Nothing-userState shortcut as the other operations.
            Me.GetZenriRenSignedResultAsync(csn, lineId, Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument order csn, lineId must mirror GetZenriRenSignedResult, because InvokeAsync
        ''' serializes against the signature of the method with that name.
        ''' </summary>
        Public Overloads Sub GetZenriRenSignedResultAsync(ByVal csn As Integer, ByVal lineId As String, ByVal userState As Object)
            If (Me.GetZenriRenSignedResultOperationCompleted Is Nothing) Then
                Me.GetZenriRenSignedResultOperationCompleted = AddressOf Me.OnGetZenriRenSignedResultOperationCompleted
            End If
            Me.InvokeAsync("GetZenriRenSignedResult", New Object() {csn, lineId}, Me.GetZenriRenSignedResultOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the signed-result call. It does no parsing of the returned string
        ''' and only repackages what InvokeAsync delivered.
        ''' </summary>
        Private Sub OnGetZenriRenSignedResultOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetZenriRenSignedResultCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetZenriRenSignedResultCompleted(Me, New GetZenriRenSignedResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Both time bounds are unsigned 64-bit values, so a negative time cannot be passed. The
        ''' reply is returned as a raw Object rather than a typed value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdTaxiRunningInfoReport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdTaxiRunningInfoReport(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal tidGroup As String, ByVal isTidLogin As Boolean) As Object
            ' The five arguments go in the fixed order centersn, startTime, endTime, tidGroup,
            ' isTidLogin. Swapping startTime and endTime still compiles, since both are ULong, but
            ' the service then receives them reversed.
            Dim results() As Object = Me.Invoke("CmdTaxiRunningInfoReport", New Object() {centersn, startTime, endTime, tidGroup, isTidLogin})
            ' There is no cast here: whatever the serializer produced for the return element is
            ' handed back as Object, and callers must check its runtime type themselves.
            Return results(0)
        End Function
        
        Public Overloads Sub CmdTaxiRunningInfoReportAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal tidGroup As String, ByVal isTidLogin As Boolean)
            ' Forwards with userState set to Nothing.
            Me.CmdTaxiRunningInfoReportAsync(centersn, startTime, endTime, tidGroup, isTidLogin, Nothing)
        End Sub
        
        Public Overloads Sub CmdTaxiRunningInfoReportAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal tidGroup As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' The callback field is assigned on first use without any locking and then stays set
            ' for the life of this proxy instance.
            If (Me.CmdTaxiRunningInfoReportOperationCompleted Is Nothing) Then
                Me.CmdTaxiRunningInfoReportOperationCompleted = AddressOf Me.OnCmdTaxiRunningInfoReportOperationCompleted
            End If
            ' The argument array must list the same five values in the same order as the blocking
            ' CmdTaxiRunningInfoReport, or the request will not match the binding.
            Me.InvokeAsync("CmdTaxiRunningInfoReport", New Object() {centersn, startTime, endTime, tidGroup, isTidLogin}, Me.CmdTaxiRunningInfoReportOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises the report event, wrapping the untyped result, the error, the cancel flag and
        ''' userState in CmdTaxiRunningInfoReportCompletedEventArgs.
        ''' </summary>
        Private Sub OnCmdTaxiRunningInfoReportOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdTaxiRunningInfoReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdTaxiRunningInfoReportCompleted(Me, New CmdTaxiRunningInfoReportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Like CmdTaxiRunningInfoReport, this returns the first reply value uncast as Object.
        ''' giStr goes over the wire as a single string element exactly as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RemoveGroupsFromUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RemoveGroupsFromUser(ByVal centersn As Integer, ByVal giStr As String, ByVal isTidLogin As Boolean) As Object
            ' Three arguments in the order centersn, giStr, isTidLogin. The Boolean is serialized
            ' as an xsd:boolean child element.
            Dim results() As Object = Me.Invoke("RemoveGroupsFromUser", New Object() {centersn, giStr, isTidLogin})
            Return results(0)
        End Function
        
        Public Overloads Sub RemoveGroupsFromUserAsync(ByVal centersn As Integer, ByVal giStr As String, ByVal isTidLogin As Boolean)
            ' Passes Nothing as userState.
            Me.RemoveGroupsFromUserAsync(centersn, giStr, isTidLogin, Nothing)
        End Sub
        
        Public Overloads Sub RemoveGroupsFromUserAsync(ByVal centersn As Integer, ByVal giStr As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.RemoveGroupsFromUserOperationCompleted Is Nothing) Then
                Me.RemoveGroupsFromUserOperationCompleted = AddressOf Me.OnRemoveGroupsFromUserOperationCompleted
            End If
            ' The request starts on a background operation and the method returns immediately. Any
            ' outcome, including a fault, is reported only through RemoveGroupsFromUserCompleted.
            Me.InvokeAsync("RemoveGroupsFromUser", New Object() {centersn, giStr, isTidLogin}, Me.RemoveGroupsFromUserOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completion of the group-removal call. A caller who never subscribed to the event
        ''' receives neither the result nor the error.
        ''' </summary>
        Private Sub OnRemoveGroupsFromUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.RemoveGroupsFromUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RemoveGroupsFromUserCompleted(Me, New RemoveGroupsFromUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns the reply as a String. Besides centersn, its only inputs are the two ULong
        ''' bounds and isTidLogin.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DownloadVoiceDataByUserChannelid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DownloadVoiceDataByUserChannelid(ByVal centersn As Integer, ByVal uStartTime As ULong, ByVal uEndTime As ULong, ByVal isTidLogin As Boolean) As String
            ' The order is centersn, uStartTime, uEndTime, isTidLogin, matching the parameter list
            ' that Invoke reflects over.
            Dim results() As Object = Me.Invoke("DownloadVoiceDataByUserChannelid", New Object() {centersn, uStartTime, uEndTime, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DownloadVoiceDataByUserChannelidAsync(ByVal centersn As Integer, ByVal uStartTime As ULong, ByVal uEndTime As ULong, ByVal isTidLogin As Boolean)
            Me.DownloadVoiceDataByUserChannelidAsync(centersn, uStartTime, uEndTime, isTidLogin, Nothing)
        End Sub
        
        Public Overloads Sub DownloadVoiceDataByUserChannelidAsync(ByVal centersn As Integer, ByVal uStartTime As ULong, ByVal uEndTime As ULong, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' Reuses the cached callback for this operation, so every outstanding download call
            ' reports through the same handler, and userState is what tells them apart.
            If (Me.DownloadVoiceDataByUserChannelidOperationCompleted Is Nothing) Then
                Me.DownloadVoiceDataByUserChannelidOperationCompleted = AddressOf Me.OnDownloadVoiceDataByUserChannelidOperationCompleted
            End If
            Me.InvokeAsync("DownloadVoiceDataByUserChannelid", New Object() {centersn, uStartTime, uEndTime, isTidLogin}, Me.DownloadVoiceDataByUserChannelidOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the download result string and status to subscribers of
        ''' DownloadVoiceDataByUserChannelidCompleted.
        ''' </summary>
        Private Sub OnDownloadVoiceDataByUserChannelidOperationCompleted(ByVal arg As Object)
            If (Not (Me.DownloadVoiceDataByUserChannelidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DownloadVoiceDataByUserChannelidCompleted(Me, New DownloadVoiceDataByUserChannelidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Differs from DownloadVoiceDataByUserChannelid by the extra tid string, sent as the
        ''' second argument, and by its own operation name and SOAPAction.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DownloadVoiceDataByUserTid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DownloadVoiceDataByUserTid(ByVal centersn As Integer, ByVal tid As String, ByVal uStartTime As ULong, ByVal uEndTime As ULong, ByVal isTidLogin As Boolean) As String
            ' tid sits between centersn and the time bounds in the array. Inserting it elsewhere
            ' would shift every later argument onto the wrong element.
            Dim results() As Object = Me.Invoke("DownloadVoiceDataByUserTid", New Object() {centersn, tid, uStartTime, uEndTime, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub DownloadVoiceDataByUserTidAsync(ByVal centersn As Integer, ByVal tid As String, ByVal uStartTime As ULong, ByVal uEndTime As ULong, ByVal isTidLogin As Boolean)
            Me.DownloadVoiceDataByUserTidAsync(centersn, tid, uStartTime, uEndTime, isTidLogin, Nothing)
        End Sub
        
        Public Overloads Sub DownloadVoiceDataByUserTidAsync(ByVal centersn As Integer, ByVal tid As String, ByVal uStartTime As ULong, ByVal uEndTime As ULong, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.DownloadVoiceDataByUserTidOperationCompleted Is Nothing) Then
                Me.DownloadVoiceDataByUserTidOperationCompleted = AddressOf Me.OnDownloadVoiceDataByUserTidOperationCompleted
            End If
            ' Sends the same five values as the blocking call, in the same order.
            Me.InvokeAsync("DownloadVoiceDataByUserTid", New Object() {centersn, tid, uStartTime, uEndTime, isTidLogin}, Me.DownloadVoiceDataByUserTidOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Repackages the completion for DownloadVoiceDataByUserTidCompleted. The returned string
        ''' is not inspected here.
        ''' </summary>
        Private Sub OnDownloadVoiceDataByUserTidOperationCompleted(ByVal arg As Object)
            If (Not (Me.DownloadVoiceDataByUserTidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DownloadVoiceDataByUserTidCompleted(Me, New DownloadVoiceDataByUserTidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' money is a Double, so the amount is sent as xsd:double, and a decimal fraction such as
        ''' 0.1 travels as the nearest binary value rather than exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiAddYuEByTid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiAddYuEByTid(ByVal centersn As Integer, ByVal tid As String, ByVal money As Double) As String
            ' Each call sends a new request. The proxy keeps no record of earlier calls, so
            ' calling it twice sends two requests.
            Dim results() As Object = Me.Invoke("TaxiAddYuEByTid", New Object() {centersn, tid, money})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TaxiAddYuEByTidAsync(ByVal centersn As Integer, ByVal tid As String, ByVal money As Double)
            Me.TaxiAddYuEByTidAsync(centersn, tid, money, Nothing)
        End Sub
        
        Public Overloads Sub TaxiAddYuEByTidAsync(ByVal centersn As Integer, ByVal tid As String, ByVal money As Double, ByVal userState As Object)
            ' Same lazy delegate setup. The delegate is shared by all async calls of this
            ' operation on this instance.
            If (Me.TaxiAddYuEByTidOperationCompleted Is Nothing) Then
                Me.TaxiAddYuEByTidOperationCompleted = AddressOf Me.OnTaxiAddYuEByTidOperationCompleted
            End If
            Me.InvokeAsync("TaxiAddYuEByTid", New Object() {centersn, tid, money}, Me.TaxiAddYuEByTidOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handles completion of the add-balance call. Check Error and Cancelled in the event args
        ''' before reading the returned string.
        ''' </summary>
        Private Sub OnTaxiAddYuEByTidOperationCompleted(ByVal arg As Object)
            If (Not (Me.TaxiAddYuEByTidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiAddYuEByTidCompleted(Me, New TaxiAddYuEByTidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter types as TaxiAddYuEByTid but a different operation name and SOAPAction,
        ''' so confusing the two compiles cleanly and sends the other request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiUpdateYueByTid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiUpdateYueByTid(ByVal centersn As Integer, ByVal tid As String, ByVal money As Double) As String
            ' Arguments are centersn, tid, money in that order. The Double is serialized with the
            ' same precision limits as in TaxiAddYuEByTid.
            Dim results() As Object = Me.Invoke("TaxiUpdateYueByTid", New Object() {centersn, tid, money})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TaxiUpdateYueByTidAsync(ByVal centersn As Integer, ByVal tid As String, ByVal money As Double)
            Me.TaxiUpdateYueByTidAsync(centersn, tid, money, Nothing)
        End Sub
        
        Public Overloads Sub TaxiUpdateYueByTidAsync(ByVal centersn As Integer, ByVal tid As String, ByVal money As Double, ByVal userState As Object)
            If (Me.TaxiUpdateYueByTidOperationCompleted Is Nothing) Then
                Me.TaxiUpdateYueByTidOperationCompleted = AddressOf Me.OnTaxiUpdateYueByTidOperationCompleted
            End If
            ' Starts the update in the background and returns before the service has acted on it.
            Me.InvokeAsync("TaxiUpdateYueByTid", New Object() {centersn, tid, money}, Me.TaxiUpdateYueByTidOperationCompleted, userState)
        End Sub
        
        Private Sub OnTaxiUpdateYueByTidOperationCompleted(ByVal arg As Object)
            If (Not (Me.TaxiUpdateYueByTidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiUpdateYueByTidCompleted(Me, New TaxiUpdateYueByTidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends only centersn and tid and returns the reply string unchanged, for the caller to
        ''' interpret.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiQueryYueByUserId", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiQueryYueByUserId(ByVal centersn As Integer, ByVal tid As String) As String
            ' The child element is named tid after the VB parameter, independent of the UserId in
            ' the method name, because wrapped literal style takes element names from parameters.
            Dim results() As Object = Me.Invoke("TaxiQueryYueByUserId", New Object() {centersn, tid})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TaxiQueryYueByUserIdAsync(ByVal centersn As Integer, ByVal tid As String)
            Me.TaxiQueryYueByUserIdAsync(centersn, tid, Nothing)
        End Sub
        
        Public Overloads Sub TaxiQueryYueByUserIdAsync(ByVal centersn As Integer, ByVal tid As String, ByVal userState As Object)
            If (Me.TaxiQueryYueByUserIdOperationCompleted Is Nothing) Then
                Me.TaxiQueryYueByUserIdOperationCompleted = AddressOf Me.OnTaxiQueryYueByUserIdOperationCompleted
            End If
            ' Two arguments plus userState. The reply comes back through
            ' TaxiQueryYueByUserIdCompleted.
            Me.InvokeAsync("TaxiQueryYueByUserId", New Object() {centersn, tid}, Me.TaxiQueryYueByUserIdOperationCompleted, userState)
        End Sub
        
        Private Sub OnTaxiQueryYueByUserIdOperationCompleted(ByVal arg As Object)
            If (Not (Me.TaxiQueryYueByUserIdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiQueryYueByUserIdCompleted(Me, New TaxiQueryYueByUserIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The time bounds here are Double, not the ULong used by the download and running-report
        ''' calls, so they serialize as xsd:double. A caller moving values between these methods
        ''' must convert them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiQueryJiFeiRecord", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiQueryJiFeiRecord(ByVal centersn As Integer, ByVal tid As String, ByVal startTime As Double, ByVal endTime As Double, ByVal FeaType As Integer) As String
            ' Order is centersn, tid, startTime, endTime, FeaType. The two Double bounds are easy
            ' to swap without a compile error.
            Dim results() As Object = Me.Invoke("TaxiQueryJiFeiRecord", New Object() {centersn, tid, startTime, endTime, FeaType})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TaxiQueryJiFeiRecordAsync(ByVal centersn As Integer, ByVal tid As String, ByVal startTime As Double, ByVal endTime As Double, ByVal FeaType As Integer)
            Me.TaxiQueryJiFeiRecordAsync(centersn, tid, startTime, endTime, FeaType, Nothing)
        End Sub
        
        Public Overloads Sub TaxiQueryJiFeiRecordAsync(ByVal centersn As Integer, ByVal tid As String, ByVal startTime As Double, ByVal endTime As Double, ByVal FeaType As Integer, ByVal userState As Object)
            If (Me.TaxiQueryJiFeiRecordOperationCompleted Is Nothing) Then
                Me.TaxiQueryJiFeiRecordOperationCompleted = AddressOf Me.OnTaxiQueryJiFeiRecordOperationCompleted
            End If
            ' Forwards all five values plus userState. The completion lands in
            ' OnTaxiQueryJiFeiRecordOperationCompleted.
            Me.InvokeAsync("TaxiQueryJiFeiRecord", New Object() {centersn, tid, startTime, endTime, FeaType}, Me.TaxiQueryJiFeiRecordOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises TaxiQueryJiFeiRecordCompleted only when a handler is attached, so unobserved
        ''' failures are silently discarded.
        ''' </summary>
        Private Sub OnTaxiQueryJiFeiRecordOperationCompleted(ByVal arg As Object)
            If (Not (Me.TaxiQueryJiFeiRecordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiQueryJiFeiRecordCompleted(Me, New TaxiQueryJiFeiRecordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes only centersn and a Double time window and returns the reply as a String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiQueryAckTotalLog", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiQueryAckTotalLog(ByVal centersn As Integer, ByVal startTime As Double, ByVal endTime As Double) As String
            Dim results() As Object = Me.Invoke("TaxiQueryAckTotalLog", New Object() {centersn, startTime, endTime})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TaxiQueryAckTotalLogAsync(ByVal centersn As Integer, ByVal startTime As Double, ByVal endTime As Double)
            Me.TaxiQueryAckTotalLogAsync(centersn, startTime, endTime, Nothing)
        End Sub
        
        Public Overloads Sub TaxiQueryAckTotalLogAsync(ByVal centersn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal userState As Object)
            If (Me.TaxiQueryAckTotalLogOperationCompleted Is Nothing) Then
                Me.TaxiQueryAckTotalLogOperationCompleted = AddressOf Me.OnTaxiQueryAckTotalLogOperationCompleted
            End If
            ' Starts the request with the three values in declared order and returns immediately.
            Me.InvokeAsync("TaxiQueryAckTotalLog", New Object() {centersn, startTime, endTime}, Me.TaxiQueryAckTotalLogOperationCompleted, userState)
        End Sub
        
        Private Sub OnTaxiQueryAckTotalLogOperationCompleted(ByVal arg As Object)
            If (Not (Me.TaxiQueryAckTotalLogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiQueryAckTotalLogCompleted(Me, New TaxiQueryAckTotalLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same time window as TaxiQueryAckTotalLog plus a trailing tag string, which is the fourth
        ''' child element of the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiQueryAckTotalReport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiQueryAckTotalReport(ByVal centersn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal tag As String) As String
            ' tag is last in the array. Adding a parameter before it would require the same
            ' reordering here, in both Async overloads and in the method signature.
            Dim results() As Object = Me.Invoke("TaxiQueryAckTotalReport", New Object() {centersn, startTime, endTime, tag})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TaxiQueryAckTotalReportAsync(ByVal centersn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal tag As String)
            Me.TaxiQueryAckTotalReportAsync(centersn, startTime, endTime, tag, Nothing)
        End Sub
        
        Public Overloads Sub TaxiQueryAckTotalReportAsync(ByVal centersn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal tag As String, ByVal userState As Object)
            If (Me.TaxiQueryAckTotalReportOperationCompleted Is Nothing) Then
                Me.TaxiQueryAckTotalReportOperationCompleted = AddressOf Me.OnTaxiQueryAckTotalReportOperationCompleted
            End If
            ' Carries tag through to the background request alongside the time window.
            Me.InvokeAsync("TaxiQueryAckTotalReport", New Object() {centersn, startTime, endTime, tag}, Me.TaxiQueryAckTotalReportOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Repackages the report completion for TaxiQueryAckTotalReportCompleted.
        ''' </summary>
        Private Sub OnTaxiQueryAckTotalReportOperationCompleted(ByVal arg As Object)
            If (Not (Me.TaxiQueryAckTotalReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiQueryAckTotalReportCompleted(Me, New TaxiQueryAckTotalReportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' With six parameters, this takes more arguments than any other operation here. callSrc
        ''' and ackSmsType are both Integer, and tidListStr is sent as a single string element
        ''' exactly as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiQueryAckSmsCount", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiQueryAckSmsCount(ByVal centersn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal callSrc As Integer, ByVal tidListStr As String, ByVal ackSmsType As Integer) As String
            ' Order is centersn, startTime, endTime, callSrc, tidListStr, ackSmsType. Swapping the
            ' two Integer arguments compiles but changes the request.
            Dim results() As Object = Me.Invoke("TaxiQueryAckSmsCount", New Object() {centersn, startTime, endTime, callSrc, tidListStr, ackSmsType})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TaxiQueryAckSmsCountAsync(ByVal centersn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal callSrc As Integer, ByVal tidListStr As String, ByVal ackSmsType As Integer)
            ' Passes Nothing as userState, so results of concurrent count queries started here
            ' carry no token to tell them apart.
            Me.TaxiQueryAckSmsCountAsync(centersn, startTime, endTime, callSrc, tidListStr, ackSmsType, Nothing)
        End Sub
        
        Public Overloads Sub TaxiQueryAckSmsCountAsync(ByVal centersn As Integer, ByVal startTime As Double, ByVal endTime As Double, ByVal callSrc As Integer, ByVal tidListStr As String, ByVal ackSmsType As Integer, ByVal userState As Object)
            ' Creates the cached callback on first use and reuses it for every later call of this
            ' operation on this instance.
            If (Me.TaxiQueryAckSmsCountOperationCompleted Is Nothing) Then
                Me.TaxiQueryAckSmsCountOperationCompleted = AddressOf Me.OnTaxiQueryAckSmsCountOperationCompleted
            End If
            ' userState is returned untouched in the completed event args, so a caller running
            ' several count queries at once can match each reply to its request.
            Me.InvokeAsync("TaxiQueryAckSmsCount", New Object() {centersn, startTime, endTime, callSrc, tidListStr, ackSmsType}, Me.TaxiQueryAckSmsCountOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
