' Client-side calls to a remote SOAP service that sends commands to one or more devices: alert
' switches, interval and distance settings, timed photo capture, an update command, sleep mode and
' others. Every operation uses the same pattern. A blocking function hands its arguments to the
' base class Invoke and casts the first returned value to String. An Async overload without
' userState forwards Nothing to the overload that takes one. That overload stores a callback
' delegate in a per-operation field and calls InvokeAsync, and the private On...OperationCompleted
' handler turns the reply into typed event args and raises the matching Completed event, which
' callers must subscribe to before starting the call.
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
        
        '''<remarks/>
        Public Overloads Sub CmdTransMsgAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal isTrans As Boolean, ByVal userState As Object)
            ' The delegate is created on the first async call and kept in the field, so later
            ' CmdTransMsg calls reuse the same SendOrPostCallback instead of allocating a new one.
            ' The check and the assignment are not locked, so two threads making the first call
            ' together may each create one; both point at the same handler, so either assignment
            ' behaves the same.
            If (Me.CmdTransMsgOperationCompleted Is Nothing) Then
                Me.CmdTransMsgOperationCompleted = AddressOf Me.OnCmdTransMsgOperationCompleted
            End If
            ' The array order must match the operation's parameter order, because the base class
            ' writes element N of the array as the Nth child of the request element. userState is
            ' never sent to the server; the base class keeps it to identify this call for
            ' CancelAsync and hands it back in the completion args.
            Me.InvokeAsync("CmdTransMsg", New Object() {csn, tidList, cmdSrc, isTrans}, Me.CmdTransMsgOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class calls this through the synchronization context captured when InvokeAsync
        ''' ran, so for a caller on a UI thread the event below is raised on that UI thread.
        ''' </summary>
        Private Sub OnCmdTransMsgOperationCompleted(ByVal arg As Object)
            ' CmdTransMsgCompletedEvent is the hidden backing field Visual Basic creates for the
            ' CmdTransMsgCompleted event. When it is Nothing nobody is listening, and the reply,
            ' including any error it carries, is dropped without notice.
            If (Not (Me.CmdTransMsgCompletedEvent) Is Nothing) Then
                ' The base class passes its completion data as InvokeCompletedEventArgs typed as
                ' Object, which the cast recovers.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are forwarded unchanged. When Error is
                ' set or Cancelled is True, Results holds no usable return value, so handlers
                ' should test those two first.
                RaiseEvent CmdTransMsgCompleted(Me, New CmdTransMsgCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdAutoTakePhoto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdAutoTakePhoto(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal subCmd As EnumSetModePara, ByVal startTime As Date, ByVal endTime As Date, ByVal camera As Integer, ByVal interval As Integer, ByVal resolution As EnumPhotoResolution) As String
            ' Blocks the calling thread until the server replies or the Timeout property runs out.
            ' A SOAP fault comes back as a SoapException and a transport failure as a
            ' WebException, and neither is caught here. startTime and endTime are written as
            ' xs:dateTime values, and each value's DateTimeKind decides whether and how a time
            ' zone offset is written.
            Dim results() As Object = Me.Invoke("CmdAutoTakePhoto", New Object() {csn, tidList, cmdSrc, subCmd, startTime, endTime, camera, interval, resolution})
            ' results holds the response values in order; with no ByRef parameters, element 0 is
            ' the operation's return value. If the reply carries no return element it stays
            ' Nothing, and CType then yields Nothing rather than an empty string, so callers
            ' should handle both.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdAutoTakePhotoAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal subCmd As EnumSetModePara, ByVal startTime As Date, ByVal endTime As Date, ByVal camera As Integer, ByVal interval As Integer, ByVal resolution As EnumPhotoResolution)
            ' Passing Nothing as userState means this call cannot be singled out by CancelAsync,
            ' and its completion args report Nothing as UserState.
            Me.CmdAutoTakePhotoAsync(csn, tidList, cmdSrc, subCmd, startTime, endTime, camera, interval, resolution, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdAutoTakePhotoAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal subCmd As EnumSetModePara, ByVal startTime As Date, ByVal endTime As Date, ByVal camera As Integer, ByVal interval As Integer, ByVal resolution As EnumPhotoResolution, ByVal userState As Object)
            ' The delegate field is separate for each operation, so CmdAutoTakePhoto completions
            ' reach only OnCmdAutoTakePhotoOperationCompleted and never another operation's
            ' handler.
            If (Me.CmdAutoTakePhotoOperationCompleted Is Nothing) Then
                Me.CmdAutoTakePhotoOperationCompleted = AddressOf Me.OnCmdAutoTakePhotoOperationCompleted
            End If
            ' The nine arguments go in the same order as in the blocking CmdAutoTakePhoto. subCmd
            ' and resolution are enum values, which the XML serializer writes by their XML enum
            ' names rather than as numbers, so renaming an enum member changes what the server
            ' receives.
            Me.InvokeAsync("CmdAutoTakePhoto", New Object() {csn, tidList, cmdSrc, subCmd, startTime, endTime, camera, interval, resolution}, Me.CmdAutoTakePhotoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each CmdAutoTakePhoto async call, whether it succeeded, failed or was
        ''' cancelled.
        ''' </summary>
        Private Sub OnCmdAutoTakePhotoOperationCompleted(ByVal arg As Object)
            ' A handler attached after the reply has been posted misses it, so subscribe to
            ' CmdAutoTakePhotoCompleted before calling CmdAutoTakePhotoAsync.
            If (Not (Me.CmdAutoTakePhotoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args receive the raw Results array, and element 0 of that array is the
                ' String reply, as in the blocking call.
                RaiseEvent CmdAutoTakePhotoCompleted(Me, New CmdAutoTakePhotoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdAccAlert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdAccAlert(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal open As Boolean) As String
            ' open is written as an xs:boolean. Like every method here, nothing checks csn or
            ' tidList before sending; the server alone decides what values are valid.
            Dim results() As Object = Me.Invoke("CmdAccAlert", New Object() {csn, tidList, cmdSrc, open})
            ' The String reply is returned exactly as the server sent it; nothing here parses it
            ' or turns it into a success flag.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdAccAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal open As Boolean)
            ' The shorter overload exists so callers who don't need to tell parallel calls apart
            ' can leave out userState.
            Me.CmdAccAlertAsync(csn, tidList, cmdSrc, open, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdAccAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal open As Boolean, ByVal userState As Object)
            ' Same lazy delegate setup as the other operations, keyed to the CmdAccAlert field.
            If (Me.CmdAccAlertOperationCompleted Is Nothing) Then
                Me.CmdAccAlertOperationCompleted = AddressOf Me.OnCmdAccAlertOperationCompleted
            End If
            ' The four arguments must stay in the order of the blocking CmdAccAlert, or the server
            ' will read open in the wrong slot or reject the request.
            Me.InvokeAsync("CmdAccAlert", New Object() {csn, tidList, cmdSrc, open}, Me.CmdAccAlertOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CmdAccAlertCompleted only when it has subscribers.
        ''' </summary>
        Private Sub OnCmdAccAlertOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdAccAlertCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers get the same sender, Me, for every operation, so the args type, not the
                ' sender, tells which command finished.
                RaiseEvent CmdAccAlertCompleted(Me, New CmdAccAlertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdSetLTInterval", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdSetLTInterval(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal isValide As Integer, ByVal setInterval As Integer, ByVal count As Integer) As String
            ' isValide, setInterval and count all go out as plain integers, with no range checks.
            ' A wrong value in isValide, for example, is not caught here and reaches the server as
            ' it is.
            Dim results() As Object = Me.Invoke("CmdSetLTInterval", New Object() {csn, tidList, cmdSrc, isValide, setInterval, count})
            ' As in every blocking method here, a fault throws out of Invoke before this line
            ' runs, so reaching it means the server answered.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdSetLTIntervalAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal isValide As Integer, ByVal setInterval As Integer, ByVal count As Integer)
            ' Forwards Nothing as userState to the full overload.
            Me.CmdSetLTIntervalAsync(csn, tidList, cmdSrc, isValide, setInterval, count, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdSetLTIntervalAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal isValide As Integer, ByVal setInterval As Integer, ByVal count As Integer, ByVal userState As Object)
            ' The delegate is created at most once for this field unless two threads race on the
            ' first call.
            If (Me.CmdSetLTIntervalOperationCompleted Is Nothing) Then
                Me.CmdSetLTIntervalOperationCompleted = AddressOf Me.OnCmdSetLTIntervalOperationCompleted
            End If
            ' The six arguments keep the blocking method's order; changing the order here without
            ' changing it in CmdSetLTInterval would make the two methods send different requests.
            Me.InvokeAsync("CmdSetLTInterval", New Object() {csn, tidList, cmdSrc, isValide, setInterval, count}, Me.CmdSetLTIntervalOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CmdSetLTInterval; it raises the event only when someone listens.
        ''' </summary>
        Private Sub OnCmdSetLTIntervalOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdSetLTIntervalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed through so the handler can tell a failed or
                ' cancelled call from a real reply.
                RaiseEvent CmdSetLTIntervalCompleted(Me, New CmdSetLTIntervalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdTransModeSelect", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdTransModeSelect(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal transMode As Integer, ByVal deviceModel As Integer) As String
            ' transMode and deviceModel are raw Integer codes; their meaning is set by the server,
            ' and this proxy passes them through without mapping.
            Dim results() As Object = Me.Invoke("CmdTransModeSelect", New Object() {csn, tidList, cmdSrc, transMode, deviceModel})
            ' Returns the first response value as a String, which may be Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdTransModeSelectAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal transMode As Integer, ByVal deviceModel As Integer)
            ' The same call with a Nothing userState.
            Me.CmdTransModeSelectAsync(csn, tidList, cmdSrc, transMode, deviceModel, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdTransModeSelectAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal transMode As Integer, ByVal deviceModel As Integer, ByVal userState As Object)
            ' Lazy setup of the CmdTransModeSelect callback field.
            If (Me.CmdTransModeSelectOperationCompleted Is Nothing) Then
                Me.CmdTransModeSelectOperationCompleted = AddressOf Me.OnCmdTransModeSelectOperationCompleted
            End If
            ' Starts the call and returns at once; the reply arrives later through the callback.
            Me.InvokeAsync("CmdTransModeSelect", New Object() {csn, tidList, cmdSrc, transMode, deviceModel}, Me.CmdTransModeSelectOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CmdTransModeSelect.
        ''' </summary>
        Private Sub OnCmdTransModeSelectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdTransModeSelectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args carry the reply; their UserState is whatever object the caller
                ' passed, or Nothing.
                RaiseEvent CmdTransModeSelectCompleted(Me, New CmdTransModeSelectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdSetDistance", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdSetDistance(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal modeSelect As EnumDistanceMode, ByVal distanceToSet As Integer) As String
            ' modeSelect is an EnumDistanceMode value, sent by its XML enum name; distanceToSet is
            ' a plain Integer with no unit or range check here.
            Dim results() As Object = Me.Invoke("CmdSetDistance", New Object() {csn, tidList, cmdSrc, modeSelect, distanceToSet})
            ' Same result handling as the other blocking methods: element 0 cast to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdSetDistanceAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal modeSelect As EnumDistanceMode, ByVal distanceToSet As Integer)
            ' Forwards Nothing as userState.
            Me.CmdSetDistanceAsync(csn, tidList, cmdSrc, modeSelect, distanceToSet, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdSetDistanceAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal modeSelect As EnumDistanceMode, ByVal distanceToSet As Integer, ByVal userState As Object)
            ' The CmdSetDistance callback field is filled on the first async call.
            If (Me.CmdSetDistanceOperationCompleted Is Nothing) Then
                Me.CmdSetDistanceOperationCompleted = AddressOf Me.OnCmdSetDistanceOperationCompleted
            End If
            ' Argument order matches the blocking CmdSetDistance.
            Me.InvokeAsync("CmdSetDistance", New Object() {csn, tidList, cmdSrc, modeSelect, distanceToSet}, Me.CmdSetDistanceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CmdSetDistance.
        ''' </summary>
        Private Sub OnCmdSetDistanceOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdSetDistanceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' When no handler is attached, this line is skipped and the result is lost.
                RaiseEvent CmdSetDistanceCompleted(Me, New CmdSetDistanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdUpdate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdUpdate(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc) As String
            ' CmdUpdate sends only the three arguments every command here starts with: csn,
            ' tidList and cmdSrc.
            Dim results() As Object = Me.Invoke("CmdUpdate", New Object() {csn, tidList, cmdSrc})
            ' The reply is returned as a String cast from element 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdUpdateAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc)
            ' Forwards Nothing as userState.
            Me.CmdUpdateAsync(csn, tidList, cmdSrc, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdUpdateAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal userState As Object)
            ' Lazy setup of the CmdUpdate callback field.
            If (Me.CmdUpdateOperationCompleted Is Nothing) Then
                Me.CmdUpdateOperationCompleted = AddressOf Me.OnCmdUpdateOperationCompleted
            End If
            ' Only the three common arguments go into the request array.
            Me.InvokeAsync("CmdUpdate", New Object() {csn, tidList, cmdSrc}, Me.CmdUpdateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CmdUpdate.
        ''' </summary>
        Private Sub OnCmdUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the reply fields unchanged to CmdUpdateCompleted handlers.
                RaiseEvent CmdUpdateCompleted(Me, New CmdUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdGuaiDian", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdGuaiDian(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal angle As Integer) As String
            ' angle is sent as a plain Integer; nothing here limits it to any range of degrees.
            Dim results() As Object = Me.Invoke("CmdGuaiDian", New Object() {csn, tidList, cmdSrc, angle})
            ' Returns element 0 of the reply as a String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdGuaiDianAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal angle As Integer)
            ' Forwards Nothing as userState.
            Me.CmdGuaiDianAsync(csn, tidList, cmdSrc, angle, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdGuaiDianAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal angle As Integer, ByVal userState As Object)
            ' Lazy setup of the CmdGuaiDian callback field.
            If (Me.CmdGuaiDianOperationCompleted Is Nothing) Then
                Me.CmdGuaiDianOperationCompleted = AddressOf Me.OnCmdGuaiDianOperationCompleted
            End If
            ' Request array in the same order as the blocking CmdGuaiDian.
            Me.InvokeAsync("CmdGuaiDian", New Object() {csn, tidList, cmdSrc, angle}, Me.CmdGuaiDianOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CmdGuaiDian.
        ''' </summary>
        Private Sub OnCmdGuaiDianOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdGuaiDianCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises CmdGuaiDianCompleted with the forwarded results.
                RaiseEvent CmdGuaiDianCompleted(Me, New CmdGuaiDianCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdDistanceInterval", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdDistanceInterval(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal distance As Integer, ByVal DistanceDriverNotLogin As Integer, ByVal DistanceSleep As Integer, ByVal DistanceEmergency As Integer) As String
            ' Parameter names become the XML element names in the request, so the capitalized
            ' DistanceDriverNotLogin, DistanceSleep and DistanceEmergency must stay spelled
            ' exactly this way; renaming any of them changes the wire format even though the
            ' Visual Basic code would still compile.
            Dim results() As Object = Me.Invoke("CmdDistanceInterval", New Object() {csn, tidList, cmdSrc, distance, DistanceDriverNotLogin, DistanceSleep, DistanceEmergency})
            ' Returns element 0 of the reply as a String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdDistanceIntervalAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal distance As Integer, ByVal DistanceDriverNotLogin As Integer, ByVal DistanceSleep As Integer, ByVal DistanceEmergency As Integer)
            ' Forwards all seven arguments with a Nothing userState.
            Me.CmdDistanceIntervalAsync(csn, tidList, cmdSrc, distance, DistanceDriverNotLogin, DistanceSleep, DistanceEmergency, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdDistanceIntervalAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal distance As Integer, ByVal DistanceDriverNotLogin As Integer, ByVal DistanceSleep As Integer, ByVal DistanceEmergency As Integer, ByVal userState As Object)
            ' Lazy setup of the CmdDistanceInterval callback field.
            If (Me.CmdDistanceIntervalOperationCompleted Is Nothing) Then
                Me.CmdDistanceIntervalOperationCompleted = AddressOf Me.OnCmdDistanceIntervalOperationCompleted
            End If
            ' The seven values keep the blocking method's order; the three Distance... integers
            ' are easy to swap because they share a type, and the compiler will not catch it.
            Me.InvokeAsync("CmdDistanceInterval", New Object() {csn, tidList, cmdSrc, distance, DistanceDriverNotLogin, DistanceSleep, DistanceEmergency}, Me.CmdDistanceIntervalOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CmdDistanceInterval.
        ''' </summary>
        Private Sub OnCmdDistanceIntervalOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdDistanceIntervalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises CmdDistanceIntervalCompleted with the forwarded results.
                RaiseEvent CmdDistanceIntervalCompleted(Me, New CmdDistanceIntervalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdLowSpeedAlert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdLowSpeedAlert(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal stopTime As Integer, ByVal oprMode As EnumSetModePara) As String
            ' CmdLowSpeedAlert and CmdStopLongTimeAlert take identical parameter lists and differ
            ' only in operation name and SOAP action, so calling the wrong one compiles but sends
            ' the other command.
            Dim results() As Object = Me.Invoke("CmdLowSpeedAlert", New Object() {csn, tidList, cmdSrc, stopTime, oprMode})
            ' Returns element 0 of the reply as a String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdLowSpeedAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal stopTime As Integer, ByVal oprMode As EnumSetModePara)
            ' Forwards Nothing as userState.
            Me.CmdLowSpeedAlertAsync(csn, tidList, cmdSrc, stopTime, oprMode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdLowSpeedAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal stopTime As Integer, ByVal oprMode As EnumSetModePara, ByVal userState As Object)
            ' Lazy setup of the CmdLowSpeedAlert callback field.
            If (Me.CmdLowSpeedAlertOperationCompleted Is Nothing) Then
                Me.CmdLowSpeedAlertOperationCompleted = AddressOf Me.OnCmdLowSpeedAlertOperationCompleted
            End If
            ' The operation name string must match the one in the blocking method's attribute, or
            ' the async call goes to a different operation.
            Me.InvokeAsync("CmdLowSpeedAlert", New Object() {csn, tidList, cmdSrc, stopTime, oprMode}, Me.CmdLowSpeedAlertOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CmdLowSpeedAlert.
        ''' </summary>
        Private Sub OnCmdLowSpeedAlertOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdLowSpeedAlertCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises CmdLowSpeedAlertCompleted with the forwarded results.
                RaiseEvent CmdLowSpeedAlertCompleted(Me, New CmdLowSpeedAlertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdStopLongTimeAlert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdStopLongTimeAlert(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal stopTime As Integer, ByVal oprMode As EnumSetModePara) As String
            ' Same arguments as CmdLowSpeedAlert, sent under the CmdStopLongTimeAlert operation
            ' name.
            Dim results() As Object = Me.Invoke("CmdStopLongTimeAlert", New Object() {csn, tidList, cmdSrc, stopTime, oprMode})
            ' Returns element 0 of the reply as a String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdStopLongTimeAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal stopTime As Integer, ByVal oprMode As EnumSetModePara)
            ' Forwards Nothing as userState.
            Me.CmdStopLongTimeAlertAsync(csn, tidList, cmdSrc, stopTime, oprMode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdStopLongTimeAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal stopTime As Integer, ByVal oprMode As EnumSetModePara, ByVal userState As Object)
            ' Lazy setup of the CmdStopLongTimeAlert callback field.
            If (Me.CmdStopLongTimeAlertOperationCompleted Is Nothing) Then
                Me.CmdStopLongTimeAlertOperationCompleted = AddressOf Me.OnCmdStopLongTimeAlertOperationCompleted
            End If
            ' Starts the call; control returns to the caller before any reply arrives.
            Me.InvokeAsync("CmdStopLongTimeAlert", New Object() {csn, tidList, cmdSrc, stopTime, oprMode}, Me.CmdStopLongTimeAlertOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CmdStopLongTimeAlert.
        ''' </summary>
        Private Sub OnCmdStopLongTimeAlertOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdStopLongTimeAlertCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises CmdStopLongTimeAlertCompleted with the forwarded results.
                RaiseEvent CmdStopLongTimeAlertCompleted(Me, New CmdStopLongTimeAlertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdSleep", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdSleep(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal oprMode As EnumSleepMode) As String
            ' oprMode here is EnumSleepMode, not the EnumSetModePara used by the alert commands,
            ' so values from one enum cannot be passed to the other without a conversion.
            Dim results() As Object = Me.Invoke("CmdSleep", New Object() {csn, tidList, cmdSrc, oprMode})
            ' Returns element 0 of the reply as a String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdSleepAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal oprMode As EnumSleepMode)
            ' Forwards Nothing as userState.
            Me.CmdSleepAsync(csn, tidList, cmdSrc, oprMode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdSleepAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal oprMode As EnumSleepMode, ByVal userState As Object)
            ' Lazy setup of the CmdSleep callback field.
            If (Me.CmdSleepOperationCompleted Is Nothing) Then
                Me.CmdSleepOperationCompleted = AddressOf Me.OnCmdSleepOperationCompleted
            End If
            ' Request array in the same order as the blocking CmdSleep.
            Me.InvokeAsync("CmdSleep", New Object() {csn, tidList, cmdSrc, oprMode}, Me.CmdSleepOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CmdSleep.
        ''' </summary>
        Private Sub OnCmdSleepOperationCompleted(ByVal arg As Object)
            If (Not (Me.CmdSleepCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises CmdSleepCompleted with the forwarded results.
                RaiseEvent CmdSleepCompleted(Me, New CmdSleepCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdDriveLongTimeAlert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdDriveLongTimeAlert(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal oprMode As EnumDriveLongTimeAlertOprMode, ByVal workTime As Integer, ByVal restTime As Integer) As String
            ' workTime and restTime are plain integers with no unit or check here; oprMode uses
            ' EnumDriveLongTimeAlertOprMode and is sent by its XML enum name.
            Dim results() As Object = Me.Invoke("CmdDriveLongTimeAlert", New Object() {csn, tidList, cmdSrc, oprMode, workTime, restTime})
            ' Returns element 0 of the reply as a String, or Nothing when the reply has no value.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdDriveLongTimeAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal oprMode As EnumDriveLongTimeAlertOprMode, ByVal workTime As Integer, ByVal restTime As Integer)
            ' Passes the six arguments with a Nothing userState to the overload that takes one;
            ' the completion then arrives through CmdDriveLongTimeAlertCompleted like every other
            ' operation here.
            Me.CmdDriveLongTimeAlertAsync(csn, tidList, cmdSrc, oprMode, workTime, restTime, Nothing)
        End Sub
        
    End Class
    
End Namespace
