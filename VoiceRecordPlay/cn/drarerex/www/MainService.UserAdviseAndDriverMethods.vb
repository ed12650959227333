' Calls thirteen operations of a remote SOAP web service, each through the same trio: a blocking
' function, two ...Async overloads and a private completion handler. The blocking function packs
' its arguments into an Object array in signature order, passes it to the base class's Invoke and
' casts the first reply value to String. The short Async overload forwards Nothing as userState to
' the long one. The long one creates the operation's callback delegate on first use, stores it in
' a field and starts InvokeAsync. When the reply arrives, the base class calls the handler, which
' raises the matching Completed event only when a handler is attached.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace cn.drarerex.www
    
    Partial Public Class MainService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The action string and the request and response namespaces must match the service
        ''' contract, or the server will not route the call. Literal use with the Wrapped style
        ''' sends each parameter as a child element inside one wrapper element named after the
        ''' operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HistoryRoadinfoQueryAdviseByDepDes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HistoryRoadinfoQueryAdviseByDepDes(ByVal csn As Integer, ByVal departureName As String, ByVal destinationsName As String) As String
            ' Invoke finds this method by the name passed as its first argument, so that string
            ' must stay equal to the method's own name. Invoke maps array entries to parameters by
            ' position, so the array order must follow the signature: csn, then departureName,
            ' then destinationsName. The call blocks until the reply arrives or the base class's
            ' Timeout expires, and a SOAP fault arrives as an exception.
            Dim results() As Object = Me.Invoke("HistoryRoadinfoQueryAdviseByDepDes", New Object() {csn, departureName, destinationsName})
            ' results(0) holds the operation's single return value. If the reply carries no value,
            ' CType of Nothing to String yields Nothing rather than throwing, so callers should
            ' check for Nothing before using the text.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passing Nothing as userState makes this overload equivalent to the four-argument one.
        ''' The completion event then reports a UserState of Nothing, so callers cannot tell
        ''' overlapping calls apart by their state.
        ''' </summary>
        Public Overloads Sub HistoryRoadinfoQueryAdviseByDepDesAsync(ByVal csn As Integer, ByVal departureName As String, ByVal destinationsName As String)
            Me.HistoryRoadinfoQueryAdviseByDepDesAsync(csn, departureName, destinationsName, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState travels unchanged to the Completed event's UserState and is the key the base
        ''' class's CancelAsync uses to cancel this particular call.
        ''' </summary>
        Public Overloads Sub HistoryRoadinfoQueryAdviseByDepDesAsync(ByVal csn As Integer, ByVal departureName As String, ByVal destinationsName As String, ByVal userState As Object)
            ' The delegate is built only once, on the first asynchronous call, and the same
            ' instance is reused for every later call of this operation.
            If (Me.HistoryRoadinfoQueryAdviseByDepDesOperationCompleted Is Nothing) Then
                Me.HistoryRoadinfoQueryAdviseByDepDesOperationCompleted = AddressOf Me.OnHistoryRoadinfoQueryAdviseByDepDesOperationCompleted
            End If
            ' Sends the same argument array as the blocking method, in the same order. The method
            ' returns at once, and the stored delegate runs once the reply or an error comes back.
            Me.InvokeAsync("HistoryRoadinfoQueryAdviseByDepDes", New Object() {csn, departureName, destinationsName}, Me.HistoryRoadinfoQueryAdviseByDepDesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class calls this handler with arg set to an InvokeCompletedEventArgs, which
        ''' holds the reply array, any error, the cancelled flag and the caller's userState.
        ''' </summary>
        Private Sub OnHistoryRoadinfoQueryAdviseByDepDesOperationCompleted(ByVal arg As Object)
            ' The hidden backing field of the event is Nothing while no handler is attached.
            ' Checking it first skips the cast and the allocation of the event arguments when
            ' nobody listens.
            If (Not (Me.HistoryRoadinfoQueryAdviseByDepDesCompletedEvent) Is Nothing) Then
                ' The cast succeeds because InvokeAsync always completes with an
                ' InvokeCompletedEventArgs.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed on even when Error is set or the call was cancelled, so
                ' subscribers get the reply, the error and the cancelled flag together in one
                ' object.
                RaiseEvent HistoryRoadinfoQueryAdviseByDepDesCompleted(Me, New HistoryRoadinfoQueryAdviseByDepDesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The same binding as the other operations applies, under this operation's own action
        ''' name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HistoryRoadinfoQueryAdviseForZenriRen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HistoryRoadinfoQueryAdviseForZenriRen(ByVal csn As Integer, ByVal departureName As String, ByVal destinationsName As String, ByVal categoryType As Integer) As String
            ' The array has four entries in signature order, so categoryType is sent last, after
            ' destinationsName. Moving it would send the values under the wrong parameter names.
            Dim results() As Object = Me.Invoke("HistoryRoadinfoQueryAdviseForZenriRen", New Object() {csn, departureName, destinationsName, categoryType})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState to the five-argument form.
        ''' </summary>
        Public Overloads Sub HistoryRoadinfoQueryAdviseForZenriRenAsync(ByVal csn As Integer, ByVal departureName As String, ByVal destinationsName As String, ByVal categoryType As Integer)
            Me.HistoryRoadinfoQueryAdviseForZenriRenAsync(csn, departureName, destinationsName, categoryType, Nothing)
        End Sub
        
        ''' <summary>
        ''' Only the extra categoryType argument distinguishes this from the ByDepDes overload, but
        ''' each operation keeps its own delegate field and its own event.
        ''' </summary>
        Public Overloads Sub HistoryRoadinfoQueryAdviseForZenriRenAsync(ByVal csn As Integer, ByVal departureName As String, ByVal destinationsName As String, ByVal categoryType As Integer, ByVal userState As Object)
            If (Me.HistoryRoadinfoQueryAdviseForZenriRenOperationCompleted Is Nothing) Then
                Me.HistoryRoadinfoQueryAdviseForZenriRenOperationCompleted = AddressOf Me.OnHistoryRoadinfoQueryAdviseForZenriRenOperationCompleted
            End If
            ' The same four-value array as the blocking call is sent, and completion runs through
            ' the lazily stored delegate.
            Me.InvokeAsync("HistoryRoadinfoQueryAdviseForZenriRen", New Object() {csn, departureName, destinationsName, categoryType}, Me.HistoryRoadinfoQueryAdviseForZenriRenOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This handler raises HistoryRoadinfoQueryAdviseForZenriRenCompleted only when a
        ''' subscriber exists, copying all four completion values into the operation's own event
        ''' arguments type.
        ''' </summary>
        Private Sub OnHistoryRoadinfoQueryAdviseForZenriRenOperationCompleted(ByVal arg As Object)
            If (Not (Me.HistoryRoadinfoQueryAdviseForZenriRenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HistoryRoadinfoQueryAdviseForZenriRenCompleted(Me, New HistoryRoadinfoQueryAdviseForZenriRenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action name here differs from both query operations, so the server runs a different
        ''' handler for this call.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HistoryRoadinfoUpdateIsBest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HistoryRoadinfoUpdateIsBest(ByVal csn As Integer, ByVal roadSn As Integer, ByVal isBest As Integer) As String
            ' All three values are Integer. Because Invoke maps entries by position, swapping
            ' roadSn and isBest in this array would compile but send each value under the other
            ' parameter's name.
            Dim results() As Object = Me.Invoke("HistoryRoadinfoUpdateIsBest", New Object() {csn, roadSn, isBest})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState to the four-argument form.
        ''' </summary>
        Public Overloads Sub HistoryRoadinfoUpdateIsBestAsync(ByVal csn As Integer, ByVal roadSn As Integer, ByVal isBest As Integer)
            Me.HistoryRoadinfoUpdateIsBestAsync(csn, roadSn, isBest, Nothing)
        End Sub
        
        ''' <summary>
        ''' The callback delegate is created once and reused, the same as for the query operations.
        ''' </summary>
        Public Overloads Sub HistoryRoadinfoUpdateIsBestAsync(ByVal csn As Integer, ByVal roadSn As Integer, ByVal isBest As Integer, ByVal userState As Object)
            If (Me.HistoryRoadinfoUpdateIsBestOperationCompleted Is Nothing) Then
                Me.HistoryRoadinfoUpdateIsBestOperationCompleted = AddressOf Me.OnHistoryRoadinfoUpdateIsBestOperationCompleted
            End If
            ' The reply string reaches subscribers only through
            ' HistoryRoadinfoUpdateIsBestCompleted. This method itself returns nothing.
            Me.InvokeAsync("HistoryRoadinfoUpdateIsBest", New Object() {csn, roadSn, isBest}, Me.HistoryRoadinfoUpdateIsBestOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' When no handler is attached, the completed reply is dropped without being read.
        ''' </summary>
        Private Sub OnHistoryRoadinfoUpdateIsBestOperationCompleted(ByVal arg As Object)
            If (Not (Me.HistoryRoadinfoUpdateIsBestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HistoryRoadinfoUpdateIsBestCompleted(Me, New HistoryRoadinfoUpdateIsBestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Document-literal wrapped binding is used again, so each of the four parameters becomes a
        ''' named element in the request.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ZipCodeQuery", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ZipCodeQuery(ByVal zipType As Integer, ByVal provinceName As String, ByVal cityName As String, ByVal regionName As String) As String
            ' zipType is an Integer and is sent first, followed by the three name strings in
            ' signature order.
            Dim results() As Object = Me.Invoke("ZipCodeQuery", New Object() {zipType, provinceName, cityName, regionName})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState to the five-argument form.
        ''' </summary>
        Public Overloads Sub ZipCodeQueryAsync(ByVal zipType As Integer, ByVal provinceName As String, ByVal cityName As String, ByVal regionName As String)
            Me.ZipCodeQueryAsync(zipType, provinceName, cityName, regionName, Nothing)
        End Sub
        
        ''' <summary>
        ''' The same lazy set-up of the delegate applies here, and later calls reuse it.
        ''' </summary>
        Public Overloads Sub ZipCodeQueryAsync(ByVal zipType As Integer, ByVal provinceName As String, ByVal cityName As String, ByVal regionName As String, ByVal userState As Object)
            If (Me.ZipCodeQueryOperationCompleted Is Nothing) Then
                Me.ZipCodeQueryOperationCompleted = AddressOf Me.OnZipCodeQueryOperationCompleted
            End If
            ' This call starts the request and returns without waiting for the reply.
            Me.InvokeAsync("ZipCodeQuery", New Object() {zipType, provinceName, cityName, regionName}, Me.ZipCodeQueryOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This handler builds ZipCodeQueryCompletedEventArgs from the completion data only when a
        ''' subscriber is attached.
        ''' </summary>
        Private Sub OnZipCodeQueryOperationCompleted(ByVal arg As Object)
            If (Not (Me.ZipCodeQueryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ZipCodeQueryCompleted(Me, New ZipCodeQueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Parameter names form part of the request elements, so renaming userName, advise or src
        ''' changes what the server receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UserAdviseAdd", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserAdviseAdd(ByVal userName As String, ByVal advise As String, ByVal src As Integer) As String
            ' The array follows signature order: userName, then advise, then the Integer src.
            Dim results() As Object = Me.Invoke("UserAdviseAdd", New Object() {userName, advise, src})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState to the four-argument form.
        ''' </summary>
        Public Overloads Sub UserAdviseAddAsync(ByVal userName As String, ByVal advise As String, ByVal src As Integer)
            Me.UserAdviseAddAsync(userName, advise, src, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate field is assigned on the first call and reused by every later UserAdviseAdd
        ''' request.
        ''' </summary>
        Public Overloads Sub UserAdviseAddAsync(ByVal userName As String, ByVal advise As String, ByVal src As Integer, ByVal userState As Object)
            If (Me.UserAdviseAddOperationCompleted Is Nothing) Then
                Me.UserAdviseAddOperationCompleted = AddressOf Me.OnUserAdviseAddOperationCompleted
            End If
            ' The same three values go to the asynchronous request as to the blocking request.
            Me.InvokeAsync("UserAdviseAdd", New Object() {userName, advise, src}, Me.UserAdviseAddOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' UserAdviseAddCompleted is raised only when it has a subscriber.
        ''' </summary>
        Private Sub OnUserAdviseAddOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserAdviseAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserAdviseAddCompleted(Me, New UserAdviseAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation takes a single string parameter, which is sent as the only child of the
        ''' request wrapper element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UserAdviseQueryByUsername", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserAdviseQueryByUsername(ByVal userName As String) As String
            ' A one-element array is still needed, because Invoke always takes parameters as an
            ' array.
            Dim results() As Object = Me.Invoke("UserAdviseQueryByUsername", New Object() {userName})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState to the two-argument form.
        ''' </summary>
        Public Overloads Sub UserAdviseQueryByUsernameAsync(ByVal userName As String)
            Me.UserAdviseQueryByUsernameAsync(userName, Nothing)
        End Sub
        
        ''' <summary>
        ''' The stored delegate is created here only if an earlier call has not already done so.
        ''' </summary>
        Public Overloads Sub UserAdviseQueryByUsernameAsync(ByVal userName As String, ByVal userState As Object)
            If (Me.UserAdviseQueryByUsernameOperationCompleted Is Nothing) Then
                Me.UserAdviseQueryByUsernameOperationCompleted = AddressOf Me.OnUserAdviseQueryByUsernameOperationCompleted
            End If
            ' The request is sent with the one-element array, and the reply comes back through the
            ' stored delegate.
            Me.InvokeAsync("UserAdviseQueryByUsername", New Object() {userName}, Me.UserAdviseQueryByUsernameOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This handler copies the results, error, cancelled flag and state into
        ''' UserAdviseQueryByUsernameCompletedEventArgs.
        ''' </summary>
        Private Sub OnUserAdviseQueryByUsernameOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserAdviseQueryByUsernameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserAdviseQueryByUsernameCompleted(Me, New UserAdviseQueryByUsernameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The date bounds are plain strings here, so the client applies no date parsing or
        ''' checking before sending them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UserAdviseQueryByDate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserAdviseQueryByDate(ByVal stStr As String, ByVal etStr As String, ByVal src As Integer) As String
            ' stStr and etStr go first and second, then src. Swapping the two strings would send
            ' the range bounds under each other's names.
            Dim results() As Object = Me.Invoke("UserAdviseQueryByDate", New Object() {stStr, etStr, src})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState to the four-argument form.
        ''' </summary>
        Public Overloads Sub UserAdviseQueryByDateAsync(ByVal stStr As String, ByVal etStr As String, ByVal src As Integer)
            Me.UserAdviseQueryByDateAsync(stStr, etStr, src, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate is set up once and reused, like the other operations.
        ''' </summary>
        Public Overloads Sub UserAdviseQueryByDateAsync(ByVal stStr As String, ByVal etStr As String, ByVal src As Integer, ByVal userState As Object)
            If (Me.UserAdviseQueryByDateOperationCompleted Is Nothing) Then
                Me.UserAdviseQueryByDateOperationCompleted = AddressOf Me.OnUserAdviseQueryByDateOperationCompleted
            End If
            ' This starts the request asynchronously with the same three values.
            Me.InvokeAsync("UserAdviseQueryByDate", New Object() {stStr, etStr, src}, Me.UserAdviseQueryByDateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This handler raises UserAdviseQueryByDateCompleted only when the event has a subscriber.
        ''' </summary>
        Private Sub OnUserAdviseQueryByDateOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserAdviseQueryByDateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserAdviseQueryByDateCompleted(Me, New UserAdviseQueryByDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Seven parameters are sent. The ULong times serialize as unsigned long values, and the
        ''' three Boolean flags serialize as boolean elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPlanetDataExport2Excel", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPlanetDataExport2Excel(ByVal centersn As Integer, ByVal vsnListStr As String, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean) As String
            ' All seven values must keep signature order. In particular, the three Boolean flags
            ' sit next to each other, and misordering them would compile but send each flag under
            ' another's name.
            Dim results() As Object = Me.Invoke("GetPlanetDataExport2Excel", New Object() {centersn, vsnListStr, statTime, endTime, downloadZero, isTidLogin, isContainsInvalid})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState to the eight-argument form.
        ''' </summary>
        Public Overloads Sub GetPlanetDataExport2ExcelAsync(ByVal centersn As Integer, ByVal vsnListStr As String, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean)
            Me.GetPlanetDataExport2ExcelAsync(centersn, vsnListStr, statTime, endTime, downloadZero, isTidLogin, isContainsInvalid, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate field is created only on the first asynchronous export request.
        ''' </summary>
        Public Overloads Sub GetPlanetDataExport2ExcelAsync(ByVal centersn As Integer, ByVal vsnListStr As String, ByVal statTime As ULong, ByVal endTime As ULong, ByVal downloadZero As Boolean, ByVal isTidLogin As Boolean, ByVal isContainsInvalid As Boolean, ByVal userState As Object)
            If (Me.GetPlanetDataExport2ExcelOperationCompleted Is Nothing) Then
                Me.GetPlanetDataExport2ExcelOperationCompleted = AddressOf Me.OnGetPlanetDataExport2ExcelOperationCompleted
            End If
            ' The argument array matches the blocking call entry for entry.
            Me.InvokeAsync("GetPlanetDataExport2Excel", New Object() {centersn, vsnListStr, statTime, endTime, downloadZero, isTidLogin, isContainsInvalid}, Me.GetPlanetDataExport2ExcelOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' When no subscriber is attached, the export reply is discarded.
        ''' </summary>
        Private Sub OnGetPlanetDataExport2ExcelOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPlanetDataExport2ExcelCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPlanetDataExport2ExcelCompleted(Me, New GetPlanetDataExport2ExcelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' UpdateDriver has the same signature as DeleteDriverVehicle, DeleteDriver and AddDriver,
        ''' so only the action name and the Invoke string tell these calls apart.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateDriver", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateDriver(ByVal csn As Integer, ByVal cdStr As String) As String
            ' A copy-paste change to the operation name string here would silently run a different
            ' driver operation with the same arguments.
            Dim results() As Object = Me.Invoke("UpdateDriver", New Object() {csn, cdStr})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState to the three-argument form.
        ''' </summary>
        Public Overloads Sub UpdateDriverAsync(ByVal csn As Integer, ByVal cdStr As String)
            Me.UpdateDriverAsync(csn, cdStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate is created once and reused for later UpdateDriver requests.
        ''' </summary>
        Public Overloads Sub UpdateDriverAsync(ByVal csn As Integer, ByVal cdStr As String, ByVal userState As Object)
            If (Me.UpdateDriverOperationCompleted Is Nothing) Then
                Me.UpdateDriverOperationCompleted = AddressOf Me.OnUpdateDriverOperationCompleted
            End If
            ' This starts the update without blocking the caller.
            Me.InvokeAsync("UpdateDriver", New Object() {csn, cdStr}, Me.UpdateDriverOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This handler raises UpdateDriverCompleted only when a handler is attached.
        ''' </summary>
        Private Sub OnUpdateDriverOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateDriverCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateDriverCompleted(Me, New UpdateDriverCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action name, the Invoke string and the method name must all match for this
        ''' operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteDriverVehicle", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteDriverVehicle(ByVal csn As Integer, ByVal cdStr As String) As String
            ' The values are sent in signature order: csn first, then cdStr.
            Dim results() As Object = Me.Invoke("DeleteDriverVehicle", New Object() {csn, cdStr})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState to the three-argument form.
        ''' </summary>
        Public Overloads Sub DeleteDriverVehicleAsync(ByVal csn As Integer, ByVal cdStr As String)
            Me.DeleteDriverVehicleAsync(csn, cdStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate is created on first use and stored for reuse.
        ''' </summary>
        Public Overloads Sub DeleteDriverVehicleAsync(ByVal csn As Integer, ByVal cdStr As String, ByVal userState As Object)
            If (Me.DeleteDriverVehicleOperationCompleted Is Nothing) Then
                Me.DeleteDriverVehicleOperationCompleted = AddressOf Me.OnDeleteDriverVehicleOperationCompleted
            End If
            ' This sends the request asynchronously with the same two values.
            Me.InvokeAsync("DeleteDriverVehicle", New Object() {csn, cdStr}, Me.DeleteDriverVehicleOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This handler copies the completion data into DeleteDriverVehicleCompletedEventArgs for
        ''' subscribers.
        ''' </summary>
        Private Sub OnDeleteDriverVehicleOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteDriverVehicleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteDriverVehicleCompleted(Me, New DeleteDriverVehicleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The binding is the same as for the other driver operations, under a different action
        ''' name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteDriver", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteDriver(ByVal csn As Integer, ByVal cdStr As String) As String
            ' The method name is passed to Invoke, which picks up this method's attribute and
            ' parameter metadata by that name.
            Dim results() As Object = Me.Invoke("DeleteDriver", New Object() {csn, cdStr})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState to the three-argument form.
        ''' </summary>
        Public Overloads Sub DeleteDriverAsync(ByVal csn As Integer, ByVal cdStr As String)
            Me.DeleteDriverAsync(csn, cdStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' The stored delegate is assigned only once.
        ''' </summary>
        Public Overloads Sub DeleteDriverAsync(ByVal csn As Integer, ByVal cdStr As String, ByVal userState As Object)
            If (Me.DeleteDriverOperationCompleted Is Nothing) Then
                Me.DeleteDriverOperationCompleted = AddressOf Me.OnDeleteDriverOperationCompleted
            End If
            ' The request starts here, and completion is routed through
            ' OnDeleteDriverOperationCompleted.
            Me.InvokeAsync("DeleteDriver", New Object() {csn, cdStr}, Me.DeleteDriverOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This handler raises DeleteDriverCompleted only when the event has a subscriber.
        ''' </summary>
        Private Sub OnDeleteDriverOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteDriverCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteDriverCompleted(Me, New DeleteDriverCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' AddDriver takes the same csn and cdStr pair as the update and delete operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddDriver", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddDriver(ByVal csn As Integer, ByVal cdStr As String) As String
            ' Both values are sent in signature order.
            Dim results() As Object = Me.Invoke("AddDriver", New Object() {csn, cdStr})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState to the three-argument form.
        ''' </summary>
        Public Overloads Sub AddDriverAsync(ByVal csn As Integer, ByVal cdStr As String)
            Me.AddDriverAsync(csn, cdStr, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate is set up lazily, like in every other operation in this class.
        ''' </summary>
        Public Overloads Sub AddDriverAsync(ByVal csn As Integer, ByVal cdStr As String, ByVal userState As Object)
            If (Me.AddDriverOperationCompleted Is Nothing) Then
                Me.AddDriverOperationCompleted = AddressOf Me.OnAddDriverOperationCompleted
            End If
            ' This starts the add request and returns at once.
            Me.InvokeAsync("AddDriver", New Object() {csn, cdStr}, Me.AddDriverOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The completion data is passed on through AddDriverCompletedEventArgs only when a
        ''' subscriber is attached.
        ''' </summary>
        Private Sub OnAddDriverOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddDriverCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AddDriverCompleted(Me, New AddDriverCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the other driver operations, this one takes no csn. It sends cdStr, imei and
        ''' loginPwd as three string elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddDriverWithVehicleForZenriRen", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddDriverWithVehicleForZenriRen(ByVal cdStr As String, ByVal imei As String, ByVal loginPwd As String) As String
            ' The three strings are sent in signature order. Because all are strings, a misordered
            ' array would compile but send imei or loginPwd under the wrong name.
            Dim results() As Object = Me.Invoke("AddDriverWithVehicleForZenriRen", New Object() {cdStr, imei, loginPwd})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards Nothing as userState to the four-argument form.
        ''' </summary>
        Public Overloads Sub AddDriverWithVehicleForZenriRenAsync(ByVal cdStr As String, ByVal imei As String, ByVal loginPwd As String)
            Me.AddDriverWithVehicleForZenriRenAsync(cdStr, imei, loginPwd, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate field is created on the first call and reused afterwards.
        ''' </summary>
        Public Overloads Sub AddDriverWithVehicleForZenriRenAsync(ByVal cdStr As String, ByVal imei As String, ByVal loginPwd As String, ByVal userState As Object)
            If (Me.AddDriverWithVehicleForZenriRenOperationCompleted Is Nothing) Then
                Me.AddDriverWithVehicleForZenriRenOperationCompleted = AddressOf Me.OnAddDriverWithVehicleForZenriRenOperationCompleted
            End If
            ' This sends the same three strings asynchronously.
            Me.InvokeAsync("AddDriverWithVehicleForZenriRen", New Object() {cdStr, imei, loginPwd}, Me.AddDriverWithVehicleForZenriRenOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' This handler raises AddDriverWithVehicleForZenriRenCompleted only when the event has a
        ''' subscriber.
        ''' </summary>
        Private Sub OnAddDriverWithVehicleForZenriRenOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddDriverWithVehicleForZenriRenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As in every handler here, Results, Error, Cancelled and UserState are copied in
                ' that order into the operation's own event arguments type.
                RaiseEvent AddDriverWithVehicleForZenriRenCompleted(Me, New AddDriverWithVehicleForZenriRenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
