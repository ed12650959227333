' Wraps a set of SOAP operations on the MainService client for yearly, monthly and daily report
' records, a report count, a lookup by a number string with time bounds, and store and vendor
' records. Most operations come as a blocking function that calls the base class Invoke and
' returns the first result as a string, plus Async subs that start the same call through
' InvokeAsync and report back later through a Completed event. Each operation's async path shares
' one callback delegate field, created on first use. That callback unwraps the base class
' completion arguments and raises the event only when a handler is attached. The SOAP attribute on
' the blocking function supplies the wire details for both paths, so the name string passed to
' Invoke and InvokeAsync must stay equal to that function's name.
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
        ''' The first argument is sent as the SOAPAction header. Literal use with Wrapped style
        ''' makes the request body one element named after the operation in the given namespace,
        ''' with one child element per parameter named exactly as the parameter, so renaming csn or
        ''' yearReportStr changes what the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataYearReportAdd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataYearReportAdd(ByVal csn As Integer, ByVal yearReportStr As String) As String
            ' Invoke finds this method by the name string and serializes the array against its
            ' parameters by position, so the array must list them in declaration order. A SOAP
            ' fault surfaces as a SoapException and a transport failure as a WebException, both
            ' thrown to the caller with nothing returned.
            Dim results() As Object = Me.Invoke("FiveDataYearReportAdd", New Object() {csn, yearReportStr})
            ' results(0) holds the deserialized return element; when the response carries no value
            ' the cast yields Nothing, so callers should test for Nothing before using the string.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Overload that starts the call with no user state, so the completed event reports
        ''' UserState as Nothing and such calls cannot be told apart from one another in the
        ''' handler.
        ''' </summary>
        Public Overloads Sub FiveDataYearReportAddAsync(ByVal csn As Integer, ByVal yearReportStr As String)
            Me.FiveDataYearReportAddAsync(csn, yearReportStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once, and the outcome arrives later through FiveDataYearReportAddCompleted.
        ''' userState is never sent to the server; it comes back unchanged in the event arguments
        ''' and is also the token CancelAsync takes to cancel this particular call.
        ''' </summary>
        Public Overloads Sub FiveDataYearReportAddAsync(ByVal csn As Integer, ByVal yearReportStr As String, ByVal userState As Object)
            ' The delegate is created on first use and kept in the field, so later calls reuse one
            ' instance instead of allocating a new one per request.
            If (Me.FiveDataYearReportAddOperationCompleted Is Nothing) Then
                Me.FiveDataYearReportAddOperationCompleted = AddressOf Me.OnFiveDataYearReportAddOperationCompleted
            End If
            ' InvokeAsync reads the attribute of the blocking FiveDataYearReportAdd, found by this
            ' name, to build the request. The callback is posted through the synchronization
            ' context captured when the call starts, so in a forms application the handler runs on
            ' the thread that started the call.
            Me.InvokeAsync("FiveDataYearReportAdd", New Object() {csn, yearReportStr}, Me.FiveDataYearReportAddOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for every finished call, whether it succeeded, failed or was cancelled. arg is
        ''' typed Object only to fit the callback delegate signature.
        ''' </summary>
        Private Sub OnFiveDataYearReportAddOperationCompleted(ByVal arg As Object)
            ' FiveDataYearReportAddCompletedEvent is the hidden field Visual Basic creates for the
            ' event. It is Nothing while no handler is attached, and in that case the outcome is
            ' dropped without building event arguments.
            If (Not (Me.FiveDataYearReportAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error and Cancelled are passed on as received and nothing is thrown
                ' here for a failed call, so handlers must check Error and Cancelled before using
                ' the result.
                RaiseEvent FiveDataYearReportAddCompleted(Me, New FiveDataYearReportAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same wire layout as the other operations here: the body element carries four children
        ''' named csn, projName, bladeModel and monthStr, in that order.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataMonthReportSearch", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataMonthReportSearch(ByVal csn As Integer, ByVal projName As String, ByVal bladeModel As String, ByVal monthStr As String) As String
            ' The four values are matched to this function's parameters by position, so swapping
            ' two of the String arguments would send each under the other's element name without
            ' any error.
            Dim results() As Object = Me.Invoke("FiveDataMonthReportSearch", New Object() {csn, projName, bladeModel, monthStr})
            ' The calling thread blocks until the response is read or the Timeout property of the
            ' base class runs out, after which a WebException is thrown.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards to the five-argument overload with Nothing as the user state.
        ''' </summary>
        Public Overloads Sub FiveDataMonthReportSearchAsync(ByVal csn As Integer, ByVal projName As String, ByVal bladeModel As String, ByVal monthStr As String)
            Me.FiveDataMonthReportSearchAsync(csn, projName, bladeModel, monthStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Both Async overloads feed the single FiveDataMonthReportSearchCompleted event, so code
        ''' that starts several searches at once should pass distinct userState values to match each
        ''' result to its request.
        ''' </summary>
        Public Overloads Sub FiveDataMonthReportSearchAsync(ByVal csn As Integer, ByVal projName As String, ByVal bladeModel As String, ByVal monthStr As String, ByVal userState As Object)
            If (Me.FiveDataMonthReportSearchOperationCompleted Is Nothing) Then
                Me.FiveDataMonthReportSearchOperationCompleted = AddressOf Me.OnFiveDataMonthReportSearchOperationCompleted
            End If
            ' Network and SOAP errors from this request show up later in the event's Error
            ' property, not as exceptions from this call.
            Me.InvokeAsync("FiveDataMonthReportSearch", New Object() {csn, projName, bladeModel, monthStr}, Me.FiveDataMonthReportSearchOperationCompleted, userState)
        End Sub
        
        Private Sub OnFiveDataMonthReportSearchOperationCompleted(ByVal arg As Object)
            If (Not (Me.FiveDataMonthReportSearchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A new argument object is built for each completion, so a handler can keep it
                ' without a later call overwriting it.
                RaiseEvent FiveDataMonthReportSearchCompleted(Me, New FiveDataMonthReportSearchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SOAPAction and the wrapper element are both named FiveDataMonthReportDelete, and the
        ''' server dispatches on them, so this string must stay in step with the service
        ''' description.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataMonthReportDelete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataMonthReportDelete(ByVal csn As Integer, ByVal monthReportStr As String) As String
            ' The month record goes as one string in monthReportStr. This client neither builds
            ' nor checks its contents and passes it through as given.
            Dim results() As Object = Me.Invoke("FiveDataMonthReportDelete", New Object() {csn, monthReportStr})
            ' The returned string is whatever the service reports for the delete; nothing here
            ' interprets it.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub FiveDataMonthReportDeleteAsync(ByVal csn As Integer, ByVal monthReportStr As String)
            Me.FiveDataMonthReportDeleteAsync(csn, monthReportStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starting a delete this way does not wait for the server, so code that depends on the
        ''' record being gone must run in the FiveDataMonthReportDeleteCompleted handler.
        ''' </summary>
        Public Overloads Sub FiveDataMonthReportDeleteAsync(ByVal csn As Integer, ByVal monthReportStr As String, ByVal userState As Object)
            If (Me.FiveDataMonthReportDeleteOperationCompleted Is Nothing) Then
                Me.FiveDataMonthReportDeleteOperationCompleted = AddressOf Me.OnFiveDataMonthReportDeleteOperationCompleted
            End If
            Me.InvokeAsync("FiveDataMonthReportDelete", New Object() {csn, monthReportStr}, Me.FiveDataMonthReportDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnFiveDataMonthReportDeleteOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the outcome of the delete, including any error, is reported
            ' nowhere.
            If (Not (Me.FiveDataMonthReportDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FiveDataMonthReportDeleteCompleted(Me, New FiveDataMonthReportDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataMonthReportUpdate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataMonthReportUpdate(ByVal csn As Integer, ByVal monthReportStr As String) As String
            ' Same two-value shape as the delete, csn then monthReportStr. Only the operation name
            ' and SOAPAction differ, and they alone select the server action.
            Dim results() As Object = Me.Invoke("FiveDataMonthReportUpdate", New Object() {csn, monthReportStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub FiveDataMonthReportUpdateAsync(ByVal csn As Integer, ByVal monthReportStr As String)
            Me.FiveDataMonthReportUpdateAsync(csn, monthReportStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState may be any object, including Nothing, and affects nothing but what the handler
        ''' receives.
        ''' </summary>
        Public Overloads Sub FiveDataMonthReportUpdateAsync(ByVal csn As Integer, ByVal monthReportStr As String, ByVal userState As Object)
            If (Me.FiveDataMonthReportUpdateOperationCompleted Is Nothing) Then
                Me.FiveDataMonthReportUpdateOperationCompleted = AddressOf Me.OnFiveDataMonthReportUpdateOperationCompleted
            End If
            Me.InvokeAsync("FiveDataMonthReportUpdate", New Object() {csn, monthReportStr}, Me.FiveDataMonthReportUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnFiveDataMonthReportUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.FiveDataMonthReportUpdateCompletedEvent) Is Nothing) Then
                ' The cast relies on the base class passing InvokeCompletedEventArgs to this
                ' callback; any other object would throw InvalidCastException here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FiveDataMonthReportUpdateCompleted(Me, New FiveDataMonthReportUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataMonthReportAdd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataMonthReportAdd(ByVal csn As Integer, ByVal monthReportStr As String) As String
            ' csn travels as an int element, so its range is that of a 32-bit signed Integer, and
            ' monthReportStr travels as a string element.
            Dim results() As Object = Me.Invoke("FiveDataMonthReportAdd", New Object() {csn, monthReportStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub FiveDataMonthReportAddAsync(ByVal csn As Integer, ByVal monthReportStr As String)
            Me.FiveDataMonthReportAddAsync(csn, monthReportStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Add, update and delete for monthly reports each keep their own delegate field and event,
        ''' so handlers attached for one never see completions of another.
        ''' </summary>
        Public Overloads Sub FiveDataMonthReportAddAsync(ByVal csn As Integer, ByVal monthReportStr As String, ByVal userState As Object)
            If (Me.FiveDataMonthReportAddOperationCompleted Is Nothing) Then
                Me.FiveDataMonthReportAddOperationCompleted = AddressOf Me.OnFiveDataMonthReportAddOperationCompleted
            End If
            Me.InvokeAsync("FiveDataMonthReportAdd", New Object() {csn, monthReportStr}, Me.FiveDataMonthReportAddOperationCompleted, userState)
        End Sub
        
        Private Sub OnFiveDataMonthReportAddOperationCompleted(ByVal arg As Object)
            ' Checking the event field first avoids the cast and the allocation when nobody is
            ' listening.
            If (Not (Me.FiveDataMonthReportAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FiveDataMonthReportAddCompleted(Me, New FiveDataMonthReportAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataDailyReportModify", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataDailyReportModify(ByVal csn As Integer, ByVal dailyReportStr As String) As String
            ' dailyReportStr is sent as one opaque string with csn, in the same order as the
            ' parameters.
            Dim results() As Object = Me.Invoke("FiveDataDailyReportModify", New Object() {csn, dailyReportStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub FiveDataDailyReportModifyAsync(ByVal csn As Integer, ByVal dailyReportStr As String)
            Me.FiveDataDailyReportModifyAsync(csn, dailyReportStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Like the other pairs, this overload is the only one that sets the callback field; the
        ''' two-argument form reaches it by forwarding.
        ''' </summary>
        Public Overloads Sub FiveDataDailyReportModifyAsync(ByVal csn As Integer, ByVal dailyReportStr As String, ByVal userState As Object)
            If (Me.FiveDataDailyReportModifyOperationCompleted Is Nothing) Then
                Me.FiveDataDailyReportModifyOperationCompleted = AddressOf Me.OnFiveDataDailyReportModifyOperationCompleted
            End If
            Me.InvokeAsync("FiveDataDailyReportModify", New Object() {csn, dailyReportStr}, Me.FiveDataDailyReportModifyOperationCompleted, userState)
        End Sub
        
        Private Sub OnFiveDataDailyReportModifyOperationCompleted(ByVal arg As Object)
            ' Completions that arrive while no handler is attached are lost, so attach the handler
            ' before starting the call.
            If (Not (Me.FiveDataDailyReportModifyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FiveDataDailyReportModifyCompleted(Me, New FiveDataDailyReportModifyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FiveDataCountReport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FiveDataCountReport(ByVal csn As Integer, ByVal projName As String) As String
            ' Takes projName in place of a record string; the server's reply comes back unchanged
            ' as a string.
            Dim results() As Object = Me.Invoke("FiveDataCountReport", New Object() {csn, projName})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub FiveDataCountReportAsync(ByVal csn As Integer, ByVal projName As String)
            Me.FiveDataCountReportAsync(csn, projName, Nothing)
        End Sub
        
        ''' <summary>
        ''' The count request starts at once and its result can only be read from
        ''' FiveDataCountReportCompleted.
        ''' </summary>
        Public Overloads Sub FiveDataCountReportAsync(ByVal csn As Integer, ByVal projName As String, ByVal userState As Object)
            If (Me.FiveDataCountReportOperationCompleted Is Nothing) Then
                Me.FiveDataCountReportOperationCompleted = AddressOf Me.OnFiveDataCountReportOperationCompleted
            End If
            Me.InvokeAsync("FiveDataCountReport", New Object() {csn, projName}, Me.FiveDataCountReportOperationCompleted, userState)
        End Sub
        
        Private Sub OnFiveDataCountReportOperationCompleted(ByVal arg As Object)
            If (Not (Me.FiveDataCountReportCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent FiveDataCountReportCompleted(Me, New FiveDataCountReportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation has no csn parameter. Its six parameters become six child elements in the
        ''' order declared.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPlanetDataByFivedatanum", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPlanetDataByFivedatanum(ByVal fiveDataNum As String, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isContainsInvalid As Boolean, ByVal statTime As ULong, ByVal endTime As ULong) As String
            ' The Boolean flags are sent as boolean elements and statTime and endTime as unsigned
            ' long elements, so negative bounds cannot be expressed, and nothing here checks that
            ' statTime is below endTime.
            Dim results() As Object = Me.Invoke("GetPlanetDataByFivedatanum", New Object() {fiveDataNum, downloadZero, isReal, isContainsInvalid, statTime, endTime})
            ' As with the other operations, a SOAP fault or transport error is thrown rather than
            ' returned in this string.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetPlanetDataByFivedatanumAsync(ByVal fiveDataNum As String, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isContainsInvalid As Boolean, ByVal statTime As ULong, ByVal endTime As ULong)
            Me.GetPlanetDataByFivedatanumAsync(fiveDataNum, downloadZero, isReal, isContainsInvalid, statTime, endTime, Nothing)
        End Sub
        
        ''' <summary>
        ''' The seven-argument overload carries userState last, after the same six wire values.
        ''' </summary>
        Public Overloads Sub GetPlanetDataByFivedatanumAsync(ByVal fiveDataNum As String, ByVal downloadZero As Boolean, ByVal isReal As Boolean, ByVal isContainsInvalid As Boolean, ByVal statTime As ULong, ByVal endTime As ULong, ByVal userState As Object)
            If (Me.GetPlanetDataByFivedatanumOperationCompleted Is Nothing) Then
                Me.GetPlanetDataByFivedatanumOperationCompleted = AddressOf Me.OnGetPlanetDataByFivedatanumOperationCompleted
            End If
            ' Each Boolean and ULong is boxed into the Object array and keeps its type, so the
            ' serializer writes it with the matching schema type.
            Me.InvokeAsync("GetPlanetDataByFivedatanum", New Object() {fiveDataNum, downloadZero, isReal, isContainsInvalid, statTime, endTime}, Me.GetPlanetDataByFivedatanumOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetPlanetDataByFivedatanumOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPlanetDataByFivedatanumCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event arguments get the raw Results array; reading the string result from it
                ' is left to the argument class.
                RaiseEvent GetPlanetDataByFivedatanumCompleted(Me, New GetPlanetDataByFivedatanumCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter is named StoreID, and with wrapped literal style that exact spelling
        ''' becomes the element name, so renaming it here alone would change what the server
        ''' receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WuLiuStoreQueryByStoreId", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WuLiuStoreQueryByStoreId(ByVal csn As Integer, ByVal StoreID As String) As String
            ' csn comes first and StoreID second, matching the declared order that Invoke relies
            ' on.
            Dim results() As Object = Me.Invoke("WuLiuStoreQueryByStoreId", New Object() {csn, StoreID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub WuLiuStoreQueryByStoreIdAsync(ByVal csn As Integer, ByVal StoreID As String)
            Me.WuLiuStoreQueryByStoreIdAsync(csn, StoreID, Nothing)
        End Sub
        
        Public Overloads Sub WuLiuStoreQueryByStoreIdAsync(ByVal csn As Integer, ByVal StoreID As String, ByVal userState As Object)
            If (Me.WuLiuStoreQueryByStoreIdOperationCompleted Is Nothing) Then
                Me.WuLiuStoreQueryByStoreIdOperationCompleted = AddressOf Me.OnWuLiuStoreQueryByStoreIdOperationCompleted
            End If
            Me.InvokeAsync("WuLiuStoreQueryByStoreId", New Object() {csn, StoreID}, Me.WuLiuStoreQueryByStoreIdOperationCompleted, userState)
        End Sub
        
        Private Sub OnWuLiuStoreQueryByStoreIdOperationCompleted(ByVal arg As Object)
            If (Not (Me.WuLiuStoreQueryByStoreIdCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent WuLiuStoreQueryByStoreIdCompleted(Me, New WuLiuStoreQueryByStoreIdCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WuLiuStoreQueryByStoreIdLike", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WuLiuStoreQueryByStoreIdLike(ByVal csn As Integer, ByVal StoreID As String) As String
            ' Sends the same two values as WuLiuStoreQueryByStoreId; the two differ on the wire
            ' only in operation name and SOAPAction, so any difference in their results comes from
            ' the server.
            Dim results() As Object = Me.Invoke("WuLiuStoreQueryByStoreIdLike", New Object() {csn, StoreID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub WuLiuStoreQueryByStoreIdLikeAsync(ByVal csn As Integer, ByVal StoreID As String)
            Me.WuLiuStoreQueryByStoreIdLikeAsync(csn, StoreID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Shares nothing with the exact-match query: each has its own callback field and event, so
        ''' both may run at once.
        ''' </summary>
        Public Overloads Sub WuLiuStoreQueryByStoreIdLikeAsync(ByVal csn As Integer, ByVal StoreID As String, ByVal userState As Object)
            If (Me.WuLiuStoreQueryByStoreIdLikeOperationCompleted Is Nothing) Then
                Me.WuLiuStoreQueryByStoreIdLikeOperationCompleted = AddressOf Me.OnWuLiuStoreQueryByStoreIdLikeOperationCompleted
            End If
            Me.InvokeAsync("WuLiuStoreQueryByStoreIdLike", New Object() {csn, StoreID}, Me.WuLiuStoreQueryByStoreIdLikeOperationCompleted, userState)
        End Sub
        
        Private Sub OnWuLiuStoreQueryByStoreIdLikeOperationCompleted(ByVal arg As Object)
            If (Not (Me.WuLiuStoreQueryByStoreIdLikeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent WuLiuStoreQueryByStoreIdLikeCompleted(Me, New WuLiuStoreQueryByStoreIdLikeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WuLiuStoreAdd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WuLiuStoreAdd(ByVal csn As Integer, ByVal StoreStr As String) As String
            ' StoreStr carries the whole store record as one string; the server's reply comes back
            ' unchanged.
            Dim results() As Object = Me.Invoke("WuLiuStoreAdd", New Object() {csn, StoreStr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub WuLiuStoreAddAsync(ByVal csn As Integer, ByVal StoreStr As String)
            Me.WuLiuStoreAddAsync(csn, StoreStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' An add started here may still be running when the caller continues, so a later update of
        ''' the same store should wait for WuLiuStoreAddCompleted.
        ''' </summary>
        Public Overloads Sub WuLiuStoreAddAsync(ByVal csn As Integer, ByVal StoreStr As String, ByVal userState As Object)
            If (Me.WuLiuStoreAddOperationCompleted Is Nothing) Then
                Me.WuLiuStoreAddOperationCompleted = AddressOf Me.OnWuLiuStoreAddOperationCompleted
            End If
            Me.InvokeAsync("WuLiuStoreAdd", New Object() {csn, StoreStr}, Me.WuLiuStoreAddOperationCompleted, userState)
        End Sub
        
        Private Sub OnWuLiuStoreAddOperationCompleted(ByVal arg As Object)
            If (Not (Me.WuLiuStoreAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent WuLiuStoreAddCompleted(Me, New WuLiuStoreAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter is spelled Storetr, and that spelling is the element name sent, so
        ''' renaming it here alone would change the element the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WuLiuStoreUpdate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WuLiuStoreUpdate(ByVal csn As Integer, ByVal Storetr As String) As String
            ' Storetr goes as the second element after csn, exactly as declared.
            Dim results() As Object = Me.Invoke("WuLiuStoreUpdate", New Object() {csn, Storetr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub WuLiuStoreUpdateAsync(ByVal csn As Integer, ByVal Storetr As String)
            Me.WuLiuStoreUpdateAsync(csn, Storetr, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState travels only inside this client and is returned in WuLiuStoreUpdateCompleted.
        ''' </summary>
        Public Overloads Sub WuLiuStoreUpdateAsync(ByVal csn As Integer, ByVal Storetr As String, ByVal userState As Object)
            If (Me.WuLiuStoreUpdateOperationCompleted Is Nothing) Then
                Me.WuLiuStoreUpdateOperationCompleted = AddressOf Me.OnWuLiuStoreUpdateOperationCompleted
            End If
            Me.InvokeAsync("WuLiuStoreUpdate", New Object() {csn, Storetr}, Me.WuLiuStoreUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnWuLiuStoreUpdateOperationCompleted(ByVal arg As Object)
            ' No handler means the update result and any error are discarded.
            If (Not (Me.WuLiuStoreUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent WuLiuStoreUpdateCompleted(Me, New WuLiuStoreUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Uses the same Storetr element name as the update, so both calls send the record under
        ''' one element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WuLiuStoreDelete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WuLiuStoreDelete(ByVal csn As Integer, ByVal Storetr As String) As String
            ' Invoke throws on a SOAP fault, so a failed delete never returns a string here.
            Dim results() As Object = Me.Invoke("WuLiuStoreDelete", New Object() {csn, Storetr})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub WuLiuStoreDeleteAsync(ByVal csn As Integer, ByVal Storetr As String)
            Me.WuLiuStoreDeleteAsync(csn, Storetr, Nothing)
        End Sub
        
        ''' <summary>
        ''' The first call creates the delegate; every later delete reuses it.
        ''' </summary>
        Public Overloads Sub WuLiuStoreDeleteAsync(ByVal csn As Integer, ByVal Storetr As String, ByVal userState As Object)
            If (Me.WuLiuStoreDeleteOperationCompleted Is Nothing) Then
                Me.WuLiuStoreDeleteOperationCompleted = AddressOf Me.OnWuLiuStoreDeleteOperationCompleted
            End If
            Me.InvokeAsync("WuLiuStoreDelete", New Object() {csn, Storetr}, Me.WuLiuStoreDeleteOperationCompleted, userState)
        End Sub
        
        Private Sub OnWuLiuStoreDeleteOperationCompleted(ByVal arg As Object)
            ' Reports cancelled and failed deletes too, flagged through Cancelled and Error.
            If (Not (Me.WuLiuStoreDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent WuLiuStoreDeleteCompleted(Me, New WuLiuStoreDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Vendor lookup follows the same wire pattern, with vendorID as the second element after
        ''' csn.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WuLiuVendorsQueryByVendorId", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WuLiuVendorsQueryByVendorId(ByVal csn As Integer, ByVal vendorID As String) As String
            ' The two values are matched to csn and vendorID by position.
            Dim results() As Object = Me.Invoke("WuLiuVendorsQueryByVendorId", New Object() {csn, vendorID})
            ' Gives back the first result cast to String, which is Nothing when the response
            ' carries no value.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Overload without a user state for the asynchronous vendor lookup.
        ''' </summary>
        Public Overloads Sub WuLiuVendorsQueryByVendorIdAsync(ByVal csn As Integer, ByVal vendorID As String)
            ' Forwards with Nothing as userState, so the completion of this call carries no state
            ' to tell it apart from other vendor lookups.
            Me.WuLiuVendorsQueryByVendorIdAsync(csn, vendorID, Nothing)
        End Sub
        
    End Class
    
End Namespace
