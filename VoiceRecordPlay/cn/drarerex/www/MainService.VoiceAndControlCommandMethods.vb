' Client-side proxy methods that send voice, alert, device-control, listen, reset, photo, position
' and message-forwarding commands to a SOAP web service and return the service's reply as a
' string. Each command comes as a blocking function and a pair of Async overloads. The blocking
' function calls Invoke and casts the first result to String. The shorter Async overload passes a
' Nothing user state to the longer one. The longer one binds a per-command callback field on first
' use, calls InvokeAsync, and later lets a private completion method wrap the outcome in
' command-specific event args and raise the matching Completed event.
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
        Public Overloads Sub CmdVoiceModifyListenChannelAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal listenChannel As Integer, ByVal userState As Object)
            ' The callback delegate is created only on the first asynchronous listen-channel call.
            ' Later calls reuse the stored field, so every completion for this command runs
            ' through the same handler method.
            If (Me.CmdVoiceModifyListenChannelOperationCompleted Is Nothing) Then
                ' AddressOf builds the SendOrPostCallback that InvokeAsync expects, pointing at
                ' the private completion method below. Storing it means one delegate per proxy
                ' instance rather than one per call.
                Me.CmdVoiceModifyListenChannelOperationCompleted = AddressOf Me.OnCmdVoiceModifyListenChannelOperationCompleted
            End If
            ' The array is positional. It must list the values in the order of the web method's
            ' parameters, because the wrapped request elements are written in that order. The name
            ' must match a proxy method of this class whose SOAP attribute describes the message.
            ' userState is not sent; it comes back untouched in the completion args, so a caller
            ' can tell overlapping calls apart.
            Me.InvokeAsync("CmdVoiceModifyListenChannel", New Object() {csn, tidList, cmdSrc, listenChannel}, Me.CmdVoiceModifyListenChannelOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when InvokeAsync finishes. arg is typed Object because SendOrPostCallback takes
        ''' Object; the base class fills it with an InvokeCompletedEventArgs.
        ''' </summary>
        Private Sub OnCmdVoiceModifyListenChannelOperationCompleted(ByVal arg As Object)
            ' VB gives every event a hidden backing field named after the event plus Event. It is
            ' Nothing while no handler is attached, and then the outcome, including any error, is
            ' dropped without being surfaced.
            If (Not (Me.CmdVoiceModifyListenChannelCompletedEvent) Is Nothing) Then
                ' The direct CType relies on the base class passing InvokeCompletedEventArgs.
                ' Calling this method with any other object would throw InvalidCastException.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied into the listen-channel args
                ' type. Handlers therefore see the caller's state object and can check Error and
                ' Cancelled before using the reply.
                RaiseEvent CmdVoiceModifyListenChannelCompleted(Me, New CmdVoiceModifyListenChannelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdVoiceModifyLockStatus", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdVoiceModifyLockStatus(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal isLockIt As Boolean) As String
            ' Invoke blocks the calling thread until the response arrives. It throws on transport
            ' failures and on SOAP faults instead of returning an error string. The array holds
            ' the response values in declaration order.
            Dim results() As Object = Me.Invoke("CmdVoiceModifyLockStatus", New Object() {csn, tidList, cmdSrc, isLockIt})
            ' The operation has a single String return and no ByRef outputs, so element 0 is the
            ' whole reply. With Option Strict Off this CType is still an explicit conversion from
            ' Object.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdVoiceModifyLockStatusAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal isLockIt As Boolean)
            ' Forwards with userState Nothing. Completion args for calls made through this
            ' overload all carry Nothing in UserState, so such calls cannot be told apart by
            ' state.
            Me.CmdVoiceModifyLockStatusAsync(csn, tidList, cmdSrc, isLockIt, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdVoiceModifyLockStatusAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal isLockIt As Boolean, ByVal userState As Object)
            ' The lock-status callback field is filled once per proxy instance and shared by all
            ' later lock-status calls made on it.
            If (Me.CmdVoiceModifyLockStatusOperationCompleted Is Nothing) Then
                Me.CmdVoiceModifyLockStatusOperationCompleted = AddressOf Me.OnCmdVoiceModifyLockStatusOperationCompleted
            End If
            ' csn, tidList and cmdSrc lead the array, as in every command shown here. isLockIt
            ' follows and travels as a boolean element.
            Me.InvokeAsync("CmdVoiceModifyLockStatus", New Object() {csn, tidList, cmdSrc, isLockIt}, Me.CmdVoiceModifyLockStatusOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdVoiceModifyLockStatusOperationCompleted(ByVal arg As Object)
            ' Event construction is skipped entirely when nobody listens. A completed lock-status
            ' call with no handler leaves no trace, even if it failed.
            If (Not (Me.CmdVoiceModifyLockStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Example: CmdVoiceModifyLockStatusAsync(3, tids, src, True, "job1") ends here
                ' with UserState "job1", letting a handler match the reply to that request.
                RaiseEvent CmdVoiceModifyLockStatusCompleted(Me, New CmdVoiceModifyLockStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdVoiceMoidfySpkChannel", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdVoiceMoidfySpkChannel(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal spkChn As Integer) As String
            ' The operation name string must stay identical to this method's name and to the
            ' SOAPAction in the attribute, spelled as they are. Renaming one without the others
            ' breaks the lookup Invoke performs.
            Dim results() As Object = Me.Invoke("CmdVoiceMoidfySpkChannel", New Object() {csn, tidList, cmdSrc, spkChn})
            ' The speaker-channel reply is returned as the raw string the service sent, with no
            ' parsing here.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdVoiceMoidfySpkChannelAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal spkChn As Integer)
            ' Only fills in Nothing for userState; the five-argument overload does the work.
            Me.CmdVoiceMoidfySpkChannelAsync(csn, tidList, cmdSrc, spkChn, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdVoiceMoidfySpkChannelAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal spkChn As Integer, ByVal userState As Object)
            ' Same once-only binding, here for the speaker-channel completion callback.
            If (Me.CmdVoiceMoidfySpkChannelOperationCompleted Is Nothing) Then
                Me.CmdVoiceMoidfySpkChannelOperationCompleted = AddressOf Me.OnCmdVoiceMoidfySpkChannelOperationCompleted
            End If
            ' spkChn is an Integer channel number. It gets no range check here and is sent exactly
            ' as given.
            Me.InvokeAsync("CmdVoiceMoidfySpkChannel", New Object() {csn, tidList, cmdSrc, spkChn}, Me.CmdVoiceMoidfySpkChannelOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdVoiceMoidfySpkChannelOperationCompleted(ByVal arg As Object)
            ' A speaker-channel completion with no subscribed handler ends here without raising
            ' anything.
            If (Not (Me.CmdVoiceMoidfySpkChannelCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args let a handler read the speaker-channel reply without casting the
                ' raw results array itself.
                RaiseEvent CmdVoiceMoidfySpkChannelCompleted(Me, New CmdVoiceMoidfySpkChannelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdVoiceAdv", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdVoiceAdv(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal advType As Integer, ByVal advContent As String, ByVal advProperty As String) As String
            ' Six values are sent: the three common ones, then advType, advContent and
            ' advProperty. The two strings are serialized as given, with no length or format check
            ' on this side.
            Dim results() As Object = Me.Invoke("CmdVoiceAdv", New Object() {csn, tidList, cmdSrc, advType, advContent, advProperty})
            ' Element 0 is the service's reply to the advertisement command.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdVoiceAdvAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal advType As Integer, ByVal advContent As String, ByVal advProperty As String)
            ' The seven-argument overload does the work; this one only supplies Nothing for
            ' userState.
            Me.CmdVoiceAdvAsync(csn, tidList, cmdSrc, advType, advContent, advProperty, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdVoiceAdvAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal advType As Integer, ByVal advContent As String, ByVal advProperty As String, ByVal userState As Object)
            ' The advertisement completion callback is bound lazily, once per proxy instance.
            If (Me.CmdVoiceAdvOperationCompleted Is Nothing) Then
                Me.CmdVoiceAdvOperationCompleted = AddressOf Me.OnCmdVoiceAdvOperationCompleted
            End If
            ' The same six values are sent in the same order as the blocking version, so both
            ' paths produce identical requests.
            Me.InvokeAsync("CmdVoiceAdv", New Object() {csn, tidList, cmdSrc, advType, advContent, advProperty}, Me.CmdVoiceAdvOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdVoiceAdvOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the advertisement result is discarded here.
            If (Not (Me.CmdVoiceAdvCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The wrapped event args carry the caller's userState alongside the advertisement
                ' reply.
                RaiseEvent CmdVoiceAdvCompleted(Me, New CmdVoiceAdvCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdVoiceOpenClose", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdVoiceOpenClose(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal voiceOpenMode As Short) As String
            ' voiceOpenMode is a Short, so it serializes as a short integer element. Under Option
            ' Strict Off a caller can pass an Integer implicitly, but a value such as 40000
            ' exceeds 32767 and throws OverflowException before the call is sent.
            Dim results() As Object = Me.Invoke("CmdVoiceOpenClose", New Object() {csn, tidList, cmdSrc, voiceOpenMode})
            ' The single reply string for the open/close command sits at index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdVoiceOpenCloseAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal voiceOpenMode As Short)
            ' Supplies Nothing for userState and defers to the five-argument overload.
            Me.CmdVoiceOpenCloseAsync(csn, tidList, cmdSrc, voiceOpenMode, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdVoiceOpenCloseAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal voiceOpenMode As Short, ByVal userState As Object)
            ' The open/close callback field is set on the first asynchronous call and reused
            ' afterwards.
            If (Me.CmdVoiceOpenCloseOperationCompleted Is Nothing) Then
                Me.CmdVoiceOpenCloseOperationCompleted = AddressOf Me.OnCmdVoiceOpenCloseOperationCompleted
            End If
            ' The four values match the blocking call's array, keeping both paths identical on the
            ' wire.
            Me.InvokeAsync("CmdVoiceOpenClose", New Object() {csn, tidList, cmdSrc, voiceOpenMode}, Me.CmdVoiceOpenCloseOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdVoiceOpenCloseOperationCompleted(ByVal arg As Object)
            ' Handler presence is checked before the args object is built, so nothing is allocated
            ' when no one listens.
            If (Not (Me.CmdVoiceOpenCloseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args expose the open/close reply together with Error, Cancelled and
                ' the caller's state.
                RaiseEvent CmdVoiceOpenCloseCompleted(Me, New CmdVoiceOpenCloseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdCancelAlert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdCancelAlert(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc) As String
            ' Cancelling an alert needs only the three common values, giving a three-element
            ' array; the reply is still read from element 0.
            Dim results() As Object = Me.Invoke("CmdCancelAlert", New Object() {csn, tidList, cmdSrc})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdCancelAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc)
            ' The four-argument overload performs the call; this one passes Nothing as state.
            Me.CmdCancelAlertAsync(csn, tidList, cmdSrc, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdCancelAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal userState As Object)
            ' The cancel-alert completion callback is bound once per proxy instance.
            If (Me.CmdCancelAlertOperationCompleted Is Nothing) Then
                Me.CmdCancelAlertOperationCompleted = AddressOf Me.OnCmdCancelAlertOperationCompleted
            End If
            ' No command-specific parameters follow the common three, so the request body carries
            ' just csn, tidList and cmdSrc.
            Me.InvokeAsync("CmdCancelAlert", New Object() {csn, tidList, cmdSrc}, Me.CmdCancelAlertOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdCancelAlertOperationCompleted(ByVal arg As Object)
            ' A cancel-alert completion with no subscriber is silently dropped.
            If (Not (Me.CmdCancelAlertCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdCancelAlertCompleted(Me, New CmdCancelAlertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdSetShakeAlert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdSetShakeAlert(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal xAlert As Double, ByVal yAlert As Double, ByVal zAlert As Double, ByVal xWarning As Double, ByVal yWarning As Double, ByVal zWarning As Double) As String
            ' Nine values are sent: the x, y and z alert thresholds, then the x, y and z warning
            ' thresholds. Swapping two Double arguments still compiles but sends the wrong axis or
            ' level, because nothing is matched by name.
            Dim results() As Object = Me.Invoke("CmdSetShakeAlert", New Object() {csn, tidList, cmdSrc, xAlert, yAlert, zAlert, xWarning, yWarning, zWarning})
            ' Element 0 holds the shake-alert reply string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdSetShakeAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal xAlert As Double, ByVal yAlert As Double, ByVal zAlert As Double, ByVal xWarning As Double, ByVal yWarning As Double, ByVal zWarning As Double)
            ' The ten-argument overload does the work with userState Nothing.
            Me.CmdSetShakeAlertAsync(csn, tidList, cmdSrc, xAlert, yAlert, zAlert, xWarning, yWarning, zWarning, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdSetShakeAlertAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal xAlert As Double, ByVal yAlert As Double, ByVal zAlert As Double, ByVal xWarning As Double, ByVal yWarning As Double, ByVal zWarning As Double, ByVal userState As Object)
            ' The shake-alert callback is created on first use and kept for later calls.
            If (Me.CmdSetShakeAlertOperationCompleted Is Nothing) Then
                Me.CmdSetShakeAlertOperationCompleted = AddressOf Me.OnCmdSetShakeAlertOperationCompleted
            End If
            ' The asynchronous array must keep the same alert-then-warning order as the blocking
            ' call, or the two paths would send different thresholds for the same arguments.
            Me.InvokeAsync("CmdSetShakeAlert", New Object() {csn, tidList, cmdSrc, xAlert, yAlert, zAlert, xWarning, yWarning, zWarning}, Me.CmdSetShakeAlertOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdSetShakeAlertOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the shake-alert outcome is not reported anywhere.
            If (Not (Me.CmdSetShakeAlertCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive the shake-alert reply plus the userState passed to the
                ' ten-argument overload.
                RaiseEvent CmdSetShakeAlertCompleted(Me, New CmdSetShakeAlertCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdCtrlEquipmentForZFX", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdCtrlEquipmentForZFX(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal openOrClose As Boolean, ByVal workTime As Integer, ByVal tempUpper As Integer, ByVal tempLower As Integer) As String
            ' openOrClose, workTime, tempUpper and tempLower follow the common prefix. Nothing
            ' here checks that tempLower is below tempUpper, so upper 10 and lower 30 are sent as
            ' given.
            Dim results() As Object = Me.Invoke("CmdCtrlEquipmentForZFX", New Object() {csn, tidList, cmdSrc, openOrClose, workTime, tempUpper, tempLower})
            ' The equipment-control reply string is element 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdCtrlEquipmentForZFXAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal openOrClose As Boolean, ByVal workTime As Integer, ByVal tempUpper As Integer, ByVal tempLower As Integer)
            ' Passes Nothing as state to the eight-argument overload.
            Me.CmdCtrlEquipmentForZFXAsync(csn, tidList, cmdSrc, openOrClose, workTime, tempUpper, tempLower, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdCtrlEquipmentForZFXAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal openOrClose As Boolean, ByVal workTime As Integer, ByVal tempUpper As Integer, ByVal tempLower As Integer, ByVal userState As Object)
            ' The equipment-control completion callback is bound once per proxy instance.
            If (Me.CmdCtrlEquipmentForZFXOperationCompleted Is Nothing) Then
                Me.CmdCtrlEquipmentForZFXOperationCompleted = AddressOf Me.OnCmdCtrlEquipmentForZFXOperationCompleted
            End If
            ' The seven values repeat the blocking call's order exactly.
            Me.InvokeAsync("CmdCtrlEquipmentForZFX", New Object() {csn, tidList, cmdSrc, openOrClose, workTime, tempUpper, tempLower}, Me.CmdCtrlEquipmentForZFXOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdCtrlEquipmentForZFXOperationCompleted(ByVal arg As Object)
            ' An equipment-control completion without a handler raises nothing.
            If (Not (Me.CmdCtrlEquipmentForZFXCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args carry the equipment-control reply and the caller's state.
                RaiseEvent CmdCtrlEquipmentForZFXCompleted(Me, New CmdCtrlEquipmentForZFXCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdListen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdListen(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal phoneNo As String, ByVal subCmd As EnumListenType) As String
            ' subCmd is an enum, and literal XML serialization writes enums by member name. An
            ' integer cast to EnumListenType that matches no member makes serialization fail
            ' before anything is sent. phoneNo is passed through unchanged.
            Dim results() As Object = Me.Invoke("CmdListen", New Object() {csn, tidList, cmdSrc, phoneNo, subCmd})
            ' Element 0 is the listen command's reply.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdListenAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal phoneNo As String, ByVal subCmd As EnumListenType)
            ' Defers with userState Nothing to the six-argument overload.
            Me.CmdListenAsync(csn, tidList, cmdSrc, phoneNo, subCmd, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdListenAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal phoneNo As String, ByVal subCmd As EnumListenType, ByVal userState As Object)
            ' The listen callback field is filled once and reused for all later listen calls on
            ' this instance.
            If (Me.CmdListenOperationCompleted Is Nothing) Then
                Me.CmdListenOperationCompleted = AddressOf Me.OnCmdListenOperationCompleted
            End If
            ' Both enum and string values travel in the same positional order as the blocking
            ' call.
            Me.InvokeAsync("CmdListen", New Object() {csn, tidList, cmdSrc, phoneNo, subCmd}, Me.CmdListenOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdListenOperationCompleted(ByVal arg As Object)
            ' With no handler the listen outcome is dropped here.
            If (Not (Me.CmdListenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args carry the listen reply and the caller's userState.
                RaiseEvent CmdListenCompleted(Me, New CmdListenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdReset", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdReset(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc) As String
            ' Reset sends only the three common values.
            Dim results() As Object = Me.Invoke("CmdReset", New Object() {csn, tidList, cmdSrc})
            ' The reset reply string sits at index 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdResetAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc)
            ' Passes Nothing as state to the four-argument overload.
            Me.CmdResetAsync(csn, tidList, cmdSrc, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdResetAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal userState As Object)
            ' The reset callback is bound on the first asynchronous reset and reused after that.
            If (Me.CmdResetOperationCompleted Is Nothing) Then
                Me.CmdResetOperationCompleted = AddressOf Me.OnCmdResetOperationCompleted
            End If
            ' The three-element array matches the blocking reset request.
            Me.InvokeAsync("CmdReset", New Object() {csn, tidList, cmdSrc}, Me.CmdResetOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdResetOperationCompleted(ByVal arg As Object)
            ' A reset completion with no subscriber is not reported.
            If (Not (Me.CmdResetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args expose the reset reply together with Error and Cancelled.
                RaiseEvent CmdResetCompleted(Me, New CmdResetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdTakePhoto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdTakePhoto(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal photoType As EnumMultiMediaEnCodeType2, ByVal photoResolution As EnumPhotoResolution, ByVal camera As Integer) As String
            ' photoType and photoResolution are enums serialized by member name, and camera is a
            ' plain Integer. All six values are positional.
            Dim results() As Object = Me.Invoke("CmdTakePhoto", New Object() {csn, tidList, cmdSrc, photoType, photoResolution, camera})
            ' Element 0 is the photo command's reply string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdTakePhotoAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal photoType As EnumMultiMediaEnCodeType2, ByVal photoResolution As EnumPhotoResolution, ByVal camera As Integer)
            ' The seven-argument overload does the work with userState Nothing.
            Me.CmdTakePhotoAsync(csn, tidList, cmdSrc, photoType, photoResolution, camera, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdTakePhotoAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal photoType As EnumMultiMediaEnCodeType2, ByVal photoResolution As EnumPhotoResolution, ByVal camera As Integer, ByVal userState As Object)
            ' The photo completion callback is created once per proxy instance.
            If (Me.CmdTakePhotoOperationCompleted Is Nothing) Then
                Me.CmdTakePhotoOperationCompleted = AddressOf Me.OnCmdTakePhotoOperationCompleted
            End If
            ' The array repeats the blocking call's order so both paths send the same request.
            Me.InvokeAsync("CmdTakePhoto", New Object() {csn, tidList, cmdSrc, photoType, photoResolution, camera}, Me.CmdTakePhotoOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdTakePhotoOperationCompleted(ByVal arg As Object)
            ' Without a handler the photo outcome is discarded.
            If (Not (Me.CmdTakePhotoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args carry the photo reply and the caller's state object.
                RaiseEvent CmdTakePhotoCompleted(Me, New CmdTakePhotoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdPosition", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdPosition(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc) As String
            ' The position request carries only csn, tidList and cmdSrc.
            Dim results() As Object = Me.Invoke("CmdPosition", New Object() {csn, tidList, cmdSrc})
            ' The position reply is returned as the raw string from element 0, with no parsing
            ' here.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdPositionAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc)
            ' Passes Nothing as state to the four-argument overload.
            Me.CmdPositionAsync(csn, tidList, cmdSrc, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CmdPositionAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal userState As Object)
            ' The position callback field is bound on first use and shared by later calls.
            If (Me.CmdPositionOperationCompleted Is Nothing) Then
                Me.CmdPositionOperationCompleted = AddressOf Me.OnCmdPositionOperationCompleted
            End If
            ' The three-element array matches the blocking position request.
            Me.InvokeAsync("CmdPosition", New Object() {csn, tidList, cmdSrc}, Me.CmdPositionOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdPositionOperationCompleted(ByVal arg As Object)
            ' A position completion with no subscriber raises nothing.
            If (Not (Me.CmdPositionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args let a handler read the position reply and match it to its
                ' userState.
                RaiseEvent CmdPositionCompleted(Me, New CmdPositionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdTransMsg", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdTransMsg(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal isTrans As Boolean) As String
            ' isTrans follows the common prefix as a boolean element.
            Dim results() As Object = Me.Invoke("CmdTransMsg", New Object() {csn, tidList, cmdSrc, isTrans})
            ' The message-forwarding reply is element 0.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CmdTransMsgAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal isTrans As Boolean)
            ' Supplies Nothing for userState and defers to the overload that takes a state object.
            Me.CmdTransMsgAsync(csn, tidList, cmdSrc, isTrans, Nothing)
        End Sub
        
    End Class
    
End Namespace
