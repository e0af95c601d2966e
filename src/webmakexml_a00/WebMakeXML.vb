' Calls a remote SOAP service from client code, giving each remote operation a blocking function,
' a pair of ...Async overloads and a matching ...Completed event. Each call's arguments are packed
' into an object array in signature order and passed by operation name to the inherited Invoke or
' InvokeAsync. The first element of the reply array is cast to the operation's return type, or,
' for async calls, handed to the event inside an args object. Each operation caches its own
' completion callback in a private field on first use, and all calls on an instance share its Url
' and credential settings. The endpoint comes from application settings, and default credentials
' are switched on automatically only for a localhost endpoint on a port of 1024 or above, until a
' caller overrides them.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace webmakexml_a00
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over the members of this class instead of into
    ''' them. DesignerCategory with "code" opens the class as code rather than in a visual designer.
    ''' WebServiceBinding names the SOAP binding that every SoapDocumentMethod attribute below
    ''' belongs to. With Option Strict Off, implicit narrowing conversions compile here, so argument
    ''' type mistakes surface only at run time.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="WebMakeXMLSoap", [Namespace]:="http://xmlservice.lordavex.hu")>  _
    Public Class WebMakeXML
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds one callback field per remote operation. Each field starts as Nothing and is
        ''' filled with a delegate to the matching On...OperationCompleted handler the first time
        ''' that operation's Async overload runs. Every later async call of the same operation on
        ''' this instance reuses that delegate.
        ''' </summary>
        Private Last_errorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private InitOperationCompleted As System.Threading.SendOrPostCallback
        
        Private A000_RET_EMAILOperationCompleted As System.Threading.SendOrPostCallback
        
        Private A00_FILEOperationCompleted As System.Threading.SendOrPostCallback
        
        Private A0_EML_FILEOperationCompleted As System.Threading.SendOrPostCallback
        
        Private A1_ZIP_PSOperationCompleted As System.Threading.SendOrPostCallback
        
        Private A2_PS_PDFOperationCompleted As System.Threading.SendOrPostCallback
        
        Private A3_INFO_TXTOperationCompleted As System.Threading.SendOrPostCallback
        
        Private B0_PDF_TXTOperationCompleted As System.Threading.SendOrPostCallback
        
        Private C0_TXT_LOADOperationCompleted As System.Threading.SendOrPostCallback
        
        Private C1_SET_PARAMXMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private C2_START_XMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private X1_CREATE_PAGEOperationCompleted As System.Threading.SendOrPostCallback
        
        Private X2_CREATE_HEADER_XMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private X3_CREATE_DETAIL_XMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private X4_CREATE_FOOTER_XMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private X5_CREATE_XMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private D0_CREATE_PDFOperationCompleted As System.Threading.SendOrPostCallback
        
        Private X6_EDIT_XMLOperationCompleted As System.Threading.SendOrPostCallback
        
        Private E0_XML_ZIP_BASEOperationCompleted As System.Threading.SendOrPostCallback
        
        Private X7_XML_DATA_READOperationCompleted As System.Threading.SendOrPostCallback
        
        Private S0_CALL_SERVICEOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has chosen the credential setting, or when the configured endpoint
        ''' was not local. False only while default credentials were switched on automatically by
        ''' the constructor. The Url setter turns default credentials off again on a move away from
        ''' localhost only while this stays False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' Must be the first statement. The base protocol is fully constructed before Url and
            ' credentials are set below.
            MyBase.New
            ' Assigns through the shadowed Url setter. Default credentials are still off at this
            ' point, so nothing the setter decides about credentials matters here. The
            ' local-endpoint check just below is what sets them.
            Me.Url = My.MySettings.Default.xmlPost_webmakexml_a00_WebMakeXML
            ' For example, a configured address on host localhost with port 8080 counts as local
            ' and turns default credentials on. The same host on the default http port 80 falls to
            ' the Else branch.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Goes through the shadowed property, which also sets
                ' useDefaultCredentialsSetExplicitly to True as a side effect.
                Me.UseDefaultCredentials = true
                ' Must follow the line above, because it undoes that side effect so the setting
                ' counts as automatic. A later Url change away from localhost can then turn
                ' default credentials off again. Swapping the two lines would leave the flag True,
                ' and the credentials would stay on after such a change.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag is set to True at once. Later Url changes
                ' therefore never alter UseDefaultCredentials, even a switch to a localhost
                ' address; credentials keep the base default or whatever a caller assigns.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the endpoint can undo the constructor's automatic
        ''' credential choice. Code that holds this object through a base-class reference calls the
        ''' base property and bypasses this logic.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are cleared only when all three conditions hold: the current
                ' address is local, no caller has set UseDefaultCredentials, and the new address
                ' is not local. Example: constructed with localhost on port 8080, then Url set to
                ' a remote host, gives cleared. Set instead to localhost on port 9000, they are
                ' kept. If a caller ever assigned UseDefaultCredentials, they are kept in every
                ' case.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly instead of the shadowed one. The flag
                    ' therefore stays False, and this automatic change is not taken for a caller's
                    ' choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Stored only after the check, because the check reads the old address from
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property only to record that a caller has chosen the credential
        ''' setting; reads pass straight through to the base.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Once True, the flag is only set back to False inside the constructor. Any caller
                ' assignment, even of False or of the current value, disables the automatic
                ' clearing in the Url setter for the life of the instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event Last_errorCompleted As Last_errorCompletedEventHandler
        
        '''<remarks/>
        Public Event InitCompleted As InitCompletedEventHandler
        
        '''<remarks/>
        Public Event A000_RET_EMAILCompleted As A000_RET_EMAILCompletedEventHandler
        
        '''<remarks/>
        Public Event A00_FILECompleted As A00_FILECompletedEventHandler
        
        '''<remarks/>
        Public Event A0_EML_FILECompleted As A0_EML_FILECompletedEventHandler
        
        '''<remarks/>
        Public Event A1_ZIP_PSCompleted As A1_ZIP_PSCompletedEventHandler
        
        '''<remarks/>
        Public Event A2_PS_PDFCompleted As A2_PS_PDFCompletedEventHandler
        
        '''<remarks/>
        Public Event A3_INFO_TXTCompleted As A3_INFO_TXTCompletedEventHandler
        
        '''<remarks/>
        Public Event B0_PDF_TXTCompleted As B0_PDF_TXTCompletedEventHandler
        
        '''<remarks/>
        Public Event C0_TXT_LOADCompleted As C0_TXT_LOADCompletedEventHandler
        
        '''<remarks/>
        Public Event C1_SET_PARAMXMLCompleted As C1_SET_PARAMXMLCompletedEventHandler
        
        '''<remarks/>
        Public Event C2_START_XMLCompleted As C2_START_XMLCompletedEventHandler
        
        '''<remarks/>
        Public Event X1_CREATE_PAGECompleted As X1_CREATE_PAGECompletedEventHandler
        
        '''<remarks/>
        Public Event X2_CREATE_HEADER_XMLCompleted As X2_CREATE_HEADER_XMLCompletedEventHandler
        
        '''<remarks/>
        Public Event X3_CREATE_DETAIL_XMLCompleted As X3_CREATE_DETAIL_XMLCompletedEventHandler
        
        '''<remarks/>
        Public Event X4_CREATE_FOOTER_XMLCompleted As X4_CREATE_FOOTER_XMLCompletedEventHandler
        
        '''<remarks/>
        Public Event X5_CREATE_XMLCompleted As X5_CREATE_XMLCompletedEventHandler
        
        '''<remarks/>
        Public Event D0_CREATE_PDFCompleted As D0_CREATE_PDFCompletedEventHandler
        
        '''<remarks/>
        Public Event X6_EDIT_XMLCompleted As X6_EDIT_XMLCompletedEventHandler
        
        '''<remarks/>
        Public Event E0_XML_ZIP_BASECompleted As E0_XML_ZIP_BASECompletedEventHandler
        
        '''<remarks/>
        Public Event X7_XML_DATA_READCompleted As X7_XML_DATA_READCompletedEventHandler
        
        '''<remarks/>
        Public Event S0_CALL_SERVICECompleted As S0_CALL_SERVICECompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/Last_error", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Last_error() As String
            ' Sends a request with no parameters, an empty array with upper bound -1, and blocks
            ' until the reply arrives. Invoke finds this method's SOAP attribute by the name
            ' string, so the string must change with any rename of the method. A SOAP fault or a
            ' transport failure comes out of this call as an exception, not as a return value.
            Dim results() As Object = Me.Invoke("Last_error", New Object(-1) {})
            ' The service's return value is the first element of the results array; CType converts
            ' it to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub Last_errorAsync()
            ' Delegates to the overload below with userState Nothing, so the Last_errorCompleted
            ' event receives Nothing in its UserState.
            Me.Last_errorAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub Last_errorAsync(ByVal userState As Object)
            ' Creates the completion delegate once per instance; later calls reuse it rather than
            ' allocating a new one each time.
            If (Me.Last_errorOperationCompleted Is Nothing) Then
                Me.Last_errorOperationCompleted = AddressOf Me.OnLast_errorOperationCompleted
            End If
            ' Queues the request and returns at once. When the reply, an error or a cancellation
            ' arrives, the base class calls the cached delegate through the synchronization
            ' context captured at this call, such as the UI thread of a forms application.
            ' userState comes back unchanged and is also the key CancelAsync uses, so concurrent
            ' calls should each pass their own state object.
            Me.InvokeAsync("Last_error", New Object(-1) {}, Me.Last_errorOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when an asynchronous Last_error call ends, whether it succeeded, failed or was
        ''' cancelled. arg carries the base class's completion data.
        ''' </summary>
        Private Sub OnLast_errorOperationCompleted(ByVal arg As Object)
            ' Last_errorCompletedEvent is the hidden delegate field that Visual Basic creates for
            ' the Last_errorCompleted event. When nothing is subscribed, it is Nothing and the
            ' outcome is dropped without building an args object.
            If (Not (Me.Last_errorCompletedEvent) Is Nothing) Then
                ' The base class passes InvokeCompletedEventArgs to callbacks registered through
                ' InvokeAsync, so this cast recovers Results, Error, Cancelled and UserState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards all four values unchanged into the operation's own args type and raises
                ' the event with this client as sender. When Error is set or Cancelled is True,
                ' Results carries no reply, so handlers should check those first.
                RaiseEvent Last_errorCompleted(Me, New Last_errorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/Init", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Init(ByVal LID As Integer, ByVal hash As String) As Boolean
            ' Sends LID then hash. Array elements are serialized as the parameters in the same
            ' positions of this method's signature, so their order must follow the signature
            ' exactly.
            Dim results() As Object = Me.Invoke("Init", New Object(1) {LID, hash})
            ' The Boolean reply is unboxed from results(0).
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub InitAsync(ByVal LID As Integer, ByVal hash As String)
            ' Same call with no user state, so handlers of InitCompleted see Nothing in UserState.
            Me.InitAsync(LID, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub InitAsync(ByVal LID As Integer, ByVal hash As String, ByVal userState As Object)
            ' Registers the Init completion handler on the first async Init call only.
            If (Me.InitOperationCompleted Is Nothing) Then
                Me.InitOperationCompleted = AddressOf Me.OnInitOperationCompleted
            End If
            ' Sends the same two values as the blocking Init, but the Boolean reply reaches
            ' InitCompleted instead of being returned.
            Me.InvokeAsync("Init", New Object(1) {LID, hash}, Me.InitOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns a finished async Init into an InitCompleted event.
        ''' </summary>
        Private Sub OnInitOperationCompleted(ByVal arg As Object)
            ' Skips all work when no handler is attached to InitCompleted.
            If (Not (Me.InitCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled travel alongside Results, so a failed Init is reported
                ' through the event rather than thrown.
                RaiseEvent InitCompleted(Me, New InitCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/A000_RET_EMAIL", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function A000_RET_EMAIL(ByVal Email As String, ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As String
            ' Four values go out in signature order: Email, LID, NextStep, hash. Reordering the
            ' array without reordering the signature would send values under the wrong parameter
            ' names.
            Dim results() As Object = Me.Invoke("A000_RET_EMAIL", New Object(3) {Email, LID, NextStep, hash})
            ' The reply is a String taken from the first result element.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub A000_RET_EMAILAsync(ByVal Email As String, ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' Starts the call without a state object; the reply arrives through
            ' A000_RET_EMAILCompleted.
            Me.A000_RET_EMAILAsync(Email, LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub A000_RET_EMAILAsync(ByVal Email As String, ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' The delegate is created lazily and then kept, so every async call of this operation
            ' shares one callback.
            If (Me.A000_RET_EMAILOperationCompleted Is Nothing) Then
                Me.A000_RET_EMAILOperationCompleted = AddressOf Me.OnA000_RET_EMAILOperationCompleted
            End If
            ' Non-blocking version of the request built in A000_RET_EMAIL, with the same
            ' four-element array and order.
            Me.InvokeAsync("A000_RET_EMAIL", New Object(3) {Email, LID, NextStep, hash}, Me.A000_RET_EMAILOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for A000_RET_EMAIL calls started with InvokeAsync.
        ''' </summary>
        Private Sub OnA000_RET_EMAILOperationCompleted(ByVal arg As Object)
            ' Nothing is raised, and no args object is built, when the event has no subscribers.
            If (Not (Me.A000_RET_EMAILCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the reply, any error, the cancel flag and the caller's state on to
                ' subscribers unchanged.
                RaiseEvent A000_RET_EMAILCompleted(Me, New A000_RET_EMAILCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/A00_FILE", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function A00_FILE(ByVal file_data As String, ByVal part As String, ByVal adosz As String, ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As String
            ' Six values go out in signature order: file_data, part, adosz, LID, NextStep, hash.
            ' The whole of file_data is carried inside this one request body as a string element.
            Dim results() As Object = Me.Invoke("A00_FILE", New Object(5) {file_data, part, adosz, LID, NextStep, hash})
            ' The String reply is the first element of the results array.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub A00_FILEAsync(ByVal file_data As String, ByVal part As String, ByVal adosz As String, ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' Convenience overload that passes Nothing as the state object.
            Me.A00_FILEAsync(file_data, part, adosz, LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub A00_FILEAsync(ByVal file_data As String, ByVal part As String, ByVal adosz As String, ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Lazily creates and caches the A00_FILE completion delegate.
            If (Me.A00_FILEOperationCompleted Is Nothing) Then
                Me.A00_FILEOperationCompleted = AddressOf Me.OnA00_FILEOperationCompleted
            End If
            ' The request is queued and the method returns before any of file_data has necessarily
            ' been sent. The caller must not rely on it being delivered until A00_FILECompleted
            ' fires without an error.
            Me.InvokeAsync("A00_FILE", New Object(5) {file_data, part, adosz, LID, NextStep, hash}, Me.A00_FILEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for asynchronous A00_FILE calls.
        ''' </summary>
        Private Sub OnA00_FILEOperationCompleted(ByVal arg As Object)
            ' Returns silently when no one listens to A00_FILECompleted.
            If (Not (Me.A00_FILECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the base class's completion data into the A00_FILE-specific args type.
                RaiseEvent A00_FILECompleted(Me, New A00_FILECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/A0_EML_FILE", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function A0_EML_FILE(ByVal Email As String, ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As String
            ' Same parameter list and order as A000_RET_EMAIL (Email, LID, NextStep, hash), sent
            ' under a different operation name.
            Dim results() As Object = Me.Invoke("A0_EML_FILE", New Object(3) {Email, LID, NextStep, hash})
            ' Casts the first result element to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub A0_EML_FILEAsync(ByVal Email As String, ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' Starts A0_EML_FILE asynchronously with no state object.
            Me.A0_EML_FILEAsync(Email, LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub A0_EML_FILEAsync(ByVal Email As String, ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' The callback field is filled once and then reused.
            If (Me.A0_EML_FILEOperationCompleted Is Nothing) Then
                Me.A0_EML_FILEOperationCompleted = AddressOf Me.OnA0_EML_FILEOperationCompleted
            End If
            ' Sends Email, LID, NextStep and hash in that order without waiting for the reply.
            Me.InvokeAsync("A0_EML_FILE", New Object(3) {Email, LID, NextStep, hash}, Me.A0_EML_FILEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for asynchronous A0_EML_FILE calls.
        ''' </summary>
        Private Sub OnA0_EML_FILEOperationCompleted(ByVal arg As Object)
            ' No subscribers means no event and no args allocation.
            If (Not (Me.A0_EML_FILECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event carries the reply together with Error, Cancelled and the caller's
                ' UserState.
                RaiseEvent A0_EML_FILECompleted(Me, New A0_EML_FILECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/A1_ZIP_PS", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function A1_ZIP_PS(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep, hash. Many operations below share this exact signature. With
            ' Option Strict Off, arguments passed in the wrong order can still compile through
            ' implicit conversions: a String given for LID compiles and fails only at run time if
            ' it is not numeric.
            Dim results() As Object = Me.Invoke("A1_ZIP_PS", New Object(2) {LID, NextStep, hash})
            ' The Boolean reply is unboxed from the first result element.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub A1_ZIP_PSAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' No-state overload; the outcome arrives through A1_ZIP_PSCompleted.
            Me.A1_ZIP_PSAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub A1_ZIP_PSAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Lazily creates the A1_ZIP_PS completion delegate.
            If (Me.A1_ZIP_PSOperationCompleted Is Nothing) Then
                Me.A1_ZIP_PSOperationCompleted = AddressOf Me.OnA1_ZIP_PSOperationCompleted
            End If
            ' Queues the three-value request and returns immediately.
            Me.InvokeAsync("A1_ZIP_PS", New Object(2) {LID, NextStep, hash}, Me.A1_ZIP_PSOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when an asynchronous A1_ZIP_PS call has finished or failed.
        ''' </summary>
        Private Sub OnA1_ZIP_PSOperationCompleted(ByVal arg As Object)
            ' Skips the event when no handler is attached.
            If (Not (Me.A1_ZIP_PSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the completion data in the A1_ZIP_PS args type for subscribers.
                RaiseEvent A1_ZIP_PSCompleted(Me, New A1_ZIP_PSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/A2_PS_PDF", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function A2_PS_PDF(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Three values in signature order, LID, NextStep, hash, sent as the A2_PS_PDF
            ' operation; the reply is Boolean.
            Dim results() As Object = Me.Invoke("A2_PS_PDF", New Object(2) {LID, NextStep, hash})
            ' Unboxes the Boolean reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub A2_PS_PDFAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' Delegates with userState Nothing.
            Me.A2_PS_PDFAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub A2_PS_PDFAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' The callback is created on first use and cached for this instance.
            If (Me.A2_PS_PDFOperationCompleted Is Nothing) Then
                Me.A2_PS_PDFOperationCompleted = AddressOf Me.OnA2_PS_PDFOperationCompleted
            End If
            ' The async form sends the same array as the blocking A2_PS_PDF.
            Me.InvokeAsync("A2_PS_PDF", New Object(2) {LID, NextStep, hash}, Me.A2_PS_PDFOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for A2_PS_PDF.
        ''' </summary>
        Private Sub OnA2_PS_PDFOperationCompleted(ByVal arg As Object)
            ' Does nothing without subscribers.
            If (Not (Me.A2_PS_PDFCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises A2_PS_PDFCompleted with the unchanged completion data.
                RaiseEvent A2_PS_PDFCompleted(Me, New A2_PS_PDFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/A3_INFO_TXT", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function A3_INFO_TXT(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep and hash as the A3_INFO_TXT operation and waits for a Boolean
            ' reply.
            Dim results() As Object = Me.Invoke("A3_INFO_TXT", New Object(2) {LID, NextStep, hash})
            ' Unboxes the reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub A3_INFO_TXTAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' No-state overload of A3_INFO_TXTAsync.
            Me.A3_INFO_TXTAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub A3_INFO_TXTAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Caches the completion delegate on first async use.
            If (Me.A3_INFO_TXTOperationCompleted Is Nothing) Then
                Me.A3_INFO_TXTOperationCompleted = AddressOf Me.OnA3_INFO_TXTOperationCompleted
            End If
            ' Queues the request; the reply reaches A3_INFO_TXTCompleted.
            Me.InvokeAsync("A3_INFO_TXT", New Object(2) {LID, NextStep, hash}, Me.A3_INFO_TXTOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for asynchronous A3_INFO_TXT calls.
        ''' </summary>
        Private Sub OnA3_INFO_TXTOperationCompleted(ByVal arg As Object)
            ' Returns at once when the event has no handler.
            If (Not (Me.A3_INFO_TXTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards Results, Error, Cancelled and UserState unchanged.
                RaiseEvent A3_INFO_TXTCompleted(Me, New A3_INFO_TXTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/B0_PDF_TXT", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function B0_PDF_TXT(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal PdfTxtParam As String, ByVal hash As String) As Boolean
            ' Four values in signature order: LID, NextStep, PdfTxtParam, hash. The extra string
            ' sits before hash here, unlike S0_CALL_SERVICE, where it follows hash.
            Dim results() As Object = Me.Invoke("B0_PDF_TXT", New Object(3) {LID, NextStep, PdfTxtParam, hash})
            ' Unboxes the Boolean reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub B0_PDF_TXTAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal PdfTxtParam As String, ByVal hash As String)
            ' Passes Nothing as the state object.
            Me.B0_PDF_TXTAsync(LID, NextStep, PdfTxtParam, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub B0_PDF_TXTAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal PdfTxtParam As String, ByVal hash As String, ByVal userState As Object)
            ' Creates the B0_PDF_TXT callback once and keeps it.
            If (Me.B0_PDF_TXTOperationCompleted Is Nothing) Then
                Me.B0_PDF_TXTOperationCompleted = AddressOf Me.OnB0_PDF_TXTOperationCompleted
            End If
            ' Same four-element array as the blocking call, sent without waiting.
            Me.InvokeAsync("B0_PDF_TXT", New Object(3) {LID, NextStep, PdfTxtParam, hash}, Me.B0_PDF_TXTOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for B0_PDF_TXT.
        ''' </summary>
        Private Sub OnB0_PDF_TXTOperationCompleted(ByVal arg As Object)
            ' Skips the event when nobody subscribed.
            If (Not (Me.B0_PDF_TXTCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises B0_PDF_TXTCompleted with the completion data.
                RaiseEvent B0_PDF_TXTCompleted(Me, New B0_PDF_TXTCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/C0_TXT_LOAD", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function C0_TXT_LOAD(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep, hash as C0_TXT_LOAD and returns the Boolean reply.
            Dim results() As Object = Me.Invoke("C0_TXT_LOAD", New Object(2) {LID, NextStep, hash})
            ' Unboxes the first result element.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub C0_TXT_LOADAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' No-state overload.
            Me.C0_TXT_LOADAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub C0_TXT_LOADAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' The C0_TXT_LOAD delegate is built lazily.
            If (Me.C0_TXT_LOADOperationCompleted Is Nothing) Then
                Me.C0_TXT_LOADOperationCompleted = AddressOf Me.OnC0_TXT_LOADOperationCompleted
            End If
            ' Queues the request; the outcome arrives through C0_TXT_LOADCompleted.
            Me.InvokeAsync("C0_TXT_LOAD", New Object(2) {LID, NextStep, hash}, Me.C0_TXT_LOADOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for asynchronous C0_TXT_LOAD calls.
        ''' </summary>
        Private Sub OnC0_TXT_LOADOperationCompleted(ByVal arg As Object)
            ' No handler means no event.
            If (Not (Me.C0_TXT_LOADCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the completion data unchanged.
                RaiseEvent C0_TXT_LOADCompleted(Me, New C0_TXT_LOADCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/C1_SET_PARAMXML", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function C1_SET_PARAMXML(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep, hash as C1_SET_PARAMXML; the only difference from its
            ' neighbours is the operation name string.
            Dim results() As Object = Me.Invoke("C1_SET_PARAMXML", New Object(2) {LID, NextStep, hash})
            ' Unboxes the Boolean reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub C1_SET_PARAMXMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' Delegates with a Nothing state object.
            Me.C1_SET_PARAMXMLAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub C1_SET_PARAMXMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Builds the callback the first time only.
            If (Me.C1_SET_PARAMXMLOperationCompleted Is Nothing) Then
                Me.C1_SET_PARAMXMLOperationCompleted = AddressOf Me.OnC1_SET_PARAMXMLOperationCompleted
            End If
            ' Non-blocking send of the same three values.
            Me.InvokeAsync("C1_SET_PARAMXML", New Object(2) {LID, NextStep, hash}, Me.C1_SET_PARAMXMLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for C1_SET_PARAMXML.
        ''' </summary>
        Private Sub OnC1_SET_PARAMXMLOperationCompleted(ByVal arg As Object)
            ' Does nothing when nobody listens.
            If (Not (Me.C1_SET_PARAMXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises C1_SET_PARAMXMLCompleted with the unchanged data.
                RaiseEvent C1_SET_PARAMXMLCompleted(Me, New C1_SET_PARAMXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/C2_START_XML", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function C2_START_XML(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep, hash as C2_START_XML and blocks for the Boolean reply.
            Dim results() As Object = Me.Invoke("C2_START_XML", New Object(2) {LID, NextStep, hash})
            ' Unboxes the reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub C2_START_XMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' No-state overload.
            Me.C2_START_XMLAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub C2_START_XMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Lazily caches the callback.
            If (Me.C2_START_XMLOperationCompleted Is Nothing) Then
                Me.C2_START_XMLOperationCompleted = AddressOf Me.OnC2_START_XMLOperationCompleted
            End If
            ' Queues the request and returns.
            Me.InvokeAsync("C2_START_XML", New Object(2) {LID, NextStep, hash}, Me.C2_START_XMLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for C2_START_XML.
        ''' </summary>
        Private Sub OnC2_START_XMLOperationCompleted(ByVal arg As Object)
            ' Skips work with no subscribers.
            If (Not (Me.C2_START_XMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the completion data.
                RaiseEvent C2_START_XMLCompleted(Me, New C2_START_XMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/X1_CREATE_PAGE", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function X1_CREATE_PAGE(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep, hash as X1_CREATE_PAGE; the reply is Boolean.
            Dim results() As Object = Me.Invoke("X1_CREATE_PAGE", New Object(2) {LID, NextStep, hash})
            ' Unboxes the first result element.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub X1_CREATE_PAGEAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' Passes Nothing as the state object.
            Me.X1_CREATE_PAGEAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub X1_CREATE_PAGEAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Creates the callback on first use.
            If (Me.X1_CREATE_PAGEOperationCompleted Is Nothing) Then
                Me.X1_CREATE_PAGEOperationCompleted = AddressOf Me.OnX1_CREATE_PAGEOperationCompleted
            End If
            ' Non-blocking send of the three values.
            Me.InvokeAsync("X1_CREATE_PAGE", New Object(2) {LID, NextStep, hash}, Me.X1_CREATE_PAGEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for X1_CREATE_PAGE.
        ''' </summary>
        Private Sub OnX1_CREATE_PAGEOperationCompleted(ByVal arg As Object)
            ' No handler means no event and no allocation.
            If (Not (Me.X1_CREATE_PAGECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises X1_CREATE_PAGECompleted.
                RaiseEvent X1_CREATE_PAGECompleted(Me, New X1_CREATE_PAGECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/X2_CREATE_HEADER_XML", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function X2_CREATE_HEADER_XML(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep, hash as X2_CREATE_HEADER_XML and waits for a Boolean reply.
            Dim results() As Object = Me.Invoke("X2_CREATE_HEADER_XML", New Object(2) {LID, NextStep, hash})
            ' Unboxes the reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub X2_CREATE_HEADER_XMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' No-state overload.
            Me.X2_CREATE_HEADER_XMLAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub X2_CREATE_HEADER_XMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Builds the delegate once per instance.
            If (Me.X2_CREATE_HEADER_XMLOperationCompleted Is Nothing) Then
                Me.X2_CREATE_HEADER_XMLOperationCompleted = AddressOf Me.OnX2_CREATE_HEADER_XMLOperationCompleted
            End If
            ' Queues the request; the result comes back through the event.
            Me.InvokeAsync("X2_CREATE_HEADER_XML", New Object(2) {LID, NextStep, hash}, Me.X2_CREATE_HEADER_XMLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for X2_CREATE_HEADER_XML.
        ''' </summary>
        Private Sub OnX2_CREATE_HEADER_XMLOperationCompleted(ByVal arg As Object)
            ' Skips the event when no one subscribed.
            If (Not (Me.X2_CREATE_HEADER_XMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the completion data through unchanged.
                RaiseEvent X2_CREATE_HEADER_XMLCompleted(Me, New X2_CREATE_HEADER_XMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/X3_CREATE_DETAIL_XML", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function X3_CREATE_DETAIL_XML(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep, hash as X3_CREATE_DETAIL_XML; the reply is Boolean.
            Dim results() As Object = Me.Invoke("X3_CREATE_DETAIL_XML", New Object(2) {LID, NextStep, hash})
            ' Unboxes the first result element.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub X3_CREATE_DETAIL_XMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' Delegates with userState Nothing.
            Me.X3_CREATE_DETAIL_XMLAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub X3_CREATE_DETAIL_XMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Lazily creates the callback.
            If (Me.X3_CREATE_DETAIL_XMLOperationCompleted Is Nothing) Then
                Me.X3_CREATE_DETAIL_XMLOperationCompleted = AddressOf Me.OnX3_CREATE_DETAIL_XMLOperationCompleted
            End If
            ' Non-blocking form of the same request.
            Me.InvokeAsync("X3_CREATE_DETAIL_XML", New Object(2) {LID, NextStep, hash}, Me.X3_CREATE_DETAIL_XMLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for X3_CREATE_DETAIL_XML.
        ''' </summary>
        Private Sub OnX3_CREATE_DETAIL_XMLOperationCompleted(ByVal arg As Object)
            ' No subscribers, no event.
            If (Not (Me.X3_CREATE_DETAIL_XMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises X3_CREATE_DETAIL_XMLCompleted.
                RaiseEvent X3_CREATE_DETAIL_XMLCompleted(Me, New X3_CREATE_DETAIL_XMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/X4_CREATE_FOOTER_XML", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function X4_CREATE_FOOTER_XML(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep, hash as X4_CREATE_FOOTER_XML and blocks for the Boolean reply.
            Dim results() As Object = Me.Invoke("X4_CREATE_FOOTER_XML", New Object(2) {LID, NextStep, hash})
            ' Unboxes the reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub X4_CREATE_FOOTER_XMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' No-state overload.
            Me.X4_CREATE_FOOTER_XMLAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub X4_CREATE_FOOTER_XMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Caches the callback on first use.
            If (Me.X4_CREATE_FOOTER_XMLOperationCompleted Is Nothing) Then
                Me.X4_CREATE_FOOTER_XMLOperationCompleted = AddressOf Me.OnX4_CREATE_FOOTER_XMLOperationCompleted
            End If
            ' Queues the request and returns at once.
            Me.InvokeAsync("X4_CREATE_FOOTER_XML", New Object(2) {LID, NextStep, hash}, Me.X4_CREATE_FOOTER_XMLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for X4_CREATE_FOOTER_XML.
        ''' </summary>
        Private Sub OnX4_CREATE_FOOTER_XMLOperationCompleted(ByVal arg As Object)
            ' Returns without raising when nobody listens.
            If (Not (Me.X4_CREATE_FOOTER_XMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the completion data.
                RaiseEvent X4_CREATE_FOOTER_XMLCompleted(Me, New X4_CREATE_FOOTER_XMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/X5_CREATE_XML", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function X5_CREATE_XML(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep, hash as X5_CREATE_XML; the reply is Boolean.
            Dim results() As Object = Me.Invoke("X5_CREATE_XML", New Object(2) {LID, NextStep, hash})
            ' Unboxes the first result element.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub X5_CREATE_XMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' Passes Nothing as the state object.
            Me.X5_CREATE_XMLAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub X5_CREATE_XMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Builds the delegate the first time only.
            If (Me.X5_CREATE_XMLOperationCompleted Is Nothing) Then
                Me.X5_CREATE_XMLOperationCompleted = AddressOf Me.OnX5_CREATE_XMLOperationCompleted
            End If
            ' Non-blocking send of the three values.
            Me.InvokeAsync("X5_CREATE_XML", New Object(2) {LID, NextStep, hash}, Me.X5_CREATE_XMLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for X5_CREATE_XML.
        ''' </summary>
        Private Sub OnX5_CREATE_XMLOperationCompleted(ByVal arg As Object)
            ' Skips the event with no subscribers.
            If (Not (Me.X5_CREATE_XMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises X5_CREATE_XMLCompleted with unchanged data.
                RaiseEvent X5_CREATE_XMLCompleted(Me, New X5_CREATE_XMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/D0_CREATE_PDF", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function D0_CREATE_PDF(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal First As Integer, ByVal Last As Integer, ByVal hash As String) As Boolean
            ' Five values go out in signature order: LID, NextStep, First, Last, hash. First and
            ' Last are two separate Integers placed between NextStep and hash, so swapping them at
            ' the call site compiles without complaint.
            Dim results() As Object = Me.Invoke("D0_CREATE_PDF", New Object(4) {LID, NextStep, First, Last, hash})
            ' Unboxes the Boolean reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub D0_CREATE_PDFAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal First As Integer, ByVal Last As Integer, ByVal hash As String)
            ' No-state overload forwarding all five values.
            Me.D0_CREATE_PDFAsync(LID, NextStep, First, Last, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub D0_CREATE_PDFAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal First As Integer, ByVal Last As Integer, ByVal hash As String, ByVal userState As Object)
            ' Lazily creates the D0_CREATE_PDF callback.
            If (Me.D0_CREATE_PDFOperationCompleted Is Nothing) Then
                Me.D0_CREATE_PDFOperationCompleted = AddressOf Me.OnD0_CREATE_PDFOperationCompleted
            End If
            ' Sends the same five-element array without waiting.
            Me.InvokeAsync("D0_CREATE_PDF", New Object(4) {LID, NextStep, First, Last, hash}, Me.D0_CREATE_PDFOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for D0_CREATE_PDF.
        ''' </summary>
        Private Sub OnD0_CREATE_PDFOperationCompleted(ByVal arg As Object)
            ' Does nothing when the event has no handler.
            If (Not (Me.D0_CREATE_PDFCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises D0_CREATE_PDFCompleted with the completion data.
                RaiseEvent D0_CREATE_PDFCompleted(Me, New D0_CREATE_PDFCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/X6_EDIT_XML", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function X6_EDIT_XML(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep, hash as X6_EDIT_XML and waits for a Boolean reply.
            Dim results() As Object = Me.Invoke("X6_EDIT_XML", New Object(2) {LID, NextStep, hash})
            ' Unboxes the reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub X6_EDIT_XMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' Delegates with a Nothing state object.
            Me.X6_EDIT_XMLAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub X6_EDIT_XMLAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Builds the callback once.
            If (Me.X6_EDIT_XMLOperationCompleted Is Nothing) Then
                Me.X6_EDIT_XMLOperationCompleted = AddressOf Me.OnX6_EDIT_XMLOperationCompleted
            End If
            ' Queues the request; the outcome arrives through the event.
            Me.InvokeAsync("X6_EDIT_XML", New Object(2) {LID, NextStep, hash}, Me.X6_EDIT_XMLOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for X6_EDIT_XML.
        ''' </summary>
        Private Sub OnX6_EDIT_XMLOperationCompleted(ByVal arg As Object)
            ' Skips work with no subscribers.
            If (Not (Me.X6_EDIT_XMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the completion data unchanged.
                RaiseEvent X6_EDIT_XMLCompleted(Me, New X6_EDIT_XMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/E0_XML_ZIP_BASE", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function E0_XML_ZIP_BASE(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep, hash as E0_XML_ZIP_BASE; the reply is Boolean.
            Dim results() As Object = Me.Invoke("E0_XML_ZIP_BASE", New Object(2) {LID, NextStep, hash})
            ' Unboxes the first result element.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub E0_XML_ZIP_BASEAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' No-state overload.
            Me.E0_XML_ZIP_BASEAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub E0_XML_ZIP_BASEAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Lazily caches the callback.
            If (Me.E0_XML_ZIP_BASEOperationCompleted Is Nothing) Then
                Me.E0_XML_ZIP_BASEOperationCompleted = AddressOf Me.OnE0_XML_ZIP_BASEOperationCompleted
            End If
            ' Non-blocking send of the same three values.
            Me.InvokeAsync("E0_XML_ZIP_BASE", New Object(2) {LID, NextStep, hash}, Me.E0_XML_ZIP_BASEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for E0_XML_ZIP_BASE.
        ''' </summary>
        Private Sub OnE0_XML_ZIP_BASEOperationCompleted(ByVal arg As Object)
            ' No subscribers, no event.
            If (Not (Me.E0_XML_ZIP_BASECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises E0_XML_ZIP_BASECompleted.
                RaiseEvent E0_XML_ZIP_BASECompleted(Me, New E0_XML_ZIP_BASECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/X7_XML_DATA_READ", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function X7_XML_DATA_READ(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String) As Boolean
            ' Sends LID, NextStep, hash as X7_XML_DATA_READ and blocks for the Boolean reply.
            Dim results() As Object = Me.Invoke("X7_XML_DATA_READ", New Object(2) {LID, NextStep, hash})
            ' Unboxes the reply.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub X7_XML_DATA_READAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String)
            ' Passes Nothing as the state object.
            Me.X7_XML_DATA_READAsync(LID, NextStep, hash, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub X7_XML_DATA_READAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal userState As Object)
            ' Creates the callback on first use.
            If (Me.X7_XML_DATA_READOperationCompleted Is Nothing) Then
                Me.X7_XML_DATA_READOperationCompleted = AddressOf Me.OnX7_XML_DATA_READOperationCompleted
            End If
            ' Queues the request and returns immediately.
            Me.InvokeAsync("X7_XML_DATA_READ", New Object(2) {LID, NextStep, hash}, Me.X7_XML_DATA_READOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for X7_XML_DATA_READ.
        ''' </summary>
        Private Sub OnX7_XML_DATA_READOperationCompleted(ByVal arg As Object)
            ' Returns without raising when nobody listens.
            If (Not (Me.X7_XML_DATA_READCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the completion data to subscribers.
                RaiseEvent X7_XML_DATA_READCompleted(Me, New X7_XML_DATA_READCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://xmlservice.lordavex.hu/S0_CALL_SERVICE", RequestNamespace:="http://xmlservice.lordavex.hu", ResponseNamespace:="http://xmlservice.lordavex.hu", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function S0_CALL_SERVICE(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal InParam As String) As String
            ' Four values in signature order: LID, NextStep, hash, InParam. Here hash comes before
            ' the extra string, the reverse of B0_PDF_TXT, so the two arrays are not
            ' interchangeable. The reply is a String.
            Dim results() As Object = Me.Invoke("S0_CALL_SERVICE", New Object(3) {LID, NextStep, hash, InParam})
            ' Casts the first result element to String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub S0_CALL_SERVICEAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal InParam As String)
            ' No-state overload forwarding all four values.
            Me.S0_CALL_SERVICEAsync(LID, NextStep, hash, InParam, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub S0_CALL_SERVICEAsync(ByVal LID As Integer, ByVal NextStep As Boolean, ByVal hash As String, ByVal InParam As String, ByVal userState As Object)
            ' Lazily creates the S0_CALL_SERVICE callback.
            If (Me.S0_CALL_SERVICEOperationCompleted Is Nothing) Then
                Me.S0_CALL_SERVICEOperationCompleted = AddressOf Me.OnS0_CALL_SERVICEOperationCompleted
            End If
            ' Sends the same four-element array without waiting.
            Me.InvokeAsync("S0_CALL_SERVICE", New Object(3) {LID, NextStep, hash, InParam}, Me.S0_CALL_SERVICEOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for S0_CALL_SERVICE.
        ''' </summary>
        Private Sub OnS0_CALL_SERVICEOperationCompleted(ByVal arg As Object)
            ' Skips the event when nobody subscribed.
            If (Not (Me.S0_CALL_SERVICECompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises S0_CALL_SERVICECompleted with Results, Error, Cancelled and UserState
                ' unchanged.
                RaiseEvent S0_CALL_SERVICECompleted(Me, New S0_CALL_SERVICECompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending asynchronous call that was started with this same userState
            ' object. The matching Completed event reports the outcome through its Cancelled flag.
            ' Calls started through the overloads without state all carry Nothing, so they cannot
            ' be told apart by this method.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats an address as local when its host is localhost, in any letter case, and its port
        ''' is 1024 or higher. The constructor and the Url setter use this test to decide when
        ''' default credentials are switched on automatically and when that choice is undone.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing address returns False before System.Uri is reached, since the Uri
            ' constructor rejects Nothing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed address makes the Uri constructor throw UriFormatException,
            ' which propagates out of the constructor or the Url setter that called this method.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Any other combination, including a remote host on a high port, counts as not local.
            Return false
        End Function
    End Class
    
End Namespace
