' Client proxy for a SOAP service that offers two string-returning operations, VerCheck and
' Updater, each in three calling styles. The blocking method calls Invoke and casts the first
' result to String. The Begin/End pair wraps BeginInvoke and EndInvoke around an IAsyncResult. The
' XxxAsync overloads start InvokeAsync with a cached completion callback, which turns the raw
' InvokeCompletedEventArgs into a typed event argument and raises the matching Completed event.
' Reading Result on those event arguments rethrows any call error or cancellation before it
' returns the value.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://tempuri.org/")>  _
Partial Public Class Service1
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Completion callback for VerCheckAsync, created on the first call and reused by every later
    ''' one.
    ''' </summary>
    Private VerCheckOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Completion callback for UpdaterAsync, created lazily in the same way as the VerCheck one.
    ''' </summary>
    Private UpdaterOperationCompleted As System.Threading.SendOrPostCallback
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' The endpoint is fixed here, so callers must assign Url after construction to reach any
        ' other server.
        Me.Url = "http://localhost:49800/Service1.asmx"
    End Sub
    
    '''<remarks/>
    Public Event VerCheckCompleted As VerCheckCompletedEventHandler
    
    '''<remarks/>
    Public Event UpdaterCompleted As UpdaterCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VerCheck", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function VerCheck(ByVal PrgName As String) As String
        ' Invoke finds the operation by the name given in the SoapDocumentMethod attribute and
        ' sends the arguments in array order; the reply holds one element, the string return
        ' value.
        Dim results() As Object = Me.Invoke("VerCheck", New Object() {PrgName})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginVerCheck(ByVal PrgName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Returns at once, and the callback fires when the call ends; the caller must pass the
        ' returned IAsyncResult to EndVerCheck to get the value.
        Return Me.BeginInvoke("VerCheck", New Object() {PrgName}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndVerCheck(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke blocks until the call finishes and rethrows any exception the call raised.
        Dim results() As Object = Me.EndInvoke(asyncResult)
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
        ' userState is handed back in the completion event and is also the key that CancelAsync
        ' uses to find this call.
        Me.InvokeAsync("VerCheck", New Object() {PrgName}, Me.VerCheckOperationCompleted, userState)
    End Sub
    
    Private Sub OnVerCheckOperationCompleted(ByVal arg As Object)
        ' VerCheckCompletedEvent is the hidden field behind the event; it is Nothing when no
        ' handler is attached, and then no event argument is built.
        If (Not (Me.VerCheckCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent VerCheckCompleted(Me, New VerCheckCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Updater", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function Updater(ByVal PrgIDIN As String, ByVal PrgVer As String, ByVal Hash As String) As String
        ' The three values are sent in this order and must match the parameter order the service
        ' expects.
        Dim results() As Object = Me.Invoke("Updater", New Object() {PrgIDIN, PrgVer, Hash})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginUpdater(ByVal PrgIDIN As String, ByVal PrgVer As String, ByVal Hash As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("Updater", New Object() {PrgIDIN, PrgVer, Hash}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUpdater(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UpdaterAsync(ByVal PrgIDIN As String, ByVal PrgVer As String, ByVal Hash As String)
        Me.UpdaterAsync(PrgIDIN, PrgVer, Hash, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UpdaterAsync(ByVal PrgIDIN As String, ByVal PrgVer As String, ByVal Hash As String, ByVal userState As Object)
        If (Me.UpdaterOperationCompleted Is Nothing) Then
            Me.UpdaterOperationCompleted = AddressOf Me.OnUpdaterOperationCompleted
        End If
        ' Works like VerCheckAsync but uses its own callback and event, so completions of the two
        ' operations never mix.
        Me.InvokeAsync("Updater", New Object() {PrgIDIN, PrgVer, Hash}, Me.UpdaterOperationCompleted, userState)
    End Sub
    
    Private Sub OnUpdaterOperationCompleted(ByVal arg As Object)
        ' Raises UpdaterCompleted only when at least one handler is attached.
        If (Not (Me.UpdaterCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UpdaterCompleted(Me, New UpdaterCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Cancels the pending call started with the same userState; its completion event then
        ' reports Cancelled.
        MyBase.CancelAsync(userState)
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class VerCheckCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Raw reply values, stored until Result is read.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' Throws if the call failed or was cancelled, so results(0) is read only after a
            ' successful call.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class UpdaterCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Handler signature for the VerCheckCompleted event; e.Result carries the returned string.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub VerCheckCompletedEventHandler(ByVal sender As Object, ByVal e As VerCheckCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub UpdaterCompletedEventHandler(ByVal sender As Object, ByVal e As UpdaterCompletedEventArgs)
