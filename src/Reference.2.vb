Option Strict On
Option Explicit On



''' <summary>
''' These are handler shapes for VerCheck and Updater completion. Each takes its own event-args
''' type.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub VerCheckCompletedEventHandler(ByVal sender As Object, ByVal e As VerCheckCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub UpdaterCompletedEventHandler(ByVal sender As Object, ByVal e As UpdaterCompletedEventArgs)
