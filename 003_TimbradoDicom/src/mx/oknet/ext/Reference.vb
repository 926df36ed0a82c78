' A SOAP-over-HTTP client for a remote RPC-style service with three operations: ext_venta,
' ext_traspaso and consultar_saldo. Each operation has a blocking method that returns the main
' response value and fills ByRef outputs. It also has Async overloads that return at once and
' report back through a matching event and a typed event-args class. The endpoint comes from
' application settings when the client is constructed. Shadowed Url and UseDefaultCredentials
' properties share one flag so that default credentials turned on automatically for a localhost
' endpoint are turned off again when the URL moves elsewhere.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mx.oknet.ext
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="pyxterBinding", [Namespace]:="http://ext.oknet.mx/soap/pyxter")>  _
    Public Class pyxter
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks, one per operation; each is created on the first Async call for
        ''' that operation and reused afterwards.
        ''' </summary>
        Private ext_ventaOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ext_traspasoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private consultar_saldoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while default credentials were switched on automatically by the constructor;
        ''' any assignment through the UseDefaultCredentials property makes it true for good.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Reads the endpoint from settings; the assignment goes through the shadowed Url setter
        ''' below.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.TimbradoDicom_mx_oknet_ext_pyxter
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment runs the shadowed setter, which sets the flag to true, so the
                ' next line must come after it to mark the choice as automatic.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly, so the flag stays false.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment here counts as explicit, so the Url setter will not override it
        ''' afterwards.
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
        ''' Raised only for calls started through the Async methods, once per completed, failed or
        ''' cancelled call.
        ''' </summary>
        Public Event ext_ventaCompleted As ext_ventaCompletedEventHandler
        
        Public Event ext_traspasoCompleted As ext_traspasoCompletedEventHandler
        
        Public Event consultar_saldoCompleted As consultar_saldoCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://ext.oknet.mx/index.php?ACTION=WEBSERVICE:LOAD_NUSOAP/ext_venta", RequestNamespace:="", ResponseNamespace:="")>  _
        Public Function ext_venta(ByVal instancia As String, ByVal entidad As String, ByVal usuario As String, ByVal nodo As String, ByVal destino As String, ByVal monto As String, ByVal operador As String, ByRef FOLIO_OPERADOR As String, ByRef MOTIVO As String) As <System.Xml.Serialization.SoapElementAttribute("ESTADO")> String
            ' The seven inputs are sent as RPC parameters in this order. The response array holds
            ' the ESTADO return value at index 0 and the ByRef outputs at 1 and 2, in declaration
            ' order. Values passed in through FOLIO_OPERADOR and MOTIVO are not sent.
            Dim results() As Object = Me.Invoke("ext_venta", New Object() {instancia, entidad, usuario, nodo, destino, monto, operador})
            FOLIO_OPERADOR = CType(results(1),String)
            MOTIVO = CType(results(2),String)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, which is then the only token that CancelAsync can use to
        ''' refer to this call.
        ''' </summary>
        Public Overloads Sub ext_ventaAsync(ByVal instancia As String, ByVal entidad As String, ByVal usuario As String, ByVal nodo As String, ByVal destino As String, ByVal monto As String, ByVal operador As String)
            Me.ext_ventaAsync(instancia, entidad, usuario, nodo, destino, monto, operador, Nothing)
        End Sub
        
        Public Overloads Sub ext_ventaAsync(ByVal instancia As String, ByVal entidad As String, ByVal usuario As String, ByVal nodo As String, ByVal destino As String, ByVal monto As String, ByVal operador As String, ByVal userState As Object)
            If (Me.ext_ventaOperationCompleted Is Nothing) Then
                Me.ext_ventaOperationCompleted = AddressOf Me.Onext_ventaOperationCompleted
            End If
            ' Returns without waiting; the outcome arrives later through the cached callback.
            Me.InvokeAsync("ext_venta", New Object() {instancia, entidad, usuario, nodo, destino, monto, operador}, Me.ext_ventaOperationCompleted, userState)
        End Sub
        
        Private Sub Onext_ventaOperationCompleted(ByVal arg As Object)
            ' ext_ventaCompletedEvent is the backing delegate of the event. With no subscriber,
            ' the result, including any error, is dropped silently.
            If (Not (Me.ext_ventaCompletedEvent) Is Nothing) Then
                ' The base protocol always passes InvokeCompletedEventArgs to this callback, so
                ' the cast holds.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ext_ventaCompleted(Me, New ext_ventaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://ext.oknet.mx/index.php?ACTION=WEBSERVICE:LOAD_NUSOAP/ext_traspaso", RequestNamespace:="", ResponseNamespace:="")>  _
        Public Function ext_traspaso(ByVal instancia As String, ByVal entidad As String, ByVal usuario As String, ByVal nodo As String, ByVal destino As String, ByVal monto As String, ByVal bolsa As String, ByRef INTENTOS As String, ByRef MOTIVO As String) As <System.Xml.Serialization.SoapElementAttribute("ESTADO")> String
            ' Same layout as ext_venta, but index 1 holds INTENTOS and bolsa is the last input.
            Dim results() As Object = Me.Invoke("ext_traspaso", New Object() {instancia, entidad, usuario, nodo, destino, monto, bolsa})
            INTENTOS = CType(results(1),String)
            MOTIVO = CType(results(2),String)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ext_traspasoAsync(ByVal instancia As String, ByVal entidad As String, ByVal usuario As String, ByVal nodo As String, ByVal destino As String, ByVal monto As String, ByVal bolsa As String)
            Me.ext_traspasoAsync(instancia, entidad, usuario, nodo, destino, monto, bolsa, Nothing)
        End Sub
        
        Public Overloads Sub ext_traspasoAsync(ByVal instancia As String, ByVal entidad As String, ByVal usuario As String, ByVal nodo As String, ByVal destino As String, ByVal monto As String, ByVal bolsa As String, ByVal userState As Object)
            If (Me.ext_traspasoOperationCompleted Is Nothing) Then
                Me.ext_traspasoOperationCompleted = AddressOf Me.Onext_traspasoOperationCompleted
            End If
            Me.InvokeAsync("ext_traspaso", New Object() {instancia, entidad, usuario, nodo, destino, monto, bolsa}, Me.ext_traspasoOperationCompleted, userState)
        End Sub
        
        Private Sub Onext_traspasoOperationCompleted(ByVal arg As Object)
            If (Not (Me.ext_traspasoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ext_traspasoCompleted(Me, New ext_traspasoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://ext.oknet.mx/index.php?ACTION=WEBSERVICE:LOAD_NUSOAP/consultar_saldo", RequestNamespace:="", ResponseNamespace:="")>  _
        Public Function consultar_saldo(ByVal instancia As String, ByVal entidad As String, ByVal usuario As String, ByVal bolsa As String, ByVal nodo As String) As <System.Xml.Serialization.SoapElementAttribute("SALDO")> String
            ' Only the SALDO return value comes back. The parameter order here puts bolsa before
            ' nodo, unlike ext_traspaso, so callers must not swap them.
            Dim results() As Object = Me.Invoke("consultar_saldo", New Object() {instancia, entidad, usuario, bolsa, nodo})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub consultar_saldoAsync(ByVal instancia As String, ByVal entidad As String, ByVal usuario As String, ByVal bolsa As String, ByVal nodo As String)
            Me.consultar_saldoAsync(instancia, entidad, usuario, bolsa, nodo, Nothing)
        End Sub
        
        Public Overloads Sub consultar_saldoAsync(ByVal instancia As String, ByVal entidad As String, ByVal usuario As String, ByVal bolsa As String, ByVal nodo As String, ByVal userState As Object)
            If (Me.consultar_saldoOperationCompleted Is Nothing) Then
                Me.consultar_saldoOperationCompleted = AddressOf Me.Onconsultar_saldoOperationCompleted
            End If
            Me.InvokeAsync("consultar_saldo", New Object() {instancia, entidad, usuario, bolsa, nodo}, Me.consultar_saldoOperationCompleted, userState)
        End Sub
        
        Private Sub Onconsultar_saldoOperationCompleted(ByVal arg As Object)
            If (Not (Me.consultar_saldoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent consultar_saldoCompleted(Me, New consultar_saldoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' userState must be the same object given to the Async call that is being cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420")>  _
    Public Delegate Sub ext_ventaCompletedEventHandler(ByVal sender As Object, ByVal e As ext_ventaCompletedEventArgs)
    
    ''' <summary>
    ''' Wraps the raw response array of an async ext_venta call and exposes its slots as typed
    ''' properties.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ext_ventaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same array that the blocking method reads: index 0 is ESTADO, 1 is FOLIO_OPERADOR, 2 is
        ''' MOTIVO.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed (wrapping Error) or was cancelled, so the array is
                ' read only after a successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
        
        Public ReadOnly Property FOLIO_OPERADOR() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 1 matches the FOLIO_OPERADOR output of the blocking call.
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        Public ReadOnly Property MOTIVO() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 2 matches the MOTIVO output.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420")>  _
    Public Delegate Sub ext_traspasoCompletedEventHandler(ByVal sender As Object, ByVal e As ext_traspasoCompletedEventArgs)
    
    ''' <summary>
    ''' Typed view of the response array of an async ext_traspaso call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ext_traspasoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Index 0 is ESTADO, 1 is INTENTOS, 2 is MOTIVO, as in the blocking ext_traspaso.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Every getter checks for failure or cancellation first, so a failed call throws
                ' before any index is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
        
        Public ReadOnly Property INTENTOS() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 1 matches the INTENTOS output of the blocking call.
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        Public ReadOnly Property MOTIVO() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 2 matches the MOTIVO output.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420")>  _
    Public Delegate Sub consultar_saldoCompletedEventHandler(ByVal sender As Object, ByVal e As consultar_saldoCompletedEventArgs)
    
    ''' <summary>
    ''' Typed view of the response array of an async consultar_saldo call, which has only one slot.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class consultar_saldoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds SALDO at index 0 and nothing else.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws for a failed or cancelled call before slot 0 is read.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
