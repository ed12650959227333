' Exposes remote SOAP operations for caller lookups, driver acknowledgements, user registration
' and updates, vehicle searches, and report imports as methods of one client proxy. Each operation
' comes in three forms: a blocking function, a pair of Async overloads, and a private completion
' callback. The blocking form sends the arguments through Invoke and casts the first result
' element. The Async form hands the same argument array to InvokeAsync with a per-operation
' delegate. That delegate is created on first use and kept in an instance field, and when the call
' finishes it runs the callback, which raises the operation's Completed event. Callers must attach
' the Completed handler before starting an Async call, because the callback raises nothing and
' drops the outcome, errors included, when no handler is attached.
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
        ''' The SOAP action and both namespaces must match the service exactly. With Literal use and
        ''' Wrapped style, the arguments are written as child elements of one wrapper element named
        ''' after the operation, so parameter names and their order form part of the wire contract.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiCallRecordQueryByPhone", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiCallRecordQueryByPhone(ByVal phone As String) As String
            ' Invoke blocks until the reply arrives or the request fails. Failures surface as
            ' exceptions here, such as a SoapException for a SOAP fault or a WebException for
            ' transport errors, and are not turned into return values.
            Dim results() As Object = Me.Invoke("TaxiCallRecordQueryByPhone", New Object() {phone})
            ' The reply's return value is element 0 of the results array. When the reply carries
            ' no value, the element is Nothing and this function returns Nothing instead of an
            ' empty string.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so the completion event cannot tell this call apart from
        ''' other calls started the same way.
        ''' </summary>
        Public Overloads Sub TaxiCallRecordQueryByPhoneAsync(ByVal phone As String)
            Me.TaxiCallRecordQueryByPhoneAsync(phone, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is not sent to the service. It is only handed back in the Completed event
        ''' arguments so the handler can match each result to the call that produced it.
        ''' </summary>
        Public Overloads Sub TaxiCallRecordQueryByPhoneAsync(ByVal phone As String, ByVal userState As Object)
            ' The delegate is built once per proxy instance and reused on later calls instead of
            ' being allocated each time.
            If (Me.TaxiCallRecordQueryByPhoneOperationCompleted Is Nothing) Then
                Me.TaxiCallRecordQueryByPhoneOperationCompleted = AddressOf Me.OnTaxiCallRecordQueryByPhoneOperationCompleted
            End If
            ' InvokeAsync returns at once. The callback later runs through the event-based async
            ' pattern, which posts it to the synchronization context captured when the call began,
            ' such as the UI thread in a forms application.
            Me.InvokeAsync("TaxiCallRecordQueryByPhone", New Object() {phone}, Me.TaxiCallRecordQueryByPhoneOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the completion data from the base class and turns it into the
        ''' operation-specific event arguments.
        ''' </summary>
        Private Sub OnTaxiCallRecordQueryByPhoneOperationCompleted(ByVal arg As Object)
            ' Tests the event's backing field, so nothing is allocated or raised when no handler
            ' is attached, and the result or error is then simply discarded.
            If (Not (Me.TaxiCallRecordQueryByPhoneCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler gets the raw Results array together with Error, Cancelled and the
                ' original UserState. It should check Error and Cancelled before reading any
                ' result.
                RaiseEvent TaxiCallRecordQueryByPhoneCompleted(Me, New TaxiCallRecordQueryByPhoneCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiDriverAckRecordQueryByVno", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiDriverAckRecordQueryByVno(ByVal vno As String) As String
            ' vno is the only argument. Passing Nothing sends the parameter as absent or nil, and
            ' the service decides how to treat that.
            Dim results() As Object = Me.Invoke("TaxiDriverAckRecordQueryByVno", New Object() {vno})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TaxiDriverAckRecordQueryByVnoAsync(ByVal vno As String)
            Me.TaxiDriverAckRecordQueryByVnoAsync(vno, Nothing)
        End Sub
        
        ''' <summary>
        ''' Shares no state with the other operations except the proxy itself. Its own delegate
        ''' field is set on first use just like the others.
        ''' </summary>
        Public Overloads Sub TaxiDriverAckRecordQueryByVnoAsync(ByVal vno As String, ByVal userState As Object)
            If (Me.TaxiDriverAckRecordQueryByVnoOperationCompleted Is Nothing) Then
                Me.TaxiDriverAckRecordQueryByVnoOperationCompleted = AddressOf Me.OnTaxiDriverAckRecordQueryByVnoOperationCompleted
            End If
            Me.InvokeAsync("TaxiDriverAckRecordQueryByVno", New Object() {vno}, Me.TaxiDriverAckRecordQueryByVnoOperationCompleted, userState)
        End Sub
        
        Private Sub OnTaxiDriverAckRecordQueryByVnoOperationCompleted(ByVal arg As Object)
            ' Without a TaxiDriverAckRecordQueryByVnoCompleted subscriber, the reply to this call
            ' is lost.
            If (Not (Me.TaxiDriverAckRecordQueryByVnoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiDriverAckRecordQueryByVnoCompleted(Me, New TaxiDriverAckRecordQueryByVnoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiCallUserinfoQueryByPhone", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiCallUserinfoQueryByPhone(ByVal phone As String) As String
            ' Uses the same single phone argument as TaxiCallRecordQueryByPhone but is routed by
            ' its own SOAP action, so the two calls reach different service methods.
            Dim results() As Object = Me.Invoke("TaxiCallUserinfoQueryByPhone", New Object() {phone})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TaxiCallUserinfoQueryByPhoneAsync(ByVal phone As String)
            Me.TaxiCallUserinfoQueryByPhoneAsync(phone, Nothing)
        End Sub
        
        ''' <summary>
        ''' Concurrent calls may share the same delegate, because each call is told apart by its
        ''' userState and not by the delegate.
        ''' </summary>
        Public Overloads Sub TaxiCallUserinfoQueryByPhoneAsync(ByVal phone As String, ByVal userState As Object)
            If (Me.TaxiCallUserinfoQueryByPhoneOperationCompleted Is Nothing) Then
                Me.TaxiCallUserinfoQueryByPhoneOperationCompleted = AddressOf Me.OnTaxiCallUserinfoQueryByPhoneOperationCompleted
            End If
            Me.InvokeAsync("TaxiCallUserinfoQueryByPhone", New Object() {phone}, Me.TaxiCallUserinfoQueryByPhoneOperationCompleted, userState)
        End Sub
        
        Private Sub OnTaxiCallUserinfoQueryByPhoneOperationCompleted(ByVal arg As Object)
            If (Not (Me.TaxiCallUserinfoQueryByPhoneCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiCallUserinfoQueryByPhoneCompleted(Me, New TaxiCallUserinfoQueryByPhoneCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Eight arguments are sent in this order. Numeric values are serialized
        ''' culture-invariantly: for example, regLng 116.5 goes out as 116.5 even where the local
        ''' decimal separator is a comma. regSrc travels as an unsigned byte, so it is limited to 0
        ''' through 255.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiCallUserinfoRegister", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiCallUserinfoRegister(ByVal phone As String, ByVal openid As String, ByVal regAddr As String, ByVal regLng As Double, ByVal regLat As Double, ByVal regSrc As Byte, ByVal userType As Integer, ByVal vno As String) As String
            ' Argument positions in this array must follow the method's parameter list. Swapping
            ' regLng and regLat here would silently send the coordinates reversed.
            Dim results() As Object = Me.Invoke("TaxiCallUserinfoRegister", New Object() {phone, openid, regAddr, regLng, regLat, regSrc, userType, vno})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TaxiCallUserinfoRegisterAsync(ByVal phone As String, ByVal openid As String, ByVal regAddr As String, ByVal regLng As Double, ByVal regLat As Double, ByVal regSrc As Byte, ByVal userType As Integer, ByVal vno As String)
            ' Forwards all eight values unchanged and supplies Nothing as the state object.
            Me.TaxiCallUserinfoRegisterAsync(phone, openid, regAddr, regLng, regLat, regSrc, userType, vno, Nothing)
        End Sub
        
        Public Overloads Sub TaxiCallUserinfoRegisterAsync(ByVal phone As String, ByVal openid As String, ByVal regAddr As String, ByVal regLng As Double, ByVal regLat As Double, ByVal regSrc As Byte, ByVal userType As Integer, ByVal vno As String, ByVal userState As Object)
            If (Me.TaxiCallUserinfoRegisterOperationCompleted Is Nothing) Then
                Me.TaxiCallUserinfoRegisterOperationCompleted = AddressOf Me.OnTaxiCallUserinfoRegisterOperationCompleted
            End If
            ' Must keep the same argument order as the blocking TaxiCallUserinfoRegister so that
            ' both forms produce identical requests.
            Me.InvokeAsync("TaxiCallUserinfoRegister", New Object() {phone, openid, regAddr, regLng, regLat, regSrc, userType, vno}, Me.TaxiCallUserinfoRegisterOperationCompleted, userState)
        End Sub
        
        Private Sub OnTaxiCallUserinfoRegisterOperationCompleted(ByVal arg As Object)
            ' Registration outcomes, including failures, only reach the caller through
            ' TaxiCallUserinfoRegisterCompleted.
            If (Not (Me.TaxiCallUserinfoRegisterCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiCallUserinfoRegisterCompleted(Me, New TaxiCallUserinfoRegisterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiCallUserinfoUpdate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiCallUserinfoUpdate(ByVal jsonStr As String) As String
            ' jsonStr is sent as an opaque string and is not checked as JSON here. XML escaping
            ' during serialization carries characters such as less-than and ampersand intact.
            Dim results() As Object = Me.Invoke("TaxiCallUserinfoUpdate", New Object() {jsonStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TaxiCallUserinfoUpdateAsync(ByVal jsonStr As String)
            Me.TaxiCallUserinfoUpdateAsync(jsonStr, Nothing)
        End Sub
        
        Public Overloads Sub TaxiCallUserinfoUpdateAsync(ByVal jsonStr As String, ByVal userState As Object)
            If (Me.TaxiCallUserinfoUpdateOperationCompleted Is Nothing) Then
                Me.TaxiCallUserinfoUpdateOperationCompleted = AddressOf Me.OnTaxiCallUserinfoUpdateOperationCompleted
            End If
            ' The JSON text is captured in the argument array when this call is made, so
            ' reassigning the caller's variable afterwards does not change the request.
            Me.InvokeAsync("TaxiCallUserinfoUpdate", New Object() {jsonStr}, Me.TaxiCallUserinfoUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnTaxiCallUserinfoUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.TaxiCallUserinfoUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiCallUserinfoUpdateCompleted(Me, New TaxiCallUserinfoUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the other operations, this one returns Object. The caller receives whatever the
        ''' XML serializer built for the reply element and must inspect its runtime type before
        ''' using it. uStartTime and uEndTime are unsigned 64-bit values, so negative times cannot
        ''' be expressed.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SearchVehicleListByRoadRect", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SearchVehicleListByRoadRect(ByVal centersn As Integer, ByVal lngLatStr As String, ByVal uStartTime As ULong, ByVal uEndTime As ULong, ByVal isTidLogin As Boolean) As Object
            ' Five arguments are sent in signature order: center number, coordinate string, start
            ' time, end time, and the login flag.
            Dim results() As Object = Me.Invoke("SearchVehicleListByRoadRect", New Object() {centersn, lngLatStr, uStartTime, uEndTime, isTidLogin})
            ' Casting to Object changes nothing and passes the deserialized value straight
            ' through.
            Return CType(results(0),Object)
        End Function
        
        Public Overloads Sub SearchVehicleListByRoadRectAsync(ByVal centersn As Integer, ByVal lngLatStr As String, ByVal uStartTime As ULong, ByVal uEndTime As ULong, ByVal isTidLogin As Boolean)
            Me.SearchVehicleListByRoadRectAsync(centersn, lngLatStr, uStartTime, uEndTime, isTidLogin, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState travels beside the five arguments but is never sent to the service.
        ''' </summary>
        Public Overloads Sub SearchVehicleListByRoadRectAsync(ByVal centersn As Integer, ByVal lngLatStr As String, ByVal uStartTime As ULong, ByVal uEndTime As ULong, ByVal isTidLogin As Boolean, ByVal userState As Object)
            If (Me.SearchVehicleListByRoadRectOperationCompleted Is Nothing) Then
                Me.SearchVehicleListByRoadRectOperationCompleted = AddressOf Me.OnSearchVehicleListByRoadRectOperationCompleted
            End If
            ' The argument order here must match the order in the blocking
            ' SearchVehicleListByRoadRect.
            Me.InvokeAsync("SearchVehicleListByRoadRect", New Object() {centersn, lngLatStr, uStartTime, uEndTime, isTidLogin}, Me.SearchVehicleListByRoadRectOperationCompleted, userState)
        End Sub
        
        Private Sub OnSearchVehicleListByRoadRectOperationCompleted(ByVal arg As Object)
            ' The Results array forwarded below holds the same untyped reply value that the
            ' blocking form would return.
            If (Not (Me.SearchVehicleListByRoadRectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SearchVehicleListByRoadRectCompleted(Me, New SearchVehicleListByRoadRectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/BatchZenriRenDailyReportSampleImport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BatchZenriRenDailyReportSampleImport(ByVal csn As Integer, ByVal urlStr As String) As String
            ' The service receives the integer csn and the URL text as they are. Fetching and
            ' importing the data happen on the service side, and only a string result comes back.
            Dim results() As Object = Me.Invoke("BatchZenriRenDailyReportSampleImport", New Object() {csn, urlStr})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Same background pattern as the other operations. The import outcome is reported only
        ''' through BatchZenriRenDailyReportSampleImportCompleted.
        ''' </summary>
        Public Overloads Sub BatchZenriRenDailyReportSampleImportAsync(ByVal csn As Integer, ByVal urlStr As String)
            ' Starts the import with no state object, so a handler cannot tell several imports of
            ' this kind apart.
            Me.BatchZenriRenDailyReportSampleImportAsync(csn, urlStr, Nothing)
        End Sub
        
        Public Overloads Sub BatchZenriRenDailyReportSampleImportAsync(ByVal csn As Integer, ByVal urlStr As String, ByVal userState As Object)
            ' This delegate is separate from the ones used by the yearly and monthly imports, so
            ' each import kind completes through its own callback.
            If (Me.BatchZenriRenDailyReportSampleImportOperationCompleted Is Nothing) Then
                Me.BatchZenriRenDailyReportSampleImportOperationCompleted = AddressOf Me.OnBatchZenriRenDailyReportSampleImportOperationCompleted
            End If
            ' The request leaves right away, and the thread that started it is not held while the
            ' service imports.
            Me.InvokeAsync("BatchZenriRenDailyReportSampleImport", New Object() {csn, urlStr}, Me.BatchZenriRenDailyReportSampleImportOperationCompleted, userState)
        End Sub
        
        Private Sub OnBatchZenriRenDailyReportSampleImportOperationCompleted(ByVal arg As Object)
            ' An import error is delivered only through the Error property of the raised event.
            ' With no subscriber, that error is not reported anywhere.
            If (Not (Me.BatchZenriRenDailyReportSampleImportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BatchZenriRenDailyReportSampleImportCompleted(Me, New BatchZenriRenDailyReportSampleImportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/BatchZenriRenYearReportImport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BatchZenriRenYearReportImport(ByVal csn As Integer, ByVal urlStr As String) As String
            ' This has the same argument shape as the daily import and differs only in the
            ' operation name and SOAP action the service routes on.
            Dim results() As Object = Me.Invoke("BatchZenriRenYearReportImport", New Object() {csn, urlStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub BatchZenriRenYearReportImportAsync(ByVal csn As Integer, ByVal urlStr As String)
            Me.BatchZenriRenYearReportImportAsync(csn, urlStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same lazy delegate setup as the other operations, using its own field.
        ''' </summary>
        Public Overloads Sub BatchZenriRenYearReportImportAsync(ByVal csn As Integer, ByVal urlStr As String, ByVal userState As Object)
            If (Me.BatchZenriRenYearReportImportOperationCompleted Is Nothing) Then
                Me.BatchZenriRenYearReportImportOperationCompleted = AddressOf Me.OnBatchZenriRenYearReportImportOperationCompleted
            End If
            Me.InvokeAsync("BatchZenriRenYearReportImport", New Object() {csn, urlStr}, Me.BatchZenriRenYearReportImportOperationCompleted, userState)
        End Sub
        
        Private Sub OnBatchZenriRenYearReportImportOperationCompleted(ByVal arg As Object)
            ' Nothing is raised for this import unless BatchZenriRenYearReportImportCompleted has
            ' a handler attached.
            If (Not (Me.BatchZenriRenYearReportImportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BatchZenriRenYearReportImportCompleted(Me, New BatchZenriRenYearReportImportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/BatchZenriRenMonthReportImport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BatchZenriRenMonthReportImport(ByVal csn As Integer, ByVal urlStr As String) As String
            ' This is the monthly counterpart of the yearly import, taking the same csn and urlStr
            ' pair and returning a string result.
            Dim results() As Object = Me.Invoke("BatchZenriRenMonthReportImport", New Object() {csn, urlStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub BatchZenriRenMonthReportImportAsync(ByVal csn As Integer, ByVal urlStr As String)
            Me.BatchZenriRenMonthReportImportAsync(csn, urlStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' The monthly import keeps its own completion delegate, so it can overlap with other
        ''' import kinds.
        ''' </summary>
        Public Overloads Sub BatchZenriRenMonthReportImportAsync(ByVal csn As Integer, ByVal urlStr As String, ByVal userState As Object)
            If (Me.BatchZenriRenMonthReportImportOperationCompleted Is Nothing) Then
                Me.BatchZenriRenMonthReportImportOperationCompleted = AddressOf Me.OnBatchZenriRenMonthReportImportOperationCompleted
            End If
            Me.InvokeAsync("BatchZenriRenMonthReportImport", New Object() {csn, urlStr}, Me.BatchZenriRenMonthReportImportOperationCompleted, userState)
        End Sub
        
        Private Sub OnBatchZenriRenMonthReportImportOperationCompleted(ByVal arg As Object)
            ' As with the other operations, the monthly import's outcome is dropped when no one
            ' has subscribed to its Completed event.
            If (Not (Me.BatchZenriRenMonthReportImportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BatchZenriRenMonthReportImportCompleted(Me, New BatchZenriRenMonthReportImportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
