Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mx.timbrefiscal.cancela
    
    ''' <summary>
    ''' Client for the invoice service over document/literal SOAP with bare parameters. The single
    ''' request object is the whole message body, so its element name and namespace must match the
    ''' service schema exactly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="BuzonFiscalCorporativoBinding", [Namespace]:="http://www.buzonfiscal.com/bf/ws/bfcorp/32")>  _
    Public Class BuzonFiscalCorporativoWS
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the completion callback for generaCFDi calls made without blocking. It stays
        ''' Nothing until the first generaCFDiAsync call creates it, and every later call reuses the
        ''' same delegate.
        ''' </summary>
        Private generaCFDiOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the completion callback for cancelaCFDi calls made without blocking, in the same
        ''' way. It is created on the first cancelaCFDiAsync call and reused afterwards.
        ''' </summary>
        Private cancelaCFDiOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Same rule as the other client. It is True once the caller sets credentials or the
        ''' starting URL is not local. While False, leaving localhost turns default credentials off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Builds the client against the endpoint stored in application settings. Credential
        ''' handling depends on whether that starting address is local, as the steps below decide.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowed Url setter below, not straight to the base
            ' class. That setter can switch off default credentials only when the previous address
            ' was local.
            Me.Url = My.MySettings.Default.TimbradoDicom_mx_timbrefiscal_cancela_BuzonFiscalCorporativoWS
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment uses the shadowed setter, which marks the flag True. The next
                ' line resets the flag to False, so these two lines must stay in this order.
                Me.UseDefaultCredentials = true
                ' The flag stays False so that a later move to a remote address turns default
                ' credentials off. For example, the settings give localhost:8080, then Url is set
                ' to a remote host, and the setter clears the credentials.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote starting address counts as an explicit choice. Because of this, later
                ' Url changes never touch UseDefaultCredentials on their own.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' The old address is read before MyBase.Url is replaced. Swapping the order would
                ' compare the new URL with itself.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes MyBase directly rather than the shadowed property, so the flag
                    ' stays False. Moving back to a local address later does not turn default
                    ' credentials back on.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any set counts as an explicit choice, even one that repeats the current value. After it,
        ''' the Url setter no longer changes credentials.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised once per finished generaCFDiAsync call, on the context that InvokeAsync captured
        ''' when the call started.
        ''' </summary>
        Public Event generaCFDiCompleted As generaCFDiCompletedEventHandler
        
        ''' <summary>
        ''' Raised once per finished cancelaCFDiAsync call, on the context that InvokeAsync captured
        ''' when the call started.
        ''' </summary>
        Public Event cancelaCFDiCompleted As cancelaCFDiCompletedEventHandler
        
        ''' <summary>
        ''' The first argument is the SOAPAction header value sent with the request. With Bare
        ''' style, the request element is named after the parameter and the reply is read from the
        ''' ResponseGeneraCFDi element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.buzonfiscal.com/CorporativoWS3.1/generaCFDi", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function generaCFDi(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/bfcorp/32")> ByVal RequestGeneraCFDi As RequestGeneraCFDiType) As <System.Xml.Serialization.XmlElementAttribute("ResponseGeneraCFDi", [Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/bfcorp/32")> ResponseGeneraCFDiType
            ' The single result slot holds the whole response object. A SOAP fault from the
            ' service surfaces as an exception here, not as a returned value.
            Dim results() As Object = Me.Invoke("generaCFDi", New Object() {RequestGeneraCFDi})
            ' results(0) is the deserialized ResponseGeneraCFDi element. Its type declares no
            ' members, so no content inside that element is mapped to a property.
            Return CType(results(0),ResponseGeneraCFDiType)
        End Function
        
        Public Overloads Sub generaCFDiAsync(ByVal RequestGeneraCFDi As RequestGeneraCFDiType)
            ' Passes Nothing as userState. A call started this way can only be matched by
            ' CancelAsync(Nothing).
            Me.generaCFDiAsync(RequestGeneraCFDi, Nothing)
        End Sub
        
        ''' <summary>
        ''' The callback is built once and reused. userState returns in the event args and
        ''' identifies the call to CancelAsync.
        ''' </summary>
        Public Overloads Sub generaCFDiAsync(ByVal RequestGeneraCFDi As RequestGeneraCFDiType, ByVal userState As Object)
            If (Me.generaCFDiOperationCompleted Is Nothing) Then
                ' The delegate wraps this instance's handler, so completions are routed back to
                ' this client object.
                Me.generaCFDiOperationCompleted = AddressOf Me.OngeneraCFDiOperationCompleted
            End If
            ' Returns at once without waiting. When the call ends, the callback gets an
            ' InvokeCompletedEventArgs that carries the results, any error, the cancel flag and
            ' the userState.
            Me.InvokeAsync("generaCFDi", New Object() {RequestGeneraCFDi}, Me.generaCFDiOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync calls this on completion. arg is the InvokeCompletedEventArgs built for that
        ''' call.
        ''' </summary>
        Private Sub OngeneraCFDiOperationCompleted(ByVal arg As Object)
            ' Without a handler, the response and any error are discarded silently.
            If (Not (Me.generaCFDiCompletedEvent) Is Nothing) Then
                ' The cast matches the argument type that InvokeAsync hands to its callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error and Cancelled are copied into typed args without being checked
                ' here. Any stored error is thrown only when a handler reads Result.
                RaiseEvent generaCFDiCompleted(Me, New generaCFDiCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding as generaCFDi, but with its own SOAPAction header. The reply is read from
        ''' the ResponseCancelaCFDi element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.buzonfiscal.com/CorporativoWS3.1/cancelaCFDi", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function cancelaCFDi(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/bfcorp/32")> ByVal RequestCancelaCFDi As RequestCancelaCFDiType) As <System.Xml.Serialization.XmlElementAttribute("ResponseCancelaCFDi", [Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/bfcorp/32")> ResponseCancelaCFDiType
            ' A normal return only means a response arrived. Inspect canceled and Result.Message
            ' on it to learn the outcome.
            Dim results() As Object = Me.Invoke("cancelaCFDi", New Object() {RequestCancelaCFDi})
            ' The cast gives the caller Result, canceled and fecha. Read fecha only when
            ' fechaSpecified is True.
            Return CType(results(0),ResponseCancelaCFDiType)
        End Function
        
        Public Overloads Sub cancelaCFDiAsync(ByVal RequestCancelaCFDi As RequestCancelaCFDiType)
            ' Passes Nothing as userState, the same as the generaCFDiAsync overload with a single
            ' argument.
            Me.cancelaCFDiAsync(RequestCancelaCFDi, Nothing)
        End Sub
        
        Public Overloads Sub cancelaCFDiAsync(ByVal RequestCancelaCFDi As RequestCancelaCFDiType, ByVal userState As Object)
            If (Me.cancelaCFDiOperationCompleted Is Nothing) Then
                ' The delegate is created on first use and then kept for every later
                ' cancelaCFDiAsync call.
                Me.cancelaCFDiOperationCompleted = AddressOf Me.OncancelaCFDiOperationCompleted
            End If
            ' Returns at once. The outcome arrives only through cancelaCFDiCompleted, and only if
            ' a handler is attached.
            Me.InvokeAsync("cancelaCFDi", New Object() {RequestCancelaCFDi}, Me.cancelaCFDiOperationCompleted, userState)
        End Sub
        
        Private Sub OncancelaCFDiOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the completed call's response and any error are dropped.
            If (Not (Me.cancelaCFDiCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args' Result property throws the stored Error before it returns the
                ' response.
                RaiseEvent cancelaCFDiCompleted(Me, New cancelaCFDiCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which matches a pending call by the userState given to an
        ''' Async overload.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' True only for localhost on port 1024 or above. Nothing gives False, and a URL the Uri
        ''' constructor cannot parse throws.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or an empty string returns early, so the Uri constructor never sees them.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' The type lives in one namespace while its two child elements are written in two others. The
    ''' namespace is part of each element's identity on the wire, so changing any of these strings
    ''' makes the service see unknown elements.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/bfcorp/32"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3053")>  _
    Public Class RequestGeneraCFDiType
        
        ''' <summary>
        ''' Written as the InfoBasica child element in the remision namespace. Nothing omits the
        ''' element.
        ''' </summary>
        Private infoBasicaField As InfoBasicaComplexType
        
        ''' <summary>
        ''' Written as the Documento child element in its own namespace, set on the property below.
        ''' </summary>
        Private documentoField As DocumentoType
        
        ''' <summary>
        ''' This Namespace overrides the class's bfcorp namespace for this one element only.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/remision/52")>  _
        Public Property InfoBasica() As InfoBasicaComplexType
            Get
                Return Me.infoBasicaField
            End Get
            Set
                Me.infoBasicaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DocumentoType declares no members, so a non-Nothing value writes an empty Documento
        ''' element. Nothing omits it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/RequestGeneraCFDI")>  _
        Public Property Documento() As DocumentoType
            Get
                Return Me.documentoField
            End Get
            Set
                Me.documentoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the request's identifying data as attributes on InfoBasica. InfoEspecial entries are
    ''' its only child elements.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3053"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/remision/52")>  _
    Public Class InfoBasicaComplexType
        
        ''' <summary>
        ''' Written as repeated InfoEspecial elements with no wrapper. Nothing or an empty array
        ''' writes none.
        ''' </summary>
        Private infoEspecialField() As InfoEspecialComplexType
        
        ''' <summary>
        ''' String attributes left as Nothing are omitted from the XML rather than sent empty.
        ''' </summary>
        Private rfcEmisorField As String
        
        Private rfcReceptorField As String
        
        Private rfcSolicitanteField As String
        
        Private serieField As String
        
        Private aliasSucursalField As String
        
        Private refIDField As String
        
        ''' <summary>
        ''' folio is written independently of asignaFolio. No relation between the two is checked
        ''' here.
        ''' </summary>
        Private folioField As String
        
        ''' <summary>
        ''' asignaFolio has no Specified companion, so it is always written. False is sent when it
        ''' was never set.
        ''' </summary>
        Private asignaFolioField As Boolean
        
        ''' <summary>
        ''' The element name is given explicitly, so each array entry is written as a sibling
        ''' InfoEspecial element with no wrapping element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("InfoEspecial")>  _
        Public Property InfoEspecial() As InfoEspecialComplexType()
            Get
                Return Me.infoEspecialField
            End Get
            Set
                Me.infoEspecialField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlAttribute without a Namespace writes an unqualified attribute, so no prefix appears
        ''' on it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property rfcEmisor() As String
            Get
                Return Me.rfcEmisorField
            End Get
            Set
                Me.rfcEmisorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property rfcReceptor() As String
            Get
                Return Me.rfcReceptorField
            End Get
            Set
                Me.rfcReceptorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property rfcSolicitante() As String
            Get
                Return Me.rfcSolicitanteField
            End Get
            Set
                Me.rfcSolicitanteField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property serie() As String
            Get
                Return Me.serieField
            End Get
            Set
                Me.serieField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property aliasSucursal() As String
            Get
                Return Me.aliasSucursalField
            End Get
            Set
                Me.aliasSucursalField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property refID() As String
            Get
                Return Me.refIDField
            End Get
            Set
                Me.refIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property folio() As String
            Get
                Return Me.folioField
            End Get
            Set
                Me.folioField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Boolean attribute is written as lowercase true or false.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property asignaFolio() As Boolean
            Get
                Return Me.asignaFolioField
            End Get
            Set
                Me.asignaFolioField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One name/value pair, written as an InfoEspecial element in the remision namespace.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3053"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/remision/52"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class InfoEspecialComplexType
        
        ''' <summary>
        ''' Each entry becomes one InfoEspecial element with two attributes. Duplicate atributo
        ''' names are not rejected here and are sent as given.
        ''' </summary>
        Private atributoField As String
        
        ''' <summary>
        ''' If valor is Nothing, the attribute is omitted, so an entry can carry atributo alone.
        ''' </summary>
        Private valorField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property atributo() As String
            Get
                Return Me.atributoField
            End Get
            Set
                Me.atributoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property valor() As String
            Get
                Return Me.valorField
            End Get
            Set
                Me.valorField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The body of the cancelaCFDi reply. Result sits in a different namespace from the other
    ''' members.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/bfcorp/32"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3053"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResponseCancelaCFDiType
        
        ''' <summary>
        ''' Nothing when the reply has no Result element in the connector namespace.
        ''' </summary>
        Private resultField As Result
        
        ''' <summary>
        ''' Read as False when the attribute is absent, the same as an explicit False.
        ''' </summary>
        Private canceledField As Boolean
        
        ''' <summary>
        ''' Parsed from xs:dateTime text. It is meaningful only when fechaSpecified is True.
        ''' </summary>
        Private fechaField As Date
        
        ''' <summary>
        ''' When False, fecha is left out on write. On read it stays False if the response has no
        ''' fecha, and fecha then holds the Date default, so check this flag before using fecha.
        ''' </summary>
        Private fechaFieldSpecified As Boolean
        
        ''' <summary>
        ''' Result is expected in the connector namespace, not the response's own namespace. A
        ''' Result element in any other namespace reads as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://www.buzonfiscal.com/ns/bf/conector/1")>  _
        Public Property Result() As Result
            Get
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property canceled() As Boolean
            Get
                Return Me.canceledField
            End Get
            Set
                Me.canceledField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property fecha() As Date
            Get
                Return Me.fechaField
            End Get
            Set
                Me.fechaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore stops this flag from being written as an attribute of its own. XmlSerializer
        ''' pairs it with fecha through the name suffix Specified.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property fechaSpecified() As Boolean
            Get
                Return Me.fechaFieldSpecified
            End Get
            Set
                Me.fechaFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Anonymous type, so the element carries no type name of its own. It is known only as the
    ''' Result element in the connector namespace.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3053"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.buzonfiscal.com/ns/bf/conector/1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Result
        
        ''' <summary>
        ''' Each Message entry holds a numeric code and its text. Order follows the response
        ''' document.
        ''' </summary>
        Private messageField() As messageType
        
        ''' <summary>
        ''' No DefaultValue is declared, so version is always written on serialization, even when it
        ''' is 1.
        ''' </summary>
        Private versionField As Integer
        
        ''' <summary>
        ''' XmlSerializer calls this constructor before it reads any attributes. Only a version
        ''' attribute in the response replaces the 1 set here.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' version starts at 1, so a response without the attribute still reads 1. Only other
            ' values need to be set.
            Me.versionField = 1
        End Sub
        
        ''' <summary>
        ''' Repeated Message elements with no wrapper. This is Nothing when the response has none,
        ''' so check before iterating.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Message")>  _
        Public Property Message() As messageType()
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Text in the version attribute that is not an integer makes deserialization fail, and the
        ''' call throws instead of returning.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property version() As Integer
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The whole cancelaCFDi request, held as four string attributes on one element. None is
    ''' required or checked here, and Nothing omits that attribute.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/bfcorp/32"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3053"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RequestCancelaCFDiType
        
        Private rfcEmisorField As String
        
        Private rfcReceptorField As String
        
        Private uuidField As String
        
        ''' <summary>
        ''' refID is sent with the same omission rule as the other three attributes.
        ''' </summary>
        Private refIDField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property rfcEmisor() As String
            Get
                Return Me.rfcEmisorField
            End Get
            Set
                Me.rfcEmisorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property rfcReceptor() As String
            Get
                Return Me.rfcReceptorField
            End Get
            Set
                Me.rfcReceptorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property uuid() As String
            Get
                Return Me.uuidField
            End Get
            Set
                Me.uuidField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property refID() As String
            Get
                Return Me.refIDField
            End Get
            Set
                Me.refIDField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Has no members, so it always serializes as an empty Documento element.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/RequestGeneraCFDI"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3053"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DocumentoType
    End Class
    
    ''' <summary>
    ''' Has no members, so any child content of ResponseGeneraCFDi is skipped when the response is
    ''' read.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.buzonfiscal.com/ns/xsd/bf/bfcorp/32"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3053"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResponseGeneraCFDiType
    End Class
    
    ''' <summary>
    ''' One entry of Result.Message. code and message are unqualified attributes.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.buzonfiscal.com/ns/bf/conector/1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3053"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class messageType
        
        ''' <summary>
        ''' Reads 0 when the code attribute is absent. Text that is not an integer makes the whole
        ''' response fail to deserialize.
        ''' </summary>
        Private codeField As Integer
        
        ''' <summary>
        ''' Nothing when the message attribute is absent.
        ''' </summary>
        Private messageField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property code() As Integer
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for generaCFDiCompleted. Read e.Error or e.Cancelled before e.Result to
    ''' avoid an exception.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub generaCFDiCompletedEventHandler(ByVal sender As Object, ByVal e As generaCFDiCompletedEventArgs)
    
    ''' <summary>
    ''' Passes a finished generaCFDiAsync call to handlers. Error, Cancelled and UserState come from
    ''' the base class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class generaCFDiCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The results array exactly as InvokeAsync produced it. Only index 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, such as the completion callback, creates these
        ''' args.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResponseGeneraCFDiType
            Get
                ' Throws when Error is set or the call was cancelled. It runs before the index, so
                ' a failed call never reaches results(0).
                Me.RaiseExceptionIfNecessary
                ' Returns the deserialized reply, which declares no members of its own.
                Return CType(Me.results(0),ResponseGeneraCFDiType)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for cancelaCFDiCompleted. Its args expose the typed cancel response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub cancelaCFDiCompletedEventHandler(ByVal sender As Object, ByVal e As cancelaCFDiCompletedEventArgs)
    
    ''' <summary>
    ''' Passes a finished cancelaCFDiAsync call to handlers. It follows the same rules as the
    ''' generaCFDi args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class cancelaCFDiCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Stored unchanged from InvokeCompletedEventArgs.Results and read only through Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Called only from OncancelaCFDiOperationCompleted with the values InvokeAsync reported.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResponseCancelaCFDiType
            Get
                ' Reading Result after a failure or a cancel throws here, so check e.Error and
                ' e.Cancelled first.
                Me.RaiseExceptionIfNecessary
                ' The returned object's fecha is valid only when fechaSpecified is True, and
                ' Result may be Nothing.
                Return CType(Me.results(0),ResponseCancelaCFDiType)
            End Get
        End Property
    End Class
End Namespace
