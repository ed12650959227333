' Wraps a remote SOAP service for taxi call records, taxi voice call records and taxi company
' info, offering each operation as a blocking call and as an event-based asynchronous call. The
' blocking form passes the operation name and an argument array to the inherited Invoke and
' returns the first reply element as a String. The asynchronous form stores a completion callback
' in a per-operation field on first use, hands it to InvokeAsync with an optional caller token,
' and that callback wraps the outcome in a typed event-args object and raises the matching
' Completed event. Each argument array must follow the order of the method's own parameters,
' because the proxy matches the array to them by position.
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
        ''' The attribute ties this method to its SOAP action; with literal use and wrapped style,
        ''' csn and urlStr travel as child elements of one request element named after the
        ''' operation, so renaming a parameter renames the element sent to the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/BatchZenriRenEntireReportImport", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BatchZenriRenEntireReportImport(ByVal csn As Integer, ByVal urlStr As String) As String
            ' Invoke blocks the calling thread until the reply arrives, and finds this operation's
            ' SOAP metadata by the name string, which must equal this method's own name; a server
            ' fault is thrown here as a SoapException instead of being returned.
            Dim results() As Object = Me.Invoke("BatchZenriRenEntireReportImport", New Object() {csn, urlStr})
            ' The reply array holds the return value at index 0 followed by any out values; with
            ' no out parameters index 0 is the only element, and a nil reply value converts to
            ' Nothing rather than throwing.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Delegates to the full overload with a Nothing token, so the Completed event for this
        ''' call reports Nothing as its UserState.
        ''' </summary>
        Public Overloads Sub BatchZenriRenEntireReportImportAsync(ByVal csn As Integer, ByVal urlStr As String)
            Me.BatchZenriRenEntireReportImportAsync(csn, urlStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the request and returns at once; the result arrives only through the
        ''' BatchZenriRenEntireReportImportCompleted event, so handlers must be attached before
        ''' calling or the reply is lost.
        ''' </summary>
        Public Overloads Sub BatchZenriRenEntireReportImportAsync(ByVal csn As Integer, ByVal urlStr As String, ByVal userState As Object)
            ' The callback delegate is built once per instance and reused by every later
            ' asynchronous call of this operation, so repeated calls do not allocate a new
            ' delegate.
            If (Me.BatchZenriRenEntireReportImportOperationCompleted Is Nothing) Then
                Me.BatchZenriRenEntireReportImportOperationCompleted = AddressOf Me.OnBatchZenriRenEntireReportImportOperationCompleted
            End If
            ' The token in userState comes back unchanged in the event args, which is the only way
            ' a caller can tell apart several outstanding calls of this operation.
            Me.InvokeAsync("BatchZenriRenEntireReportImport", New Object() {csn, urlStr}, Me.BatchZenriRenEntireReportImportOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the asynchronous request finishes, whether it succeeded, failed or was
        ''' cancelled; arg is the completion state produced by the protocol base class.
        ''' </summary>
        Private Sub OnBatchZenriRenEntireReportImportOperationCompleted(ByVal arg As Object)
            ' The compiler-generated backing field of the event is Nothing when no handler is
            ' attached; in that case the result and any error are discarded silently.
            If (Not (Me.BatchZenriRenEntireReportImportCompletedEvent) Is Nothing) Then
                ' The cast holds because InvokeAsync always reports completion with
                ' InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error and Cancelled are forwarded as is, so a failed call still raises
                ' the event and the handler must check Error before reading the result.
                RaiseEvent BatchZenriRenEntireReportImportCompleted(Me, New BatchZenriRenEntireReportImportCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' startTime and endTime are ULong, so they serialize as unsigned 64-bit XML values; a
        ''' negative time cannot be expressed, and any conversion from signed values is up to the
        ''' caller.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxiCallRecordByCsnDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTaxiCallRecordByCsnDate(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong) As String
            ' The array order csn, startTime, endTime must match the parameter order; for example
            ' csn 5, startTime 100, endTime 200 sends those three elements in that order, and the
            ' client makes no check that startTime is not after endTime.
            Dim results() As Object = Me.Invoke("GetTaxiCallRecordByCsnDate", New Object() {csn, startTime, endTime})
            ' The records come back as a single String whose format is defined by the server, not
            ' parsed here.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Same as the full overload with a Nothing token.
        ''' </summary>
        Public Overloads Sub GetTaxiCallRecordByCsnDateAsync(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong)
            Me.GetTaxiCallRecordByCsnDateAsync(csn, startTime, endTime, Nothing)
        End Sub
        
        ''' <summary>
        ''' Like the other asynchronous starters, the completion field is filled on first use; if a
        ''' subclass or other code sets it earlier, that delegate is used instead of
        ''' OnGetTaxiCallRecordByCsnDateOperationCompleted.
        ''' </summary>
        Public Overloads Sub GetTaxiCallRecordByCsnDateAsync(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal userState As Object)
            If (Me.GetTaxiCallRecordByCsnDateOperationCompleted Is Nothing) Then
                Me.GetTaxiCallRecordByCsnDateOperationCompleted = AddressOf Me.OnGetTaxiCallRecordByCsnDateOperationCompleted
            End If
            Me.InvokeAsync("GetTaxiCallRecordByCsnDate", New Object() {csn, startTime, endTime}, Me.GetTaxiCallRecordByCsnDateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetTaxiCallRecordByCsnDateCompleted only when a handler is attached, passing
        ''' along the outcome of the request.
        ''' </summary>
        Private Sub OnGetTaxiCallRecordByCsnDateOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTaxiCallRecordByCsnDateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args object receives the raw results array, so the String reply is
                ' still at index 0 inside it.
                RaiseEvent GetTaxiCallRecordByCsnDateCompleted(Me, New GetTaxiCallRecordByCsnDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Wrapped literal binding: csn and ctcrStr become child elements named exactly after these
        ''' parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteTaxiCallRecordBySn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteTaxiCallRecordBySn(ByVal csn As Integer, ByVal ctcrStr As String) As String
            ' ctcrStr is sent as an opaque String; whatever records it identifies and how they are
            ' encoded is decided by the server, and an empty or Nothing value is passed through
            ' unchecked.
            Dim results() As Object = Me.Invoke("DeleteTaxiCallRecordBySn", New Object() {csn, ctcrStr})
            ' The server's reply to the delete comes back as a String; the client does not
            ' interpret it, so callers must inspect it to learn the outcome.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token.
        ''' </summary>
        Public Overloads Sub DeleteTaxiCallRecordBySnAsync(ByVal csn As Integer, ByVal ctcrStr As String)
            Me.DeleteTaxiCallRecordBySnAsync(csn, ctcrStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking delete; completion is reported through DeleteTaxiCallRecordBySnCompleted.
        ''' </summary>
        Public Overloads Sub DeleteTaxiCallRecordBySnAsync(ByVal csn As Integer, ByVal ctcrStr As String, ByVal userState As Object)
            If (Me.DeleteTaxiCallRecordBySnOperationCompleted Is Nothing) Then
                Me.DeleteTaxiCallRecordBySnOperationCompleted = AddressOf Me.OnDeleteTaxiCallRecordBySnOperationCompleted
            End If
            Me.InvokeAsync("DeleteTaxiCallRecordBySn", New Object() {csn, ctcrStr}, Me.DeleteTaxiCallRecordBySnOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the generic completion state into DeleteTaxiCallRecordBySnCompletedEventArgs
        ''' and raises the event if anyone listens.
        ''' </summary>
        Private Sub OnDeleteTaxiCallRecordBySnOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteTaxiCallRecordBySnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteTaxiCallRecordBySnCompleted(Me, New DeleteTaxiCallRecordBySnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same two-argument shape as the delete and add operations, sent under its own SOAP
        ''' action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateTaxiCallRecordBySn", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateTaxiCallRecordBySn(ByVal csn As Integer, ByVal ctcrStr As String) As String
            ' Sends csn and ctcrStr unchanged; the client does not validate or split ctcrStr
            ' before the call.
            Dim results() As Object = Me.Invoke("UpdateTaxiCallRecordBySn", New Object() {csn, ctcrStr})
            ' Returns the server's reply String as is, or Nothing if the reply element is nil.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token.
        ''' </summary>
        Public Overloads Sub UpdateTaxiCallRecordBySnAsync(ByVal csn As Integer, ByVal ctcrStr As String)
            Me.UpdateTaxiCallRecordBySnAsync(csn, ctcrStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking update; the caller learns the outcome only through
        ''' UpdateTaxiCallRecordBySnCompleted.
        ''' </summary>
        Public Overloads Sub UpdateTaxiCallRecordBySnAsync(ByVal csn As Integer, ByVal ctcrStr As String, ByVal userState As Object)
            If (Me.UpdateTaxiCallRecordBySnOperationCompleted Is Nothing) Then
                Me.UpdateTaxiCallRecordBySnOperationCompleted = AddressOf Me.OnUpdateTaxiCallRecordBySnOperationCompleted
            End If
            Me.InvokeAsync("UpdateTaxiCallRecordBySn", New Object() {csn, ctcrStr}, Me.UpdateTaxiCallRecordBySnOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises UpdateTaxiCallRecordBySnCompleted with the results, error, cancel flag and token
        ''' of the finished request.
        ''' </summary>
        Private Sub OnUpdateTaxiCallRecordBySnOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateTaxiCallRecordBySnCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateTaxiCallRecordBySnCompleted(Me, New UpdateTaxiCallRecordBySnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Action and namespaces for the add operation; the argument shape is again csn then
        ''' ctcrStr.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddTaxiCallRecord", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddTaxiCallRecord(ByVal csn As Integer, ByVal ctcrStr As String) As String
            ' Blocks until the server answers; network or server errors are thrown as exceptions,
            ' not folded into the returned String.
            Dim results() As Object = Me.Invoke("AddTaxiCallRecord", New Object() {csn, ctcrStr})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token.
        ''' </summary>
        Public Overloads Sub AddTaxiCallRecordAsync(ByVal csn As Integer, ByVal ctcrStr As String)
            Me.AddTaxiCallRecordAsync(csn, ctcrStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking add; completion is reported through AddTaxiCallRecordCompleted.
        ''' </summary>
        Public Overloads Sub AddTaxiCallRecordAsync(ByVal csn As Integer, ByVal ctcrStr As String, ByVal userState As Object)
            If (Me.AddTaxiCallRecordOperationCompleted Is Nothing) Then
                Me.AddTaxiCallRecordOperationCompleted = AddressOf Me.OnAddTaxiCallRecordOperationCompleted
            End If
            Me.InvokeAsync("AddTaxiCallRecord", New Object() {csn, ctcrStr}, Me.AddTaxiCallRecordOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the add outcome to AddTaxiCallRecordCompleted handlers; with no handler
        ''' attached the outcome is dropped.
        ''' </summary>
        Private Sub OnAddTaxiCallRecordOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddTaxiCallRecordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddTaxiCallRecordCompleted(Me, New AddTaxiCallRecordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Adds a vnoList filter to the time-range voice record query; it is a single String, so
        ''' any list structure inside it is a convention between caller and server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxiVoiceCallRecordByDateVno", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTaxiVoiceCallRecordByDateVno(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vnoList As String) As String
            ' Four arguments in parameter order: csn, startTime, endTime, vnoList; dropping or
            ' reordering one would put values into the wrong request elements.
            Dim results() As Object = Me.Invoke("GetTaxiVoiceCallRecordByDateVno", New Object() {csn, startTime, endTime, vnoList})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token.
        ''' </summary>
        Public Overloads Sub GetTaxiVoiceCallRecordByDateVnoAsync(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vnoList As String)
            Me.GetTaxiVoiceCallRecordByDateVnoAsync(csn, startTime, endTime, vnoList, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking form of the vnoList-filtered voice record query.
        ''' </summary>
        Public Overloads Sub GetTaxiVoiceCallRecordByDateVnoAsync(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal vnoList As String, ByVal userState As Object)
            If (Me.GetTaxiVoiceCallRecordByDateVnoOperationCompleted Is Nothing) Then
                Me.GetTaxiVoiceCallRecordByDateVnoOperationCompleted = AddressOf Me.OnGetTaxiVoiceCallRecordByDateVnoOperationCompleted
            End If
            ' The same four-element array as the blocking call is built for the asynchronous
            ' request, keeping both forms consistent.
            Me.InvokeAsync("GetTaxiVoiceCallRecordByDateVno", New Object() {csn, startTime, endTime, vnoList}, Me.GetTaxiVoiceCallRecordByDateVnoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetTaxiVoiceCallRecordByDateVnoCompleted with the finished request's outcome when
        ''' a handler is attached.
        ''' </summary>
        Private Sub OnGetTaxiVoiceCallRecordByDateVnoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTaxiVoiceCallRecordByDateVnoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTaxiVoiceCallRecordByDateVnoCompleted(Me, New GetTaxiVoiceCallRecordByDateVnoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same time-range voice record query as the vnoList variant, but filtered by a single tid
        ''' String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxiVoiceCallRecordByDateTid", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTaxiVoiceCallRecordByDateTid(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal tid As String) As String
            ' Array order csn, startTime, endTime, tid must follow the parameter list.
            Dim results() As Object = Me.Invoke("GetTaxiVoiceCallRecordByDateTid", New Object() {csn, startTime, endTime, tid})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token.
        ''' </summary>
        Public Overloads Sub GetTaxiVoiceCallRecordByDateTidAsync(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal tid As String)
            Me.GetTaxiVoiceCallRecordByDateTidAsync(csn, startTime, endTime, tid, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking form of the tid-filtered query, reporting through
        ''' GetTaxiVoiceCallRecordByDateTidCompleted.
        ''' </summary>
        Public Overloads Sub GetTaxiVoiceCallRecordByDateTidAsync(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal tid As String, ByVal userState As Object)
            If (Me.GetTaxiVoiceCallRecordByDateTidOperationCompleted Is Nothing) Then
                Me.GetTaxiVoiceCallRecordByDateTidOperationCompleted = AddressOf Me.OnGetTaxiVoiceCallRecordByDateTidOperationCompleted
            End If
            Me.InvokeAsync("GetTaxiVoiceCallRecordByDateTid", New Object() {csn, startTime, endTime, tid}, Me.GetTaxiVoiceCallRecordByDateTidOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the tid query outcome to its Completed handlers, including errors and
        ''' cancellation.
        ''' </summary>
        Private Sub OnGetTaxiVoiceCallRecordByDateTidOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTaxiVoiceCallRecordByDateTidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTaxiVoiceCallRecordByDateTidCompleted(Me, New GetTaxiVoiceCallRecordByDateTidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Voice record query filtered by callPhone, sent as a String so leading zeros or symbols
        ''' in a phone number are kept.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxiVoiceCallRecordByDateCallPhone", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTaxiVoiceCallRecordByDateCallPhone(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal callPhone As String) As String
            ' Array order csn, startTime, endTime, callPhone must follow the parameter list.
            Dim results() As Object = Me.Invoke("GetTaxiVoiceCallRecordByDateCallPhone", New Object() {csn, startTime, endTime, callPhone})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token.
        ''' </summary>
        Public Overloads Sub GetTaxiVoiceCallRecordByDateCallPhoneAsync(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal callPhone As String)
            Me.GetTaxiVoiceCallRecordByDateCallPhoneAsync(csn, startTime, endTime, callPhone, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking form of the callPhone-filtered query.
        ''' </summary>
        Public Overloads Sub GetTaxiVoiceCallRecordByDateCallPhoneAsync(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal callPhone As String, ByVal userState As Object)
            If (Me.GetTaxiVoiceCallRecordByDateCallPhoneOperationCompleted Is Nothing) Then
                Me.GetTaxiVoiceCallRecordByDateCallPhoneOperationCompleted = AddressOf Me.OnGetTaxiVoiceCallRecordByDateCallPhoneOperationCompleted
            End If
            Me.InvokeAsync("GetTaxiVoiceCallRecordByDateCallPhone", New Object() {csn, startTime, endTime, callPhone}, Me.GetTaxiVoiceCallRecordByDateCallPhoneOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetTaxiVoiceCallRecordByDateCallPhoneCompleted with the outcome when a handler is
        ''' attached.
        ''' </summary>
        Private Sub OnGetTaxiVoiceCallRecordByDateCallPhoneOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTaxiVoiceCallRecordByDateCallPhoneCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTaxiVoiceCallRecordByDateCallPhoneCompleted(Me, New GetTaxiVoiceCallRecordByDateCallPhoneCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unfiltered voice record query: only csn and the time range are sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTaxiVoiceCallRecordByDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTaxiVoiceCallRecordByDate(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong) As String
            ' Three arguments, matching the three parameters in order.
            Dim results() As Object = Me.Invoke("GetTaxiVoiceCallRecordByDate", New Object() {csn, startTime, endTime})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token.
        ''' </summary>
        Public Overloads Sub GetTaxiVoiceCallRecordByDateAsync(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong)
            Me.GetTaxiVoiceCallRecordByDateAsync(csn, startTime, endTime, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking form of the unfiltered voice record query.
        ''' </summary>
        Public Overloads Sub GetTaxiVoiceCallRecordByDateAsync(ByVal csn As Integer, ByVal startTime As ULong, ByVal endTime As ULong, ByVal userState As Object)
            If (Me.GetTaxiVoiceCallRecordByDateOperationCompleted Is Nothing) Then
                Me.GetTaxiVoiceCallRecordByDateOperationCompleted = AddressOf Me.OnGetTaxiVoiceCallRecordByDateOperationCompleted
            End If
            Me.InvokeAsync("GetTaxiVoiceCallRecordByDate", New Object() {csn, startTime, endTime}, Me.GetTaxiVoiceCallRecordByDateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetTaxiVoiceCallRecordByDateCompleted with the outcome when a handler is
        ''' attached.
        ''' </summary>
        Private Sub OnGetTaxiVoiceCallRecordByDateOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTaxiVoiceCallRecordByDateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTaxiVoiceCallRecordByDateCompleted(Me, New GetTaxiVoiceCallRecordByDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Company list operation whose only input is csn.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiCompanyInfoSearchList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiCompanyInfoSearchList(ByVal csn As Integer) As String
            ' A one-element array still has to be passed, since Invoke always takes the arguments
            ' as an array.
            Dim results() As Object = Me.Invoke("TaxiCompanyInfoSearchList", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token.
        ''' </summary>
        Public Overloads Sub TaxiCompanyInfoSearchListAsync(ByVal csn As Integer)
            Me.TaxiCompanyInfoSearchListAsync(csn, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking company list request, reporting through TaxiCompanyInfoSearchListCompleted.
        ''' </summary>
        Public Overloads Sub TaxiCompanyInfoSearchListAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.TaxiCompanyInfoSearchListOperationCompleted Is Nothing) Then
                Me.TaxiCompanyInfoSearchListOperationCompleted = AddressOf Me.OnTaxiCompanyInfoSearchListOperationCompleted
            End If
            Me.InvokeAsync("TaxiCompanyInfoSearchList", New Object() {csn}, Me.TaxiCompanyInfoSearchListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises TaxiCompanyInfoSearchListCompleted with the outcome when a handler is attached.
        ''' </summary>
        Private Sub OnTaxiCompanyInfoSearchListOperationCompleted(ByVal arg As Object)
            If (Not (Me.TaxiCompanyInfoSearchListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiCompanyInfoSearchListCompleted(Me, New TaxiCompanyInfoSearchListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Company query with the same single csn input as the list operation but a separate SOAP
        ''' action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiCompanyInfoQuery", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiCompanyInfoQuery(ByVal csn As Integer) As String
            ' Only csn is sent; the shape of the returned String is set by the server.
            Dim results() As Object = Me.Invoke("TaxiCompanyInfoQuery", New Object() {csn})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token.
        ''' </summary>
        Public Overloads Sub TaxiCompanyInfoQueryAsync(ByVal csn As Integer)
            Me.TaxiCompanyInfoQueryAsync(csn, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking company query, reporting through TaxiCompanyInfoQueryCompleted.
        ''' </summary>
        Public Overloads Sub TaxiCompanyInfoQueryAsync(ByVal csn As Integer, ByVal userState As Object)
            If (Me.TaxiCompanyInfoQueryOperationCompleted Is Nothing) Then
                Me.TaxiCompanyInfoQueryOperationCompleted = AddressOf Me.OnTaxiCompanyInfoQueryOperationCompleted
            End If
            Me.InvokeAsync("TaxiCompanyInfoQuery", New Object() {csn}, Me.TaxiCompanyInfoQueryOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises TaxiCompanyInfoQueryCompleted with the outcome when a handler is attached.
        ''' </summary>
        Private Sub OnTaxiCompanyInfoQueryOperationCompleted(ByVal arg As Object)
            If (Not (Me.TaxiCompanyInfoQueryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiCompanyInfoQueryCompleted(Me, New TaxiCompanyInfoQueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Company delete operation taking csn and a ctcrStr String, the same shape as the call
        ''' record delete.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiCompanyInfoDelete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiCompanyInfoDelete(ByVal csn As Integer, ByVal ctcrStr As String) As String
            ' ctcrStr is passed through untouched; which companies it selects is decided by the
            ' server.
            Dim results() As Object = Me.Invoke("TaxiCompanyInfoDelete", New Object() {csn, ctcrStr})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token.
        ''' </summary>
        Public Overloads Sub TaxiCompanyInfoDeleteAsync(ByVal csn As Integer, ByVal ctcrStr As String)
            Me.TaxiCompanyInfoDeleteAsync(csn, ctcrStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking company delete, reporting through TaxiCompanyInfoDeleteCompleted.
        ''' </summary>
        Public Overloads Sub TaxiCompanyInfoDeleteAsync(ByVal csn As Integer, ByVal ctcrStr As String, ByVal userState As Object)
            If (Me.TaxiCompanyInfoDeleteOperationCompleted Is Nothing) Then
                Me.TaxiCompanyInfoDeleteOperationCompleted = AddressOf Me.OnTaxiCompanyInfoDeleteOperationCompleted
            End If
            Me.InvokeAsync("TaxiCompanyInfoDelete", New Object() {csn, ctcrStr}, Me.TaxiCompanyInfoDeleteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises TaxiCompanyInfoDeleteCompleted with the outcome when a handler is attached.
        ''' </summary>
        Private Sub OnTaxiCompanyInfoDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.TaxiCompanyInfoDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TaxiCompanyInfoDeleteCompleted(Me, New TaxiCompanyInfoDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Company update operation taking csn and a ctcrStr String.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TaxiCompanyInfoUpdate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TaxiCompanyInfoUpdate(ByVal csn As Integer, ByVal ctcrStr As String) As String
            ' Blocks until the server answers and returns its reply String as is.
            Dim results() As Object = Me.Invoke("TaxiCompanyInfoUpdate", New Object() {csn, ctcrStr})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Forwards with a Nothing token.
        ''' </summary>
        Public Overloads Sub TaxiCompanyInfoUpdateAsync(ByVal csn As Integer, ByVal ctcrStr As String)
            Me.TaxiCompanyInfoUpdateAsync(csn, ctcrStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking company update; the completion callback is cached in its field on first use
        ''' like the other operations.
        ''' </summary>
        Public Overloads Sub TaxiCompanyInfoUpdateAsync(ByVal csn As Integer, ByVal ctcrStr As String, ByVal userState As Object)
            If (Me.TaxiCompanyInfoUpdateOperationCompleted Is Nothing) Then
                Me.TaxiCompanyInfoUpdateOperationCompleted = AddressOf Me.OnTaxiCompanyInfoUpdateOperationCompleted
            End If
            ' The reply for this call is delivered through the callback stored in
            ' TaxiCompanyInfoUpdateOperationCompleted, together with the caller's token.
            Me.InvokeAsync("TaxiCompanyInfoUpdate", New Object() {csn, ctcrStr}, Me.TaxiCompanyInfoUpdateOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
