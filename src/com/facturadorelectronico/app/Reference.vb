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
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="wsTimbradoSoap", [Namespace]:="http://app.facturadorelectronico.com/")>  _
    Partial Public Class wsTimbrado
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://app.facturadorelectronico.com/obtenerTimbrado", RequestNamespace:="http://app.facturadorelectronico.com/", ResponseNamespace:="http://app.facturadorelectronico.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function obtenerTimbrado(ByVal xml As String, ByVal usuario As String, ByVal password As String) As System.Xml.XmlNode
            ' Invoke writes the three strings as child elements of a wrapper element named
            ' obtenerTimbrado, which is the Wrapped style, and posts it to Url with the SOAPAction
            ' given in the attribute. A SOAP fault comes back as a SoapException thrown here, so
            ' the next line runs only for a normal reply.
            Dim results() As Object = Me.Invoke("obtenerTimbrado", New Object() {xml, usuario, password})
            ' Element 0 of the result array is the response's return element, passed back as a raw
            ' XmlNode. No typed object is built, so the caller reads the stamp data from the node
            ' itself.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class cancelarComprobanteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Filled once by the constructor. Result reads only element 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly can create these arguments. The
        ''' exception and cancelled values decide whether Result throws.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' RaiseExceptionIfNecessary throws an InvalidOperationException when Cancelled is
                ' set, or a TargetInvocationException that wraps Error when an exception was
                ' stored. Result therefore returns a value only after a call that finished
                ' normally.
                Me.RaiseExceptionIfNecessary
                ' If element 0 is Nothing, Nothing passes through. A value of any other type than
                ' XmlNode throws InvalidCastException.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class obtenerTimbradoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This has the same layout as in cancelarComprobanteCompletedEventArgs. Element 0 carries
        ''' the XmlNode returned by obtenerTimbrado.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The base class keeps exception, cancelled and userState and exposes them as Error,
        ''' Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' The check runs before the array is touched, so results is never indexed after a
                ' failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
End Namespace
