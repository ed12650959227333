' Exposes the operations of a SOAP web service as client methods, mostly in three forms: a
' blocking call, an asynchronous start call, and a private completion handler that raises an
' event. A blocking call packs its arguments into an object array in parameter order and passes
' it, with the operation name, to the inherited Invoke. It then casts the first returned element
' to String. An asynchronous call stores one callback delegate per operation in a field, created
' on first use, and hands it with the same arguments to InvokeAsync. That callback copies the
' framework's completion data into an operation-specific event-args object, so the caller's user
' state travels unchanged from the start call to the raised event.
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
        ''' The attribute binds the method to its SOAP action in document/literal wrapped style. The
        ''' request body is one element named after the operation, with one child element per
        ''' parameter, each named after that parameter. Renaming a parameter or changing the
        ''' operation string therefore changes what goes over the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetWorkStateReport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWorkStateReport(ByVal csn As Integer, ByVal tidListStr As String, ByVal startDateNum As ULong, ByVal endDateNum As ULong, ByVal isTidLogin As Boolean) As String
            ' Invoke blocks until the response arrives and throws on a SOAP fault or a transport
            ' failure. The array must list the arguments in parameter order, here {csn,
            ' tidListStr, startDateNum, endDateNum, isTidLogin}. Both ULong values are serialized
            ' as unsigned 64-bit numbers.
            Dim results() As Object = Me.Invoke("GetWorkStateReport", New Object() {csn, tidListStr, startDateNum, endDateNum, isTidLogin})
            ' Element 0 of the returned array is the operation's return value. A Nothing element
            ' converts to Nothing rather than throwing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as user state, so handlers of the completion event receive no caller
        ''' state and cannot tell concurrent calls of this operation apart.
        ''' </summary>
        Public Overloads Sub GetWorkStateReportAsync(ByVal csn As Integer, ByVal tidListStr As String, ByVal startDateNum As ULong, ByVal endDateNum As ULong, ByVal isTidLogin As Boolean)
            Me.GetWorkStateReportAsync(csn, tidListStr, startDateNum, endDateNum, isTidLogin, Nothing)
        End Sub
        
        Public Overloads Sub GetWorkStateReportAsync(ByVal csn As Integer, ByVal tidListStr As String, ByVal startDateNum As ULong, ByVal endDateNum As ULong, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' The delegate is built only the first time. Every later asynchronous call of this
            ' operation reuses the same instance from the field instead of allocating a new one.
            If (Me.GetWorkStateReportOperationCompleted Is Nothing) Then
                Me.GetWorkStateReportOperationCompleted = AddressOf Me.OnGetWorkStateReportOperationCompleted
            End If
            ' InvokeAsync returns at once and later calls the stored delegate with an
            ' InvokeCompletedEventArgs. A non-Nothing userState that equals the state of a call
            ' still pending makes the framework reject the new call with an ArgumentException, so
            ' each concurrent call needs its own state object.
            Me.InvokeAsync("GetWorkStateReport", New Object() {csn, tidListStr, startDateNum, endDateNum, isTidLogin}, Me.GetWorkStateReportOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The framework passes its completion data typed as Object. It is cast back before
        ''' Results, Error, Cancelled and UserState are copied into the operation-specific event
        ''' args.
        ''' </summary>
        Private Sub OnGetWorkStateReportOperationCompleted(ByVal arg As Object)
            ' GetWorkStateReportCompletedEvent is the backing field VB generates for the event.
            ' Testing it first skips the cast and the allocation when no handler is attached.
            If (Not (Me.GetWorkStateReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Failures do not throw at this point: a fault or transport error reaches handlers
                ' through the Error value, and the userState given to the start call returns
                ' unchanged as UserState.
                RaiseEvent GetWorkStateReportCompleted(Me, New GetWorkStateReportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same document/literal wrapped binding as the other operations, with only two child
        ''' elements in the request, csn and isTidLogin.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetOfflineVehicleReportByCentersn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOfflineVehicleReportByCentersn(ByVal csn As Integer, ByVal isTidLogin As Boolean) As String
            ' Two arguments in order, e.g. csn 5 and isTidLogin True give {5, True}. Swapping them
            ' would still compile under Option Strict Off, but the serializer would then meet a
            ' Boolean where an Integer is expected.
            Dim results() As Object = Me.Invoke("GetOfflineVehicleReportByCentersn", New Object() {csn, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards to the three-argument overload with Nothing as the state, so only the
        ''' operation's own completion event reports the outcome.
        ''' </summary>
        Public Overloads Sub GetOfflineVehicleReportByCentersnAsync(ByVal csn As Integer, ByVal isTidLogin As Boolean)
            Me.GetOfflineVehicleReportByCentersnAsync(csn, isTidLogin, Nothing)
        End Sub
        
        Public Overloads Sub GetOfflineVehicleReportByCentersnAsync(ByVal csn As Integer, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' First use creates the callback, and later calls share it. Replacing the field with
            ' another delegate would redirect every following completion of this operation.
            If (Me.GetOfflineVehicleReportByCentersnOperationCompleted Is Nothing) Then
                Me.GetOfflineVehicleReportByCentersnOperationCompleted = AddressOf Me.OnGetOfflineVehicleReportByCentersnOperationCompleted
            End If
            ' The argument array mirrors the synchronous call exactly, so both forms send the same
            ' request body and differ only in how the result is delivered.
            Me.InvokeAsync("GetOfflineVehicleReportByCentersn", New Object() {csn, isTidLogin}, Me.GetOfflineVehicleReportByCentersnOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetOfflineVehicleReportByCentersnOperationCompleted(ByVal arg As Object)
            ' Skips all work when nothing is subscribed to
            ' GetOfflineVehicleReportByCentersnCompleted; a call started with no handler attached
            ' completes silently.
            If (Not (Me.GetOfflineVehicleReportByCentersnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetOfflineVehicleReportByCentersnCompleted(Me, New GetOfflineVehicleReportByCentersnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes only csn; the request wrapper holds one child element and the response is read as
        ''' a single string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ConvertIp2Coor", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ConvertIp2Coor(ByVal csn As Integer) As String
            ' One-element array {csn}; with csn 12 the request carries a single element holding
            ' 12, and element 0 of the reply is returned as the string.
            Dim results() As Object = Me.Invoke("ConvertIp2Coor", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ConvertIp2CoorAsync(ByVal csn As Integer)
            ' Delegates to the state-taking overload with Nothing, so the event's UserState is
            ' Nothing for calls started here.
            Me.ConvertIp2CoorAsync(csn, Nothing)
        End Sub
        
        Public Overloads Sub ConvertIp2CoorAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.ConvertIp2CoorOperationCompleted Is Nothing) Then
                Me.ConvertIp2CoorOperationCompleted = AddressOf Me.OnConvertIp2CoorOperationCompleted
            End If
            ' Completion runs through OnConvertIp2CoorOperationCompleted, and the event is raised
            ' on the context the framework captured when InvokeAsync was called.
            Me.InvokeAsync("ConvertIp2Coor", New Object() {csn}, Me.ConvertIp2CoorOperationCompleted, userState)
        End Sub
        
        Private Sub OnConvertIp2CoorOperationCompleted(ByVal arg As Object)
            ' Only the event's own backing field is tested; completion of other operations never
            ' reaches this handler, because each operation has its own delegate field.
            If (Not (Me.ConvertIp2CoorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConvertIp2CoorCompleted(Me, New ConvertIp2CoorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The two enum parameters are serialized by the XML serializer as enum member names, so
        ''' both sides must agree on the member names, not only the numeric values.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdQuery", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdQuery(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal subCmd As EnumQueryCommand) As String
            ' Argument order is csn, tidList, cmdSrc, subCmd. The enums are boxed into the Object
            ' array and serialized by their declared types.
            Dim results() As Object = Me.Invoke("CmdQuery", New Object() {csn, tidList, cmdSrc, subCmd})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CmdQueryAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal subCmd As EnumQueryCommand)
            ' Passes Nothing as the fifth argument, the user state, while every command argument
            ' is forwarded unchanged.
            Me.CmdQueryAsync(csn, tidList, cmdSrc, subCmd, Nothing)
        End Sub
        
        Public Overloads Sub CmdQueryAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal subCmd As EnumQueryCommand, ByVal userState As Object)
            If (Me.CmdQueryOperationCompleted Is Nothing) Then
                Me.CmdQueryOperationCompleted = AddressOf Me.OnCmdQueryOperationCompleted
            End If
            ' The request contents match CmdQuery's synchronous form; only the completion path
            ' differs, through CmdQueryOperationCompleted.
            Me.InvokeAsync("CmdQuery", New Object() {csn, tidList, cmdSrc, subCmd}, Me.CmdQueryOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdQueryOperationCompleted(ByVal arg As Object)
            ' With no subscriber the completion data is dropped, so any fault from this call stays
            ' unseen; callers who need the outcome must attach a handler before starting the call.
            If (Not (Me.CmdQueryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdQueryCompleted(Me, New CmdQueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CmdCut shares CmdQuery's shape, but its last parameter is a different enum,
        ''' EnumCmdCutMode, which is serialized by its own member names.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdCut", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdCut(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal subCmd As EnumCmdCutMode) As String
            ' The array holds {csn, tidList, cmdSrc, subCmd} with subCmd typed as EnumCmdCutMode.
            ' Passing a value of another enum here would not serialize as a cut-mode name.
            Dim results() As Object = Me.Invoke("CmdCut", New Object() {csn, tidList, cmdSrc, subCmd})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CmdCutAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal subCmd As EnumCmdCutMode)
            ' Thin forwarder that fills the user state with Nothing.
            Me.CmdCutAsync(csn, tidList, cmdSrc, subCmd, Nothing)
        End Sub
        
        Public Overloads Sub CmdCutAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal subCmd As EnumCmdCutMode, ByVal userState As Object)
            If (Me.CmdCutOperationCompleted Is Nothing) Then
                Me.CmdCutOperationCompleted = AddressOf Me.OnCmdCutOperationCompleted
            End If
            ' Each CmdCut start call reuses CmdCutOperationCompleted, so several pending CmdCut
            ' calls all complete through the same handler and are told apart only by UserState.
            Me.InvokeAsync("CmdCut", New Object() {csn, tidList, cmdSrc, subCmd}, Me.CmdCutOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdCutOperationCompleted(ByVal arg As Object)
            ' The handler is private and reached only through the stored delegate; callers observe
            ' completion through CmdCutCompleted alone.
            If (Not (Me.CmdCutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdCutCompleted(Me, New CmdCutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' speed and continueTime are sent as plain integers; this method applies no range check,
        ''' so any limits are the service's to enforce.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdOverSpeed", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdOverSpeed(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal speed As Integer, ByVal continueTime As Integer) As String
            ' Worked order: csn 1, tidList as given, cmdSrc, speed 80 and continueTime 10 produce
            ' {1, tidList, cmdSrc, 80, 10}. Exchanging the last two would send 10 as speed and 80
            ' as continueTime without any error.
            Dim results() As Object = Me.Invoke("CmdOverSpeed", New Object() {csn, tidList, cmdSrc, speed, continueTime})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CmdOverSpeedAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal speed As Integer, ByVal continueTime As Integer)
            ' Adds Nothing as the sixth argument, the user state.
            Me.CmdOverSpeedAsync(csn, tidList, cmdSrc, speed, continueTime, Nothing)
        End Sub
        
        Public Overloads Sub CmdOverSpeedAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal speed As Integer, ByVal continueTime As Integer, ByVal userState As Object)
            If (Me.CmdOverSpeedOperationCompleted Is Nothing) Then
                Me.CmdOverSpeedOperationCompleted = AddressOf Me.OnCmdOverSpeedOperationCompleted
            End If
            ' Same five arguments as the blocking form, in the same order, followed by the
            ' callback and the caller's state.
            Me.InvokeAsync("CmdOverSpeed", New Object() {csn, tidList, cmdSrc, speed, continueTime}, Me.CmdOverSpeedOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdOverSpeedOperationCompleted(ByVal arg As Object)
            ' A handler attached after the response has arrived misses this completion, because
            ' the test runs only once, when the callback fires.
            If (Not (Me.CmdOverSpeedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdOverSpeedCompleted(Me, New CmdOverSpeedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Nine parameters become nine child elements of the request wrapper, each named after its
        ''' parameter. The five interval values and batchNum are all Integer and easy to misplace.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdTimeInterval", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdTimeInterval(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal powerOnInterval As Integer, ByVal powerOffInterval As Integer, ByVal heartInterval As Integer, ByVal driverNotLoginInterval As Integer, ByVal emergencyInterval As Integer, ByVal batchNum As Integer) As String
            ' Positions matter: batchNum is index 8, the last element, and powerOnInterval is
            ' index 3. Passing powerOffInterval in the powerOn position compiles but sends the
            ' wrong value under the wrong element name.
            Dim results() As Object = Me.Invoke("CmdTimeInterval", New Object() {csn, tidList, cmdSrc, powerOnInterval, powerOffInterval, heartInterval, driverNotLoginInterval, emergencyInterval, batchNum})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CmdTimeIntervalAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal powerOnInterval As Integer, ByVal powerOffInterval As Integer, ByVal heartInterval As Integer, ByVal driverNotLoginInterval As Integer, ByVal emergencyInterval As Integer, ByVal batchNum As Integer)
            ' Forwards all nine values and appends Nothing as the tenth argument, the user state.
            Me.CmdTimeIntervalAsync(csn, tidList, cmdSrc, powerOnInterval, powerOffInterval, heartInterval, driverNotLoginInterval, emergencyInterval, batchNum, Nothing)
        End Sub
        
        Public Overloads Sub CmdTimeIntervalAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal powerOnInterval As Integer, ByVal powerOffInterval As Integer, ByVal heartInterval As Integer, ByVal driverNotLoginInterval As Integer, ByVal emergencyInterval As Integer, ByVal batchNum As Integer, ByVal userState As Object)
            If (Me.CmdTimeIntervalOperationCompleted Is Nothing) Then
                Me.CmdTimeIntervalOperationCompleted = AddressOf Me.OnCmdTimeIntervalOperationCompleted
            End If
            ' The array must stay in step with CmdTimeInterval's array, or the two forms would
            ' send different requests for the same arguments.
            Me.InvokeAsync("CmdTimeInterval", New Object() {csn, tidList, cmdSrc, powerOnInterval, powerOffInterval, heartInterval, driverNotLoginInterval, emergencyInterval, batchNum}, Me.CmdTimeIntervalOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdTimeIntervalOperationCompleted(ByVal arg As Object)
            ' The same per-operation pattern as the others: test the generated event field, cast,
            ' then raise CmdTimeIntervalCompleted.
            If (Not (Me.CmdTimeIntervalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdTimeIntervalCompleted(Me, New CmdTimeIntervalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' msg is sent as an XML string element; the serializer escapes XML special characters, so
        ''' message text needs no manual escaping here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdSendMsg", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdSendMsg(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal msg As String, ByVal isPhoneNum As Boolean) As String
            ' Order is {csn, tidList, cmdSrc, msg, isPhoneNum}. A Nothing msg is handed to the
            ' serializer like any other argument.
            Dim results() As Object = Me.Invoke("CmdSendMsg", New Object() {csn, tidList, cmdSrc, msg, isPhoneNum})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CmdSendMsgAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal msg As String, ByVal isPhoneNum As Boolean)
            ' Supplies Nothing as the user state and forwards the rest.
            Me.CmdSendMsgAsync(csn, tidList, cmdSrc, msg, isPhoneNum, Nothing)
        End Sub
        
        Public Overloads Sub CmdSendMsgAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal msg As String, ByVal isPhoneNum As Boolean, ByVal userState As Object)
            If (Me.CmdSendMsgOperationCompleted Is Nothing) Then
                Me.CmdSendMsgOperationCompleted = AddressOf Me.OnCmdSendMsgOperationCompleted
            End If
            ' The message text is captured in the array when the call starts, so changing the
            ' source variable afterwards does not affect the request.
            Me.InvokeAsync("CmdSendMsg", New Object() {csn, tidList, cmdSrc, msg, isPhoneNum}, Me.CmdSendMsgOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdSendMsgOperationCompleted(ByVal arg As Object)
            ' The raised event carries the string result in Results, or the failure in Error.
            If (Not (Me.CmdSendMsgCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdSendMsgCompleted(Me, New CmdSendMsgCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' newID is sent as a string, so any leading zeros or formatting in it reach the service
        ''' unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdModifyId", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdModifyId(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal newID As String) As String
            ' Four arguments in order: csn, tidList, cmdSrc, newID.
            Dim results() As Object = Me.Invoke("CmdModifyId", New Object() {csn, tidList, cmdSrc, newID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CmdModifyIdAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal newID As String)
            ' Forwards with Nothing as the state.
            Me.CmdModifyIdAsync(csn, tidList, cmdSrc, newID, Nothing)
        End Sub
        
        Public Overloads Sub CmdModifyIdAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal newID As String, ByVal userState As Object)
            If (Me.CmdModifyIdOperationCompleted Is Nothing) Then
                Me.CmdModifyIdOperationCompleted = AddressOf Me.OnCmdModifyIdOperationCompleted
            End If
            ' Reuses CmdModifyIdOperationCompleted for every start call of this operation.
            Me.InvokeAsync("CmdModifyId", New Object() {csn, tidList, cmdSrc, newID}, Me.CmdModifyIdOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdModifyIdOperationCompleted(ByVal arg As Object)
            ' Raising CmdModifyIdCompleted is skipped when no handler is attached.
            If (Not (Me.CmdModifyIdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdModifyIdCompleted(Me, New CmdModifyIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The address goes as a string and the port as a separate Integer; this method does not
        ''' combine or validate them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdModifyIp", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdModifyIp(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal newIp As String, ByVal newPort As Integer) As String
            ' Worked order: newIp and newPort 8080 fill indexes 3 and 4, giving {csn, tidList,
            ' cmdSrc, newIp, 8080}.
            Dim results() As Object = Me.Invoke("CmdModifyIp", New Object() {csn, tidList, cmdSrc, newIp, newPort})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CmdModifyIpAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal newIp As String, ByVal newPort As Integer)
            ' Forwards the address, the port and Nothing as the state.
            Me.CmdModifyIpAsync(csn, tidList, cmdSrc, newIp, newPort, Nothing)
        End Sub
        
        Public Overloads Sub CmdModifyIpAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal newIp As String, ByVal newPort As Integer, ByVal userState As Object)
            If (Me.CmdModifyIpOperationCompleted Is Nothing) Then
                Me.CmdModifyIpOperationCompleted = AddressOf Me.OnCmdModifyIpOperationCompleted
            End If
            ' Completion reaches OnCmdModifyIpOperationCompleted, which raises
            ' CmdModifyIpCompleted.
            Me.InvokeAsync("CmdModifyIp", New Object() {csn, tidList, cmdSrc, newIp, newPort}, Me.CmdModifyIpOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdModifyIpOperationCompleted(ByVal arg As Object)
            ' The cast succeeds only because InvokeAsync always hands the callback an
            ' InvokeCompletedEventArgs.
            If (Not (Me.CmdModifyIpCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdModifyIpCompleted(Me, New CmdModifyIpCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes only the three common arguments, csn, tidList and cmdSrc; there is no
        ''' command-specific value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdVoiceQueryPara", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdVoiceQueryPara(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc) As String
            ' Three-element array {csn, tidList, cmdSrc}; the reply string is element 0.
            Dim results() As Object = Me.Invoke("CmdVoiceQueryPara", New Object() {csn, tidList, cmdSrc})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CmdVoiceQueryParaAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc)
            ' Passes Nothing as the state.
            Me.CmdVoiceQueryParaAsync(csn, tidList, cmdSrc, Nothing)
        End Sub
        
        Public Overloads Sub CmdVoiceQueryParaAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal userState As Object)
            If (Me.CmdVoiceQueryParaOperationCompleted Is Nothing) Then
                Me.CmdVoiceQueryParaOperationCompleted = AddressOf Me.OnCmdVoiceQueryParaOperationCompleted
            End If
            ' Same three arguments as the blocking form, then the callback and the state.
            Me.InvokeAsync("CmdVoiceQueryPara", New Object() {csn, tidList, cmdSrc}, Me.CmdVoiceQueryParaOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdVoiceQueryParaOperationCompleted(ByVal arg As Object)
            ' A completion with no subscriber is discarded, including any error it carries.
            If (Not (Me.CmdVoiceQueryParaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdVoiceQueryParaCompleted(Me, New CmdVoiceQueryParaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' ip and port are separate parameters, just as in CmdModifyIp, but they go to the
        ''' CmdVoiceModifyServer operation, and each appears under its own element name: ip and
        ''' port, not newIp and newPort.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdVoiceModifyServer", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdVoiceModifyServer(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal ip As String, ByVal port As Integer) As String
            ' Order is {csn, tidList, cmdSrc, ip, port}. The element names follow these parameter
            ' names, which differ from CmdModifyIp's.
            Dim results() As Object = Me.Invoke("CmdVoiceModifyServer", New Object() {csn, tidList, cmdSrc, ip, port})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CmdVoiceModifyServerAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal ip As String, ByVal port As Integer)
            ' Forwards with Nothing as the user state.
            Me.CmdVoiceModifyServerAsync(csn, tidList, cmdSrc, ip, port, Nothing)
        End Sub
        
        Public Overloads Sub CmdVoiceModifyServerAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal ip As String, ByVal port As Integer, ByVal userState As Object)
            If (Me.CmdVoiceModifyServerOperationCompleted Is Nothing) Then
                Me.CmdVoiceModifyServerOperationCompleted = AddressOf Me.OnCmdVoiceModifyServerOperationCompleted
            End If
            ' Starts the call and returns at once; the outcome arrives only through
            ' CmdVoiceModifyServerCompleted.
            Me.InvokeAsync("CmdVoiceModifyServer", New Object() {csn, tidList, cmdSrc, ip, port}, Me.CmdVoiceModifyServerOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdVoiceModifyServerOperationCompleted(ByVal arg As Object)
            ' Raises the event only when the generated backing field shows at least one
            ' subscriber.
            If (Not (Me.CmdVoiceModifyServerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdVoiceModifyServerCompleted(Me, New CmdVoiceModifyServerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' listenChannel is an Integer sent without a range check, under the element name
        ''' listenChannel.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdVoiceModifyListenChannel", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdVoiceModifyListenChannel(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal listenChannel As Integer) As String
            ' Four-element array {csn, tidList, cmdSrc, listenChannel}; with listenChannel 2 the
            ' fourth element is 2.
            Dim results() As Object = Me.Invoke("CmdVoiceModifyListenChannel", New Object() {csn, tidList, cmdSrc, listenChannel})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards the four arguments and adds Nothing as the user state, so the completion
        ''' event's UserState is Nothing for calls started through this overload.
        ''' </summary>
        Public Overloads Sub CmdVoiceModifyListenChannelAsync(ByVal csn As Integer, ByVal tidList As String, ByVal cmdSrc As EnumCommandSrc, ByVal listenChannel As Integer)
            Me.CmdVoiceModifyListenChannelAsync(csn, tidList, cmdSrc, listenChannel, Nothing)
        End Sub
        
    End Class
    
End Namespace
