Option Strict On
Option Explicit On


Namespace vcheckserv
    
    ''' <summary>
    ''' This has the same shape as xmlPost.VerCheckCompletedEventHandler, but it is a distinct type
    ''' and cannot be assigned to it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub VerCheckCompletedEventHandler(ByVal sender As Object, ByVal e As VerCheckCompletedEventArgs)
End Namespace
