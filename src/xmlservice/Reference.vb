' Wraps a SOAP service's single XMLRequest operation, which takes five strings and returns one, as
' a synchronous call or as an event-based asynchronous call. The constructor loads the endpoint
' address from application settings. If that address is localhost on port 1024 or above, it
' switches default credentials on implicitly. The shadowing Url and UseDefaultCredentials
' properties record whether credentials were chosen explicitly, so an implicit setting is dropped
' when the endpoint moves off localhost. Asynchronous completions pass through one cached callback
' that raises XMLRequestCompleted with XMLRequestCompletedEventArgs; reading its Result rethrows
' any failure or cancellation.
Option Strict On
Option Explicit On


Namespace xmlservice
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Created on the first asynchronous call and reused for every later one.
        ''' </summary>
        Private XMLRequestOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the constructor's implicit choice for a local endpoint stands; any
        ''' assignment through the shadowing UseDefaultCredentials setter makes it true.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.xmlPost_xmlservice_Service1
            ' Example: a localhost address on port 8080 passes, so default credentials come on and
            ' the flag stays false, leaving the Url setter free to undo them.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint counts as explicit, so later Url changes never touch
                ' credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three must hold: current address local, credentials set implicitly, new
                ' address not local. Moving from localhost:8080 to a remote host clears them;
                ' moving between two local ports keeps them.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Once set here, the Url setter no longer overrides the caller's choice.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event XMLRequestCompleted As XMLRequestCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/XMLRequest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function XMLRequest(ByVal XMLData As String, ByVal XMLType As String, ByVal Adoszam As String, ByVal email As String, ByVal Azonosito As String) As String
            ' The five values go out in this order as wrapped literal parameters; the reply's
            ' single return value sits at index 0.
            Dim results() As Object = Me.Invoke("XMLRequest", New Object() {XMLData, XMLType, Adoszam, email, Azonosito})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub XMLRequestAsync(ByVal XMLData As String, ByVal XMLType As String, ByVal Adoszam As String, ByVal email As String, ByVal Azonosito As String)
            Me.XMLRequestAsync(XMLData, XMLType, Adoszam, email, Azonosito, Nothing)
        End Sub
        
        Public Overloads Sub XMLRequestAsync(ByVal XMLData As String, ByVal XMLType As String, ByVal Adoszam As String, ByVal email As String, ByVal Azonosito As String, ByVal userState As Object)
            If (Me.XMLRequestOperationCompleted Is Nothing) Then
                Me.XMLRequestOperationCompleted = AddressOf Me.OnXMLRequestOperationCompleted
            End If
            ' The userState comes back in the event args and is the key that CancelAsync uses to
            ' cancel this call.
            Me.InvokeAsync("XMLRequest", New Object() {XMLData, XMLType, Adoszam, email, Azonosito}, Me.XMLRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnXMLRequestOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the completion is dropped, including any error it carried.
            If (Not (Me.XMLRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent XMLRequestCompleted(Me, New XMLRequestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending asynchronous call started with the same userState.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Host is matched case-insensitively and the port must be 1024 or more, so localhost
            ' on default port 80 returns false.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub XMLRequestCompletedEventHandler(ByVal sender As Object, ByVal e As XMLRequestCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class XMLRequestCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Results may be Nothing when the call failed or was cancelled.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws instead of returning when the call failed or was cancelled, so results(0)
                ' is read only after success.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
