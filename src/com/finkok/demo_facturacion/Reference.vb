Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.finkok.demo_facturacion
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0")>  _
    Public Delegate Sub query_pendingCompletedEventHandler(ByVal sender As Object, ByVal e As query_pendingCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0")>  _
    Public Delegate Sub quick_stampCompletedEventHandler(ByVal sender As Object, ByVal e As quick_stampCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0")>  _
    Public Delegate Sub sign_stampCompletedEventHandler(ByVal sender As Object, ByVal e As sign_stampCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0")>  _
    Public Delegate Sub stampCompletedEventHandler(ByVal sender As Object, ByVal e As stampCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0")>  _
    Public Delegate Sub stampedCompletedEventHandler(ByVal sender As Object, ByVal e As stampedCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Application", [Namespace]:="http://facturacion.finkok.com/stamp")>  _
    Partial Public Class StampSOAP
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor runs first and sets the protocol defaults. Only after that is
            ' the endpoint assigned.
            MyBase.New
            ' Each new instance targets the demo stamp endpoint. To reach another host, set Url
            ' after construction and before calling stamp or stamped.
            Me.Url = "https://demo-facturacion.finkok.com/servicios/soap/stamp"
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function stamp(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://facturacion.finkok.com/stamp")> ByVal stamp1 As stamp) As <System.Xml.Serialization.XmlElementAttribute("stampResponse", [Namespace]:="http://facturacion.finkok.com/stamp")> stampResponse
            Dim results() As Object = Me.Invoke("stamp", New Object() {stamp1})
            ' The stampResponse body element is deserialized into a stampResponse. If the reply
            ' has no stampResult element, that property stays Nothing, and reading UUID, SatSeal
            ' or Incidencias through it throws a NullReferenceException.
            Return CType(results(0),stampResponse)
        End Function
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function stamped(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://facturacion.finkok.com/stamp")> ByVal stamped1 As stamped) As <System.Xml.Serialization.XmlElementAttribute("stampedResponse", [Namespace]:="http://facturacion.finkok.com/stamp")> stampedResponse
            ' Both operations send an empty SOAPAction. The only thing that tells this request
            ' apart from a stamp request is its body element name, stamped. Its xml bytes are
            ' base64-encoded in the same way.
            Dim results() As Object = Me.Invoke("stamped", New Object() {stamped1})
            ' stampedResult has the same AcuseRecepcionCFDI type as stampResult, so one routine
            ' can read the xml, UUID, Fecha, SatSeal, NoCertificadoSAT and Incidencias from either
            ' reply.
            Return CType(results(0),stampedResponse)
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://facturacion.finkok.com/stamp")>  _
    Partial Public Class stamp
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Public Property xml() As Byte()
        
        '''<remarks/>
        Public Property username() As String
        
        '''<remarks/>
        Public Property password() As String
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://facturacion.finkok.com/stamp")>  _
    Partial Public Class stampResponse
        
        '''<remarks/>
        Public Property stampResult() As AcuseRecepcionCFDI
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://facturacion.finkok.com/stamp")>  _
    Partial Public Class stamped
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Public Property xml() As Byte()
        
        '''<remarks/>
        Public Property username() As String
        
        '''<remarks/>
        Public Property password() As String
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://facturacion.finkok.com/stamp")>  _
    Partial Public Class stampedResponse
        
        '''<remarks/>
        Public Property stampedResult() As AcuseRecepcionCFDI
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="apps.services.soap.core.views")>  _
    Partial Public Class AcuseRecepcionCFDI
        
        '''<remarks/>
        Public Property xml() As String
        
        '''<remarks/>
        Public Property UUID() As String
        
        '''<remarks/>
        Public Property Fecha() As String
        
        '''<remarks/>
        Public Property SatSeal() As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="apps.services.soap.core.views")> Public Property Incidencias() As Incidencia()
        
        '''<remarks/>
        Public Property NoCertificadoSAT() As String
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="apps.services.soap.core.views")>  _
    Partial Public Class Incidencia
        
        '''<remarks/>
        Public Property CodigoError() As String
        
        '''<remarks/>
        Public Property MensajeIncidencia() As String
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class query_pendingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is the only element that Result reads.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor is Friend, so only this assembly creates these arguments. A non-Nothing
        ''' exception or a true cancelled makes Result throw.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Object
            Get
                ' The call throws InvalidOperationException if the operation was cancelled, or
                ' TargetInvocationException wrapping Error if it failed. Either way it runs before
                ' results is indexed.
                Me.RaiseExceptionIfNecessary
                ' Result is typed Object, so the value comes back as it was deserialized, with no
                ' type check, and the caller has to cast it.
                Return CType(Me.results(0),Object)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class quick_stampCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 of this array is what Result returns.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The base class stores exception, cancelled and userState. Result consults them before it
        ''' reads results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Object
            Get
                ' A cancelled or failed operation throws here instead of returning element 0.
                Me.RaiseExceptionIfNecessary
                ' There is no typed result, so the caller casts the returned Object itself.
                Return CType(Me.results(0),Object)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class sign_stampCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the values handed over when the operation completed. Only element 0 is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' This is Friend, so only this assembly constructs it. The cancelled and exception values
        ''' control whether Result throws.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Object
            Get
                ' Reading Result after a cancellation or an error throws. Check Cancelled and
                ' Error first to avoid the exception.
                Me.RaiseExceptionIfNecessary
                ' The value is returned untyped, as an Object.
                Return CType(Me.results(0),Object)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class stampCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to hold a stampResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The base class keeps exception, cancelled and userState. userState lets a handler match
        ''' this completion to the call that started it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As stampResponse
            Get
                ' The call throws if the operation was cancelled or failed, before the cast below
                ' is attempted.
                Me.RaiseExceptionIfNecessary
                ' If element 0 is Nothing, Result is Nothing. Any type other than stampResponse
                ' throws InvalidCastException.
                Return CType(Me.results(0),stampResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class stampedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to hold a stampedResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' This is Friend, so only this assembly builds it. Error, Cancelled and UserState come
        ''' from the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As stampedResponse
            Get
                ' Cancellation or a stored exception throws here, so results is read only after a
                ' normal completion.
                Me.RaiseExceptionIfNecessary
                ' If element 0 is Nothing, Result is Nothing. Any other type than stampedResponse
                ' throws InvalidCastException.
                Return CType(Me.results(0),stampedResponse)
            End Get
        End Property
    End Class
    
End Namespace
