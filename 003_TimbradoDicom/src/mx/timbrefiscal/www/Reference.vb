Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mx.timbrefiscal.www
    
    ''' <summary>
    ''' Client for the stamping service over document/literal SOAP with bare parameters. It sends
    ''' the CFDI file's bytes with the basic data and reads back the SAT's TimbreFiscalDigital.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="TimbradoCFDIBinding", [Namespace]:="http://www.timbrefiscal.mx/ws/timbrado")>  _
    Public Class TimbradoCFDI
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each new client takes its endpoint from the application settings under the
        ''' TimbradoDicom_mx_timbrefiscal_www_TimbradoCFDI key; Url can still be changed afterwards,
        ''' and the next call uses whatever value it holds then.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.TimbradoDicom_mx_timbrefiscal_www_TimbradoCFDI
        End Sub
        
        ''' <summary>
        ''' With document/literal and bare parameters, the request object itself becomes the one
        ''' element in the SOAP body, named after the parameter and qualified by the timbrado
        ''' namespace, rather than being wrapped in an element named after the operation. The
        ''' reply's body element must be TimbreFiscalDigital in its own namespace for it to be read
        ''' back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.timbrefiscal.mx/ws/timbrado/timbradoCFD", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function timbradoCFD(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.timbrefiscal.mx/ns/timbrado")> ByVal RequestTimbradoCFD As RequestTimbradoCFDType) As <System.Xml.Serialization.XmlElementAttribute("TimbreFiscalDigital", [Namespace]:="http://www.sat.gob.mx/TimbreFiscalDigital")> TimbreFiscalDigital
            ' A SOAP fault from the service surfaces as an exception here.
            Dim results() As Object = Me.Invoke("timbradoCFD", New Object() {RequestTimbradoCFD})
            ' Invoke returns the deserialized reply parts in order, so the stamp is the first and
            ' only item.
            Return CType(results(0),TimbreFiscalDigital)
        End Function
    End Class
    
    ''' <summary>
    ''' Forms the request's body element: InfoBasica and Documento become child elements and RefID
    ''' an attribute on it, so a single call carries the parties, the file and RefID together.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.timbrefiscal.mx/ns/timbrado")>  _
    Public Class RequestTimbradoCFDType
        
        Private infoBasicaField As InfoBasicaType
        
        Private documentoField As DocumentoType
        
        ''' <summary>
        ''' While this is Nothing, the RefID attribute is left out of the request entirely.
        ''' </summary>
        Private refIDField As String
        
        Public Property InfoBasica() As InfoBasicaType
            Get
                Return Me.infoBasicaField
            End Get
            Set
                Me.infoBasicaField = value
            End Set
        End Property
        
        Public Property Documento() As DocumentoType
            Get
                Return Me.documentoField
            End Get
            Set
                Me.documentoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property RefID() As String
            Get
                Return Me.refIDField
            End Get
            Set
                Me.refIDField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Its three values are written as attributes of the InfoBasica element, not as child elements;
    ''' any that is Nothing is omitted from the XML rather than sent empty.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.timbrefiscal.mx/ns/timbrado")>  _
    Public Class InfoBasicaType
        
        Private rfcEmisorField As String
        
        Private rfcReceptorField As String
        
        Private serieField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property RfcEmisor() As String
            Get
                Return Me.rfcEmisorField
            End Get
            Set
                Me.rfcEmisorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property RfcReceptor() As String
            Get
                Return Me.rfcReceptorField
            End Get
            Set
                Me.rfcReceptorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property Serie() As String
            Get
                Return Me.serieField
            End Get
            Set
                Me.serieField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The file travels as one base64Binary element, so every 3 bytes of the file become 4
    ''' characters in the request; a 30,000-byte CFDI, for example, is sent as 40,000 characters.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.timbrefiscal.mx/ns/timbrado")>  _
    Public Class DocumentoType
        
        Private archivoField() As Byte
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property Archivo() As Byte()
            Get
                Return Me.archivoField
            End Get
            Set
                Me.archivoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The SAT's stamp, read from the attributes of the TimbreFiscalDigital element.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.sat.gob.mx/TimbreFiscalDigital")>  _
    Public Class TimbreFiscalDigital
        
        ''' <summary>
        ''' All six values are kept as strings, the stamp date included, so reading the reply
        ''' neither parses nor checks any of them; an attribute absent from the reply leaves its
        ''' field Nothing.
        ''' </summary>
        Private versionField As String
        
        Private uUIDField As String
        
        Private fechaTimbradoField As String
        
        Private selloCFDField As String
        
        Private noCertificadoSATField As String
        
        Private selloSATField As String
        
        ''' <summary>
        ''' Each property name doubles as the attribute name, case included, because no name is
        ''' given to the attribute; renaming version to Version, for instance, would leave it
        ''' Nothing after every reply.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property UUID() As String
            Get
                Return Me.uUIDField
            End Get
            Set
                Me.uUIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property FechaTimbrado() As String
            Get
                Return Me.fechaTimbradoField
            End Get
            Set
                Me.fechaTimbradoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property selloCFD() As String
            Get
                Return Me.selloCFDField
            End Get
            Set
                Me.selloCFDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property noCertificadoSAT() As String
            Get
                Return Me.noCertificadoSATField
            End Get
            Set
                Me.noCertificadoSATField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property selloSAT() As String
            Get
                Return Me.selloSATField
            End Get
            Set
                Me.selloSATField = value
            End Set
        End Property
    End Class
End Namespace
