' Client-side SOAP proxy calls to a remote web service that look up vehicles by center and vehicle
' number or terminal id, request several kinds of report over a time range, fetch the latest
' position data, and list sub users. Each remote operation is a blocking method that calls Invoke
' and casts the first element of the reply array. Most operations also have two Async overloads
' that call InvokeAsync with a per-operation callback delegate, which is created on first use and
' then kept. A private completion handler wraps the base class's InvokeCompletedEventArgs in an
' operation-specific args type and raises the matching Completed event, but only when a handler is
' attached.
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
        ''' Completion callback for the delete-by-vehicle operation. arg is the
        ''' InvokeCompletedEventArgs that the base class hands to the callback registered through
        ''' InvokeAsync; the CType throws InvalidCastException if any other object arrives.
        ''' </summary>
        Private Sub OnDeleteVehicleByCenterSnVehicleSnOperationCompleted(ByVal arg As Object)
            ' The Completed event's hidden backing field is Nothing while no handler is attached.
            ' In that case the reply is dropped, including any Error it carries, and nothing tells
            ' the caller that the call failed.
            If (Not (Me.DeleteVehicleByCenterSnVehicleSnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed on as the whole object array, not just element 0, so the typed
                ' args class decides how the return value is read. UserState is the object given
                ' to the Async overload, which lets a handler match this completion to the call
                ' that started it.
                RaiseEvent DeleteVehicleByCenterSnVehicleSnCompleted(Me, New DeleteVehicleByCenterSnVehicleSnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' With the Wrapped parameter style and Literal use, the request body is one element named
        ''' after the operation in the tempuri.org namespace, with one child per parameter in
        ''' declaration order. The return value is read from an element named string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/QueryVehicleByCenterSnVehicleNo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryVehicleByCenterSnVehicleNo(ByVal centerSn As Integer, ByVal vehicleNo As String, ByVal isTidLogin As Boolean) As <System.Xml.Serialization.XmlElementAttribute("string")> String
            ' Invoke blocks until the reply arrives and serializes the array by position against
            ' this method's parameters, so the array order must match the signature. A SOAP fault
            ' surfaces as SoapException and a transport failure as WebException, and both
            ' propagate to the caller.
            Dim results() As Object = Me.Invoke("QueryVehicleByCenterSnVehicleNo", New Object() {centerSn, vehicleNo, isTidLogin})
            ' Element 0 of the reply array holds the operation's return value. The cast turns it
            ' from Object into the String the signature declares.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the call with Nothing as user state, so completions of two calls made through
        ''' this overload cannot be told apart by UserState in the event args.
        ''' </summary>
        Public Overloads Sub QueryVehicleByCenterSnVehicleNoAsync(ByVal centerSn As Integer, ByVal vehicleNo As String, ByVal isTidLogin As Boolean)
            Me.QueryVehicleByCenterSnVehicleNoAsync(centerSn, vehicleNo, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' A non-null userState identifies the pending call to the base class, for example for
        ''' CancelAsync. The same object must not be reused while an earlier call made with it is
        ''' still pending, or the base class rejects the new call.
        ''' </summary>
        Public Overloads Sub QueryVehicleByCenterSnVehicleNoAsync(ByVal centerSn As Integer, ByVal vehicleNo As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' The delegate is built once and reused, so every async call of this operation
            ' completes through the same handler.
            If (Me.QueryVehicleByCenterSnVehicleNoOperationCompleted Is Nothing) Then
                Me.QueryVehicleByCenterSnVehicleNoOperationCompleted = AddressOf Me.OnQueryVehicleByCenterSnVehicleNoOperationCompleted
            End If
            ' InvokeAsync returns at once. The reply later reaches
            ' OnQueryVehicleByCenterSnVehicleNoOperationCompleted, which raises
            ' QueryVehicleByCenterSnVehicleNoCompleted only if a handler is attached.
            Me.InvokeAsync("QueryVehicleByCenterSnVehicleNo", New Object() {centerSn, vehicleNo, isTidLogin}, Me.QueryVehicleByCenterSnVehicleNoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Same wrapping as the other completion handlers; only the args type and the event differ,
        ''' so a handler reading the result depends on the matching args class.
        ''' </summary>
        Private Sub OnQueryVehicleByCenterSnVehicleNoOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryVehicleByCenterSnVehicleNoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryVehicleByCenterSnVehicleNoCompleted(Me, New QueryVehicleByCenterSnVehicleNoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same parameter shape as the vehicle-number lookup, with the terminal id in second place.
        ''' The service tells the two apart only by the SOAP action and the wrapper element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/QueryVehicleByCenterSnTerminalid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryVehicleByCenterSnTerminalid(ByVal centerSn As Integer, ByVal terminalID As String, ByVal isTidLogin As Boolean) As <System.Xml.Serialization.XmlElementAttribute("string")> String
            ' Argument order is centerSn, terminalID, isTidLogin, matching the signature position
            ' by position.
            Dim results() As Object = Me.Invoke("QueryVehicleByCenterSnTerminalid", New Object() {centerSn, terminalID, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' No user state is attached, so a handler sees Nothing in UserState.
        ''' </summary>
        Public Overloads Sub QueryVehicleByCenterSnTerminalidAsync(ByVal centerSn As Integer, ByVal terminalID As String, ByVal isTidLogin As Boolean)
            Me.QueryVehicleByCenterSnTerminalidAsync(centerSn, terminalID, isTidLogin, Nothing)
        End Sub
        
        Public Overloads Sub QueryVehicleByCenterSnTerminalidAsync(ByVal centerSn As Integer, ByVal terminalID As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            ' Created lazily, exactly as for the other operations; clearing this field would only
            ' cause it to be rebuilt on the next async call.
            If (Me.QueryVehicleByCenterSnTerminalidOperationCompleted Is Nothing) Then
                Me.QueryVehicleByCenterSnTerminalidOperationCompleted = AddressOf Me.OnQueryVehicleByCenterSnTerminalidOperationCompleted
            End If
            ' Returns without waiting. Any failure arrives later in the Error of the completion
            ' args, not as an exception from this call.
            Me.InvokeAsync("QueryVehicleByCenterSnTerminalid", New Object() {centerSn, terminalID, isTidLogin}, Me.QueryVehicleByCenterSnTerminalidOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds the typed args only when someone is listening, so no args object is allocated for
        ''' unobserved completions.
        ''' </summary>
        Private Sub OnQueryVehicleByCenterSnTerminalidOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryVehicleByCenterSnTerminalidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryVehicleByCenterSnTerminalidCompleted(Me, New QueryVehicleByCenterSnTerminalidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes only a terminal id and loginPwd. Unlike the other lookups it has no centerSn or
        ''' isTidLogin parameter, so the request body carries just these two string elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/QueryVehicleByTerminalidForZenriRen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryVehicleByTerminalidForZenriRen(ByVal terminalID As String, ByVal loginPwd As String) As <System.Xml.Serialization.XmlElementAttribute("string")> String
            ' Both strings are serialized into the SOAP body as they are given, in the order
            ' terminalID then loginPwd.
            Dim results() As Object = Me.Invoke("QueryVehicleByTerminalidForZenriRen", New Object() {terminalID, loginPwd})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Delegates to the three-argument overload with Nothing as user state.
        ''' </summary>
        Public Overloads Sub QueryVehicleByTerminalidForZenriRenAsync(ByVal terminalID As String, ByVal loginPwd As String)
            Me.QueryVehicleByTerminalidForZenriRenAsync(terminalID, loginPwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' Both strings travel in the request body exactly as in the blocking call; only the
        ''' delivery of the reply differs.
        ''' </summary>
        Public Overloads Sub QueryVehicleByTerminalidForZenriRenAsync(ByVal terminalID As String, ByVal loginPwd As String, ByVal userState As Object)
            If (Me.QueryVehicleByTerminalidForZenriRenOperationCompleted Is Nothing) Then
                Me.QueryVehicleByTerminalidForZenriRenOperationCompleted = AddressOf Me.OnQueryVehicleByTerminalidForZenriRenOperationCompleted
            End If
            ' The argument array must keep the same two-element order as the blocking form, since
            ' the base class maps it by position.
            Me.InvokeAsync("QueryVehicleByTerminalidForZenriRen", New Object() {terminalID, loginPwd}, Me.QueryVehicleByTerminalidForZenriRenOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises QueryVehicleByTerminalidForZenriRenCompleted with the reply wrapped in its own
        ''' args type.
        ''' </summary>
        Private Sub OnQueryVehicleByTerminalidForZenriRenOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryVehicleByTerminalidForZenriRenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryVehicleByTerminalidForZenriRenCompleted(Me, New QueryVehicleByTerminalidForZenriRenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The return type is Object, not String. XmlElementAttribute("int", GetType(Integer)) maps
        ''' a reply element named int to Integer, so a normal reply comes back as a boxed Integer
        ''' that callers must cast themselves.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdNormalReport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdNormalReport(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnGroup As String, ByVal isTidLogin As Boolean) As <System.Xml.Serialization.XmlElementAttribute("int", GetType(Integer))> Object
            ' startTime and endTime are ULong and serialize as unsignedLong. A negative signed
            ' value converted to them at the call site raises OverflowException before any request
            ' is sent.
            Dim results() As Object = Me.Invoke("CmdNormalReport", New Object() {centersn, startTime, endTime, vsnGroup, isTidLogin})
            ' CType to Object is a no-op; whatever the serializer produced in element 0, typically
            ' a boxed Integer, is returned unchanged.
            Return CType(results(0),Object)
        End Function
        
        ''' <summary>
        ''' Forwards all five arguments unchanged and adds Nothing as user state.
        ''' </summary>
        Public Overloads Sub CmdNormalReportAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnGroup As String, ByVal isTidLogin As Boolean)
            Me.CmdNormalReportAsync(centersn, startTime, endTime, vsnGroup, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same argument list as the blocking CmdNormalReport plus userState, which the base class
        ''' keeps with the pending call.
        ''' </summary>
        Public Overloads Sub CmdNormalReportAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnGroup As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.CmdNormalReportOperationCompleted Is Nothing) Then
                Me.CmdNormalReportOperationCompleted = AddressOf Me.OnCmdNormalReportOperationCompleted
            End If
            ' The array must list centersn, startTime, endTime, vsnGroup and isTidLogin in that
            ' order to match the operation's parameter list.
            Me.InvokeAsync("CmdNormalReport", New Object() {centersn, startTime, endTime, vsnGroup, isTidLogin}, Me.CmdNormalReportOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdNormalReportOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the Integer result of an async call is discarded.
            If (Not (Me.CmdNormalReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdNormalReportCompleted(Me, New CmdNormalReportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the same five parameters as CmdNormalReport in the same order, but its reply
        ''' element is string. Switching a caller between the two therefore changes how the result
        ''' must be handled, not how the call is built.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdVehicleDistanceReport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdVehicleDistanceReport(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnGroup As String, ByVal isTidLogin As Boolean) As <System.Xml.Serialization.XmlElementAttribute("string")> String
            ' The time range is sent as two unsignedLong values and the vehicle group as one
            ' string element. The proxy does not split or check the string.
            Dim results() As Object = Me.Invoke("CmdVehicleDistanceReport", New Object() {centersn, startTime, endTime, vsnGroup, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Overload without user state; completions carry Nothing in UserState.
        ''' </summary>
        Public Overloads Sub CmdVehicleDistanceReportAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnGroup As String, ByVal isTidLogin As Boolean)
            Me.CmdVehicleDistanceReportAsync(centersn, startTime, endTime, vsnGroup, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' Async form of the distance report; the result later arrives as the string reply inside
        ''' CmdVehicleDistanceReportCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub CmdVehicleDistanceReportAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnGroup As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.CmdVehicleDistanceReportOperationCompleted Is Nothing) Then
                Me.CmdVehicleDistanceReportOperationCompleted = AddressOf Me.OnCmdVehicleDistanceReportOperationCompleted
            End If
            Me.InvokeAsync("CmdVehicleDistanceReport", New Object() {centersn, startTime, endTime, vsnGroup, isTidLogin}, Me.CmdVehicleDistanceReportOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdVehicleDistanceReportOperationCompleted(ByVal arg As Object)
            ' The event backing field is checked before the cast, so an unobserved completion
            ' costs nothing beyond the callback itself.
            If (Not (Me.CmdVehicleDistanceReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdVehicleDistanceReportCompleted(Me, New CmdVehicleDistanceReportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Has the longest parameter list in this class: eight values, with filterPercent as
        ''' Double, isNeedFilter as Boolean and viewMode as Integer after the common center, time
        ''' range, vehicle list and isTidLogin.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdOilReportExtend", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdOilReportExtend(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnStrList As String, ByVal isTidLogin As Boolean, ByVal filterPercent As Double, ByVal isNeedFilter As Boolean, ByVal viewMode As Integer) As <System.Xml.Serialization.XmlElementAttribute("string")> String
            ' All eight values are sent in declaration order. Swapping isTidLogin and isNeedFilter
            ' would still compile, because both are Boolean, yet it would send different data.
            Dim results() As Object = Me.Invoke("CmdOilReportExtend", New Object() {centersn, startTime, endTime, vsnStrList, isTidLogin, filterPercent, isNeedFilter, viewMode})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CmdOilReportExtendAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnStrList As String, ByVal isTidLogin As Boolean, ByVal filterPercent As Double, ByVal isNeedFilter As Boolean, ByVal viewMode As Integer)
            ' Passes every argument through in the same order and appends Nothing as user state.
            Me.CmdOilReportExtendAsync(centersn, startTime, endTime, vsnStrList, isTidLogin, filterPercent, isNeedFilter, viewMode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same eight parameters as the blocking form, plus userState as the ninth.
        ''' </summary>
        Public Overloads Sub CmdOilReportExtendAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnStrList As String, ByVal isTidLogin As Boolean, ByVal filterPercent As Double, ByVal isNeedFilter As Boolean, ByVal viewMode As Integer, ByVal userState As Object)
            If (Me.CmdOilReportExtendOperationCompleted Is Nothing) Then
                Me.CmdOilReportExtendOperationCompleted = AddressOf Me.OnCmdOilReportExtendOperationCompleted
            End If
            ' The callback and userState follow the argument array as separate InvokeAsync
            ' parameters, so they never enter the SOAP body.
            Me.InvokeAsync("CmdOilReportExtend", New Object() {centersn, startTime, endTime, vsnStrList, isTidLogin, filterPercent, isNeedFilter, viewMode}, Me.CmdOilReportExtendOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdOilReportExtendOperationCompleted(ByVal arg As Object)
            ' Raises CmdOilReportExtendCompleted with the string reply wrapped in its own args
            ' type.
            If (Not (Me.CmdOilReportExtendCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdOilReportExtendCompleted(Me, New CmdOilReportExtendCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the first six parameters of CmdOilReportExtend in the same order, without
        ''' isNeedFilter and viewMode. It is a separate SOAP action with its own wrapper element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdOilReportExtendOil", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdOilReportExtendOil(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnStrList As String, ByVal isTidLogin As Boolean, ByVal filterPercent As Double) As <System.Xml.Serialization.XmlElementAttribute("string")> String
            ' filterPercent is serialized as a Double element. Its range is not checked here; any
            ' value, including NaN, is passed on as given.
            Dim results() As Object = Me.Invoke("CmdOilReportExtendOil", New Object() {centersn, startTime, endTime, vsnStrList, isTidLogin, filterPercent})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CmdOilReportExtendOilAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnStrList As String, ByVal isTidLogin As Boolean, ByVal filterPercent As Double)
            ' Overload without user state for the six-parameter oil report.
            Me.CmdOilReportExtendOilAsync(centersn, startTime, endTime, vsnStrList, isTidLogin, filterPercent, Nothing)
        End Sub
        
        ''' <summary>
        ''' filterPercent sits just before userState; the remaining parameters follow the shared
        ''' center, time range, list and isTidLogin order.
        ''' </summary>
        Public Overloads Sub CmdOilReportExtendOilAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnStrList As String, ByVal isTidLogin As Boolean, ByVal filterPercent As Double, ByVal userState As Object)
            If (Me.CmdOilReportExtendOilOperationCompleted Is Nothing) Then
                Me.CmdOilReportExtendOilOperationCompleted = AddressOf Me.OnCmdOilReportExtendOilOperationCompleted
            End If
            ' Six-element argument array, in the same order as the blocking call.
            Me.InvokeAsync("CmdOilReportExtendOil", New Object() {centersn, startTime, endTime, vsnStrList, isTidLogin, filterPercent}, Me.CmdOilReportExtendOilOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdOilReportExtendOilOperationCompleted(ByVal arg As Object)
            ' Skips the cast and the event when nothing is subscribed to
            ' CmdOilReportExtendOilCompleted.
            If (Not (Me.CmdOilReportExtendOilCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdOilReportExtendOilCompleted(Me, New CmdOilReportExtendOilCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same five-parameter shape as the distance report, with the vehicle list named
        ''' vsnStrList. The reply is a string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdDailyReport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdDailyReport(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnStrList As String, ByVal isTidLogin As Boolean) As <System.Xml.Serialization.XmlElementAttribute("string")> String
            ' The array order centersn, startTime, endTime, vsnStrList, isTidLogin mirrors the
            ' signature position by position.
            Dim results() As Object = Me.Invoke("CmdDailyReport", New Object() {centersn, startTime, endTime, vsnStrList, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards to the user-state overload with Nothing.
        ''' </summary>
        Public Overloads Sub CmdDailyReportAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnStrList As String, ByVal isTidLogin As Boolean)
            Me.CmdDailyReportAsync(centersn, startTime, endTime, vsnStrList, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' The daily report's callback delegate is created on first use and shared by all later
        ''' async daily report calls.
        ''' </summary>
        Public Overloads Sub CmdDailyReportAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnStrList As String, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.CmdDailyReportOperationCompleted Is Nothing) Then
                Me.CmdDailyReportOperationCompleted = AddressOf Me.OnCmdDailyReportOperationCompleted
            End If
            Me.InvokeAsync("CmdDailyReport", New Object() {centersn, startTime, endTime, vsnStrList, isTidLogin}, Me.CmdDailyReportOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdDailyReportOperationCompleted(ByVal arg As Object)
            ' Completion for the daily report; it does nothing if no handler is attached.
            If (Not (Me.CmdDailyReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdDailyReportCompleted(Me, New CmdDailyReportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' cameraNum sits between vsnGroup and isTidLogin. In the other report calls isTidLogin
        ''' follows the list string directly, so copying an argument list from another report puts
        ''' values in the wrong slots.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CmdPhotoReport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CmdPhotoReport(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnGroup As String, ByVal cameraNum As Integer, ByVal isTidLogin As Boolean) As <System.Xml.Serialization.XmlElementAttribute("string")> String
            ' Six values in signature order, with cameraNum sent as an int element.
            Dim results() As Object = Me.Invoke("CmdPhotoReport", New Object() {centersn, startTime, endTime, vsnGroup, cameraNum, isTidLogin})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub CmdPhotoReportAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnGroup As String, ByVal cameraNum As Integer, ByVal isTidLogin As Boolean)
            ' Keeps cameraNum in fifth place when forwarding, then appends Nothing as user state.
            Me.CmdPhotoReportAsync(centersn, startTime, endTime, vsnGroup, cameraNum, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes after isTidLogin, not after cameraNum.
        ''' </summary>
        Public Overloads Sub CmdPhotoReportAsync(ByVal centersn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vsnGroup As String, ByVal cameraNum As Integer, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.CmdPhotoReportOperationCompleted Is Nothing) Then
                Me.CmdPhotoReportOperationCompleted = AddressOf Me.OnCmdPhotoReportOperationCompleted
            End If
            ' The argument array keeps cameraNum before isTidLogin, matching the blocking call.
            Me.InvokeAsync("CmdPhotoReport", New Object() {centersn, startTime, endTime, vsnGroup, cameraNum, isTidLogin}, Me.CmdPhotoReportOperationCompleted, userState)
        End Sub
        
        Private Sub OnCmdPhotoReportOperationCompleted(ByVal arg As Object)
            ' Raises CmdPhotoReportCompleted only when a handler is attached; otherwise the reply
            ' and any error are dropped.
            If (Not (Me.CmdPhotoReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CmdPhotoReportCompleted(Me, New CmdPhotoReportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the vehicle string followed by three Booleans in a row: isReal, isTidLogin and
        ''' isContainsInvalid. The compiler cannot catch them being transposed, so their order at
        ''' call sites needs care.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLastPlanetDataByCenterSNMultiVsn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLastPlanetDataByCenterSNMultiVsn(ByVal centersn As Integer, ByVal vsnStr As String, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean) As <System.Xml.Serialization.XmlElementAttribute("string")> String
            ' The five values are sent positionally, so the three flags reach the service in
            ' exactly the order listed here.
            Dim results() As Object = Me.Invoke("GetLastPlanetDataByCenterSNMultiVsn", New Object() {centersn, vsnStr, isReal, isTidLogin, isContainsInvalid})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetLastPlanetDataByCenterSNMultiVsnAsync(ByVal centersn As Integer, ByVal vsnStr As String, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean)
            ' The three Boolean flags are forwarded unchanged, in the same order, with Nothing
            ' added as user state.
            Me.GetLastPlanetDataByCenterSNMultiVsnAsync(centersn, vsnStr, isReal, isTidLogin, isContainsInvalid, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same flags as the blocking call, followed by userState.
        ''' </summary>
        Public Overloads Sub GetLastPlanetDataByCenterSNMultiVsnAsync(ByVal centersn As Integer, ByVal vsnStr As String, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean, ByVal userState As Object)
            If (Me.GetLastPlanetDataByCenterSNMultiVsnOperationCompleted Is Nothing) Then
                Me.GetLastPlanetDataByCenterSNMultiVsnOperationCompleted = AddressOf Me.OnGetLastPlanetDataByCenterSNMultiVsnOperationCompleted
            End If
            ' The argument array repeats the blocking call's order: centersn, vsnStr, then the
            ' three flags.
            Me.InvokeAsync("GetLastPlanetDataByCenterSNMultiVsn", New Object() {centersn, vsnStr, isReal, isTidLogin, isContainsInvalid}, Me.GetLastPlanetDataByCenterSNMultiVsnOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLastPlanetDataByCenterSNMultiVsnOperationCompleted(ByVal arg As Object)
            ' Completion for the multi-vehicle latest-data call; it is only raised when
            ' subscribed.
            If (Not (Me.GetLastPlanetDataByCenterSNMultiVsnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLastPlanetDataByCenterSNMultiVsnCompleted(Me, New GetLastPlanetDataByCenterSNMultiVsnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same three flags as the multi-vehicle variant but no vehicle string. The request names
        ''' only the center, and the service action differs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllLastPlanetDataByCenterSN", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllLastPlanetDataByCenterSN(ByVal centersn As Integer, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean) As <System.Xml.Serialization.XmlElementAttribute("string")> String
            ' Four values: centersn and then the three Booleans, in signature order.
            Dim results() As Object = Me.Invoke("GetAllLastPlanetDataByCenterSN", New Object() {centersn, isReal, isTidLogin, isContainsInvalid})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetAllLastPlanetDataByCenterSNAsync(ByVal centersn As Integer, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean)
            ' Forwards the four arguments with Nothing as user state.
            Me.GetAllLastPlanetDataByCenterSNAsync(centersn, isReal, isTidLogin, isContainsInvalid, Nothing)
        End Sub
        
        ''' <summary>
        ''' Fourth overload argument slot is isContainsInvalid; userState comes last.
        ''' </summary>
        Public Overloads Sub GetAllLastPlanetDataByCenterSNAsync(ByVal centersn As Integer, ByVal isReal As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean, ByVal userState As Object)
            If (Me.GetAllLastPlanetDataByCenterSNOperationCompleted Is Nothing) Then
                Me.GetAllLastPlanetDataByCenterSNOperationCompleted = AddressOf Me.OnGetAllLastPlanetDataByCenterSNOperationCompleted
            End If
            ' The array omits vsnStr entirely, so it must not be built from the multi-vehicle
            ' call's argument list.
            Me.InvokeAsync("GetAllLastPlanetDataByCenterSN", New Object() {centersn, isReal, isTidLogin, isContainsInvalid}, Me.GetAllLastPlanetDataByCenterSNOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllLastPlanetDataByCenterSNOperationCompleted(ByVal arg As Object)
            ' Raises GetAllLastPlanetDataByCenterSNCompleted with the string reply wrapped in its
            ' own args type.
            If (Not (Me.GetAllLastPlanetDataByCenterSNCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAllLastPlanetDataByCenterSNCompleted(Me, New GetAllLastPlanetDataByCenterSNCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' userName and pass are sent as ordinary string elements in the SOAP body, next to
        ''' centersn, isTidLogin and the Integer serviceType. This operation has only the blocking
        ''' form.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllNextLevelSubUsersByCenterSN", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllNextLevelSubUsersByCenterSN(ByVal centersn As Integer, ByVal userName As String, ByVal pass As String, ByVal isTidLogin As Boolean, ByVal serviceType As Integer) As <System.Xml.Serialization.XmlElementAttribute("string")> String
            ' Five values in signature order; the call blocks until the reply arrives or Invoke
            ' throws.
            Dim results() As Object = Me.Invoke("GetAllNextLevelSubUsersByCenterSN", New Object() {centersn, userName, pass, isTidLogin, serviceType})
            ' Returns the reply's string element; faults propagate as exceptions rather than as a
            ' return value.
            Return CType(results(0),String)
        End Function
        
    End Class
    
End Namespace
