' Client proxy for a SOAP VerCheck operation, offered as a blocking call and as an event-based
' asynchronous call. The endpoint comes from application settings. The class tracks whether
' UseDefaultCredentials was chosen by the caller. When the endpoint is on localhost, default
' credentials are switched on automatically, and they are switched off again if Url later moves to
' another host, unless the caller set them explicitly.
Option Strict On
Option Explicit On


Namespace vcheckserv
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>  _
    Partial Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private VerCheckOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were turned on automatically for a local endpoint;
        ''' while it is False, the Url setter may turn them off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            Me.Url = Global.xmlPost.My.MySettings.Default.xmlPost_vcheckserv_Service1
            ' A local endpoint gets default credentials automatically, and the flag stays False
            ' because the caller did not choose this.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the current credential setting is treated as the
                ' caller's choice and left alone by later Url changes.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: the Url is localhost on port 8080, credentials were set automatically,
                ' and the new value names another host, so default credentials are cleared before
                ' the switch; if the caller had set them, they are kept.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        '''<remarks/>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any explicit assignment marks the setting as the caller's, which stops the Url
                ' setter from changing it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event VerCheckCompleted As VerCheckCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerCheck", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerCheck(ByVal PrgName As String) As String
            Dim results() As Object = Me.Invoke("VerCheck", New Object() {PrgName})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VerCheckAsync(ByVal PrgName As String)
            Me.VerCheckAsync(PrgName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VerCheckAsync(ByVal PrgName As String, ByVal userState As Object)
            If (Me.VerCheckOperationCompleted Is Nothing) Then
                Me.VerCheckOperationCompleted = AddressOf Me.OnVerCheckOperationCompleted
            End If
            ' Uses the same lazily created callback as the other proxy; userState identifies this
            ' call for cancellation.
            Me.InvokeAsync("VerCheck", New Object() {PrgName}, Me.VerCheckOperationCompleted, userState)
        End Sub
        
        Private Sub OnVerCheckOperationCompleted(ByVal arg As Object)
            ' Builds the event argument only when a handler is attached.
            If (Not (Me.VerCheckCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerCheckCompleted(Me, New VerCheckCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or String.Empty counts as not local; any other string must parse as an
            ' absolute Uri, or the constructor throws.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Only host "localhost" (any letter case) with port 1024 or higher counts as local, so
            ' localhost on port 80 returns False.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class VerCheckCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Rethrows the call's error or cancellation before the first reply value is cast
                ' to String.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for this namespace's VerCheckCompleted event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub VerCheckCompletedEventHandler(ByVal sender As Object, ByVal e As VerCheckCompletedEventArgs)
    
End Namespace
