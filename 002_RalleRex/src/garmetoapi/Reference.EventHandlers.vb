' Defines callback signatures for the event-based asynchronous calls of an ASMX web-service proxy.
' In that standard pattern, each delegate types a Completed event that is raised when the matching
' async call finishes, with the proxy as sender and a typed args object carrying the result.
Option Strict On
Option Explicit On


Namespace garmetoapi
    
    ''' <summary>
    ''' Handlers in this pattern check e.Error and e.Cancelled before reading the result, since
    ''' reading it after a failure throws.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetAirWebpriceCompletedEventHandler(ByVal sender As Object, ByVal e As GetAirWebpriceCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetCTPFirstCompletedEventHandler(ByVal sender As Object, ByVal e As GetCTPFirstCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetCTPFirstNewCompletedEventHandler(ByVal sender As Object, ByVal e As GetCTPFirstNewCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetCTPSecCompletedEventHandler(ByVal sender As Object, ByVal e As GetCTPSecCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetPL_GjFlexCompletedEventHandler(ByVal sender As Object, ByVal e As GetPL_GjFlexCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetPL_GjFlex_NEXTCompletedEventHandler(ByVal sender As Object, ByVal e As GetPL_GjFlex_NEXTCompletedEventArgs)
    
    ''' <summary>
    ''' Completed events are raised on the context captured when the call began, so UI handlers can
    ''' update controls directly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub QeuryQrecordCompletedEventHandler(ByVal sender As Object, ByVal e As QeuryQrecordCompletedEventArgs)
    
End Namespace
