Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.facturadorelectronico.app
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0")>  _
    Public Delegate Sub cancelarComprobanteCompletedEventHandler(ByVal sender As Object, ByVal e As cancelarComprobanteCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0")>  _
    Public Delegate Sub obtenerTimbradoCompletedEventHandler(ByVal sender As Object, ByVal e As obtenerTimbradoCompletedEventArgs)
    
End Namespace
