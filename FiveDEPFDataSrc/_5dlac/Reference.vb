' Client proxy for a SOAP web service with five operations: login, logout, command execution,
' command status and result resend, each taking a session ID and returning one string. Each
' operation can be called three ways, all passing through the SoapHttpClientProtocol base:
' blocking through Invoke, as a Begin/End pair over BeginInvoke and EndInvoke, or event-based
' through InvokeAsync. In the event-based form, a completion callback wraps the raw result array
' in a typed AsyncCompletedEventArgs and raises a matching event. The constructor and the shadowed
' Url and UseDefaultCredentials properties share one flag that decides whether changing the
' endpoint may switch default credentials back off.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace _5dlac
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="LacSoapConnectorSoap", [Namespace]:="http://tempuri.org/LacSoapConnector/Service1")>  _
    Partial Public Class LacSoapConnector
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks handed to InvokeAsync, one per operation. Each is created on its
        ''' operation's first event-based call and then reused by later calls.
        ''' </summary>
        Private LACLoginOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LACLogoutOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LACExecCommandOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LACCommandStatusOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LACResendResultOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once the credential setting counts as deliberate, either through the
        ''' UseDefaultCredentials setter or through the constructor for a non-local endpoint. While
        ''' it is False, pointing Url away from a local endpoint turns default credentials back off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' This assignment runs the shadowed Url setter. That setter tests the base's current
            ' URL, which nothing has assigned yet, so here it simply stores the new endpoint.
            Me.Url = "http://docservice.example/5dwebservice/lac.asmx"
            ' A local endpoint (see IsLocalFileSystemWebService) gets the current user's
            ' credentials by default. The endpoint assigned above is not on the local host, so the
            ' Else branch runs.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' This must come after the line above. The shadowed UseDefaultCredentials setter
                ' has just marked the choice as explicit, and this reset lets a later move to a
                ' non-local endpoint undo the automatic default.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag starts True, so later Url changes leave the
                ' credential setting as it is.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that moving away from a local endpoint drops default credentials
        ''' that were only turned on automatically.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the old URL is local, no explicit credential
                ' choice was made, and the new URL is not local. Example: constructed against the
                ' local host on port 8080 and then pointed at a remote host, UseDefaultCredentials
                ' becomes False. Had the caller set UseDefaultCredentials in between, it would
                ' stay as the caller set it.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so that the explicit-choice flag stays
                    ' False.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The URL is stored only after the test, because the test needs the previous value
                ' still held in MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only to record that the caller made an explicit choice.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once this is True, the Url setter no longer touches the credential setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event LACLoginCompleted As LACLoginCompletedEventHandler
        
        '''<remarks/>
        Public Event LACLogoutCompleted As LACLogoutCompletedEventHandler
        
        '''<remarks/>
        Public Event LACExecCommandCompleted As LACExecCommandCompletedEventHandler
        
        '''<remarks/>
        Public Event LACCommandStatusCompleted As LACCommandStatusCompletedEventHandler
        
        '''<remarks/>
        Public Event LACResendResultCompleted As LACResendResultCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LacSoapConnector/Service1/LACLogin", RequestNamespace:="http://tempuri.org/LacSoapConnector/Service1", ResponseNamespace:="http://tempuri.org/LacSoapConnector/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LACLogin(ByVal SessionID As String, ByVal UserID As String, ByVal Password As String) As String
            ' Invoke builds the wrapped SOAP request for the named method and blocks until the
            ' response arrives. It returns the deserialized values with the return value first. A
            ' SOAP fault or transport failure is thrown as an exception, not returned.
            Dim results() As Object = Me.Invoke("LACLogin", New Object() {SessionID, UserID, Password})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginLACLogin(ByVal SessionID As String, ByVal UserID As String, ByVal Password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the same request without blocking. The returned IAsyncResult must later be
            ' passed to EndLACLogin to collect the string.
            Return Me.BeginInvoke("LACLogin", New Object() {SessionID, UserID, Password}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndLACLogin(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke waits if the request is still running and rethrows any failure, so errors
            ' in the Begin/End form surface here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LACLoginAsync(ByVal SessionID As String, ByVal UserID As String, ByVal Password As String)
            ' Passes Nothing as the user state, so the completion event's UserState is Nothing.
            Me.LACLoginAsync(SessionID, UserID, Password, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LACLoginAsync(ByVal SessionID As String, ByVal UserID As String, ByVal Password As String, ByVal userState As Object)
            ' Creates the completion delegate on first use only; every later call reuses the
            ' stored one.
            If (Me.LACLoginOperationCompleted Is Nothing) Then
                Me.LACLoginOperationCompleted = AddressOf Me.OnLACLoginOperationCompleted
            End If
            ' InvokeAsync returns at once. When the request finishes, it calls the delegate with
            ' an InvokeCompletedEventArgs, posted through the synchronization context captured
            ' when the call started.
            Me.InvokeAsync("LACLogin", New Object() {SessionID, UserID, Password}, Me.LACLoginOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Takes its argument as Object to match SendOrPostCallback, then converts it into the
        ''' typed event arguments.
        ''' </summary>
        Private Sub OnLACLoginOperationCompleted(ByVal arg As Object)
            ' LACLoginCompletedEvent is the backing field Visual Basic creates for the
            ' LACLoginCompleted event. When no handler is attached, the completed result is
            ' discarded.
            If (Not (Me.LACLoginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors and cancellation are carried inside the event arguments instead of being
                ' thrown here. Reading Result later rethrows them.
                RaiseEvent LACLoginCompleted(Me, New LACLoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LacSoapConnector/Service1/LACLogout", RequestNamespace:="http://tempuri.org/LacSoapConnector/Service1", ResponseNamespace:="http://tempuri.org/LacSoapConnector/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LACLogout(ByVal SessionID As String) As String
            ' Same three-way pattern as LACLogin, with the session ID as the only argument.
            ' results(0) holds the string the service returned.
            Dim results() As Object = Me.Invoke("LACLogout", New Object() {SessionID})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginLACLogout(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LACLogout", New Object() {SessionID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndLACLogout(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LACLogoutAsync(ByVal SessionID As String)
            ' Delegates with a Nothing user state, as the other single-call overloads do.
            Me.LACLogoutAsync(SessionID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LACLogoutAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.LACLogoutOperationCompleted Is Nothing) Then
                Me.LACLogoutOperationCompleted = AddressOf Me.OnLACLogoutOperationCompleted
            End If
            ' Starts the logout request and returns immediately. Completion arrives through
            ' OnLACLogoutOperationCompleted.
            Me.InvokeAsync("LACLogout", New Object() {SessionID}, Me.LACLogoutOperationCompleted, userState)
        End Sub
        
        Private Sub OnLACLogoutOperationCompleted(ByVal arg As Object)
            If (Not (Me.LACLogoutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only when at least one handler is attached, as checked above.
                RaiseEvent LACLogoutCompleted(Me, New LACLogoutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LacSoapConnector/Service1/LACExecCommand", RequestNamespace:="http://tempuri.org/LacSoapConnector/Service1", ResponseNamespace:="http://tempuri.org/LacSoapConnector/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LACExecCommand(ByVal SessionID As String, ByVal LACModule As String, ByVal UserRefID As String, ByVal CommandName As String, ByVal CommandData As String) As String
            ' The values must be listed in the same order as this method's parameters, because
            ' Invoke pairs them by position with the parameters described by the
            ' SoapDocumentMethod attribute. Swapping two strings would send each value under the
            ' other's element name.
            Dim results() As Object = Me.Invoke("LACExecCommand", New Object() {SessionID, LACModule, UserRefID, CommandName, CommandData})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginLACExecCommand(ByVal SessionID As String, ByVal LACModule As String, ByVal UserRefID As String, ByVal CommandName As String, ByVal CommandData As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LACExecCommand", New Object() {SessionID, LACModule, UserRefID, CommandName, CommandData}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndLACExecCommand(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' results(0) is the command's string reply. Its content and format are defined by the
            ' service, not by this proxy.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LACExecCommandAsync(ByVal SessionID As String, ByVal LACModule As String, ByVal UserRefID As String, ByVal CommandName As String, ByVal CommandData As String)
            Me.LACExecCommandAsync(SessionID, LACModule, UserRefID, CommandName, CommandData, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LACExecCommandAsync(ByVal SessionID As String, ByVal LACModule As String, ByVal UserRefID As String, ByVal CommandName As String, ByVal CommandData As String, ByVal userState As Object)
            If (Me.LACExecCommandOperationCompleted Is Nothing) Then
                Me.LACExecCommandOperationCompleted = AddressOf Me.OnLACExecCommandOperationCompleted
            End If
            ' The five arguments travel in the same positional order as in the blocking call
            ' above.
            Me.InvokeAsync("LACExecCommand", New Object() {SessionID, LACModule, UserRefID, CommandName, CommandData}, Me.LACExecCommandOperationCompleted, userState)
        End Sub
        
        Private Sub OnLACExecCommandOperationCompleted(ByVal arg As Object)
            If (Not (Me.LACExecCommandCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers read the reply through LACExecCommandCompletedEventArgs.Result, which
                ' throws first if the call failed or was cancelled.
                RaiseEvent LACExecCommandCompleted(Me, New LACExecCommandCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LacSoapConnector/Service1/LACCommandStatus", RequestNamespace:="http://tempuri.org/LacSoapConnector/Service1", ResponseNamespace:="http://tempuri.org/LacSoapConnector/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LACCommandStatus(ByVal SessionID As String, ByVal UserRefID As String) As String
            ' Sends the session ID and UserRefID, the same reference value that LACExecCommand
            ' accepts, and returns the service's string answer.
            Dim results() As Object = Me.Invoke("LACCommandStatus", New Object() {SessionID, UserRefID})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginLACCommandStatus(ByVal SessionID As String, ByVal UserRefID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LACCommandStatus", New Object() {SessionID, UserRefID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndLACCommandStatus(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LACCommandStatusAsync(ByVal SessionID As String, ByVal UserRefID As String)
            Me.LACCommandStatusAsync(SessionID, UserRefID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LACCommandStatusAsync(ByVal SessionID As String, ByVal UserRefID As String, ByVal userState As Object)
            If (Me.LACCommandStatusOperationCompleted Is Nothing) Then
                Me.LACCommandStatusOperationCompleted = AddressOf Me.OnLACCommandStatusOperationCompleted
            End If
            ' Starts the status request without blocking. The stored callback raises
            ' LACCommandStatusCompleted when it finishes.
            Me.InvokeAsync("LACCommandStatus", New Object() {SessionID, UserRefID}, Me.LACCommandStatusOperationCompleted, userState)
        End Sub
        
        Private Sub OnLACCommandStatusOperationCompleted(ByVal arg As Object)
            If (Not (Me.LACCommandStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LACCommandStatusCompleted(Me, New LACCommandStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LacSoapConnector/Service1/LACResendResult", RequestNamespace:="http://tempuri.org/LacSoapConnector/Service1", ResponseNamespace:="http://tempuri.org/LacSoapConnector/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LACResendResult(ByVal SessionID As String, ByVal UserRefID As String) As String
            ' Takes the same two arguments as LACCommandStatus, in the same order, and returns the
            ' service's string reply.
            Dim results() As Object = Me.Invoke("LACResendResult", New Object() {SessionID, UserRefID})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginLACResendResult(ByVal SessionID As String, ByVal UserRefID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LACResendResult", New Object() {SessionID, UserRefID}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndLACResendResult(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LACResendResultAsync(ByVal SessionID As String, ByVal UserRefID As String)
            Me.LACResendResultAsync(SessionID, UserRefID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LACResendResultAsync(ByVal SessionID As String, ByVal UserRefID As String, ByVal userState As Object)
            If (Me.LACResendResultOperationCompleted Is Nothing) Then
                Me.LACResendResultOperationCompleted = AddressOf Me.OnLACResendResultOperationCompleted
            End If
            ' The callback field is filled once above and reused for every later resend request.
            Me.InvokeAsync("LACResendResult", New Object() {SessionID, UserRefID}, Me.LACResendResultOperationCompleted, userState)
        End Sub
        
        Private Sub OnLACResendResultOperationCompleted(ByVal arg As Object)
            If (Not (Me.LACResendResultCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is passed on unchanged; only its first element is ever
                ' read.
                RaiseEvent LACResendResultCompleted(Me, New LACResendResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending event-based call started with the same userState object. That
            ' call's completion event then reports Cancelled. Blocking and Begin/End calls are not
            ' tracked by this mechanism.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an endpoint counts as local: the host must equal the local-host name,
        ''' ignoring case, and the port must be 1024 or above. Example: local host on port 8080
        ''' gives True. Local host on default HTTP port 80 gives False, and so does any other host
        ''' on any port.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' Nothing, or the String.Empty instance itself, counts as not local and never
                ' reaches the Uri constructor.
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw. The exception
            ' propagates out of the constructor or the Url setter that called this method.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub LACLoginCompletedEventHandler(ByVal sender As Object, ByVal e As LACLoginCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class LACLoginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw result array taken from InvokeCompletedEventArgs. When the call succeeded, element 0
        ''' is the string return value.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Declared Friend, so only code in this assembly, such as the proxy's completion handler,
        ''' can build these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws before the array is read: a TargetInvocationException wrapping the error
                ' if the call failed, or an InvalidOperationException if it was cancelled.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub LACLogoutCompletedEventHandler(ByVal sender As Object, ByVal e As LACLogoutCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class LACLogoutCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the logout call's raw results, with the reply string at index 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Same guard as the login arguments: failure or cancellation throws before the
                ' result is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub LACExecCommandCompletedEventHandler(ByVal sender As Object, ByVal e As LACExecCommandCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class LACExecCommandCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the command execution's raw results, with the reply string at index 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows a failed or cancelled call before the reply string is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub LACCommandStatusCompletedEventHandler(ByVal sender As Object, ByVal e As LACCommandStatusCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class LACCommandStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the status call's raw results, with the reply string at index 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Throws for a failed or cancelled status call; otherwise returns the first result
                ' as a String.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub LACResendResultCompletedEventHandler(ByVal sender As Object, ByVal e As LACResendResultCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class LACResendResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the resend call's raw results, with the reply string at index 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Reached only when the call neither failed nor was cancelled, because the check
                ' above throws in those cases.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
