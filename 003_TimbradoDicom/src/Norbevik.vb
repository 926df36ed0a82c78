' Wraps a pyxter service client for balance queries, sales and transfers. Callers set the
' connection and credential properties first. Each operation then calls Comun, which rebuilds two
' flat JSON objects with jlJSON. It passes those objects, together with the stored fields, to the
' matching service method.
Imports TimbradoDicom.mx.oknet.ext

<ComClass()> Public Class Norbevik
    ''' <summary>
    ''' Both values are rebuilt on every operation, so a change to Usuario, Contraseña, Numero or
    ''' NIP takes effect on the next call.
    ''' </summary>
    Dim prEntidad, prUsuario As String
    ''' <summary>
    ''' One client is created per object and reused by every call.
    ''' </summary>
    Dim Servicio As New pyxter
    Dim vrInstancia, vrUsuario, vrContraseña, vrNumero, vrNip, vrBolsa, vrNodo, vrTransaccion, vrDestino, vrMonto As String
    Dim vrOperadora, vrOperacion, vrFolioOperador, vrMotivo, vrIntentos As String

    ''' <summary>
    ''' For example, Usuario "u1" and Contraseña "p" give prEntidad
    ''' {"USUARIO":"u1","CONTRASENA":"p"}. prUsuario always starts with TIPO_USUARIO set to PYXTER.
    ''' </summary>
    Private Sub Comun()
        prEntidad = jlJSON("USUARIO", vrUsuario)
        prEntidad = jlJSON("CONTRASENA", vrContraseña, prEntidad)
        prUsuario = jlJSON("TIPO_USUARIO", "PYXTER")
        prUsuario = jlJSON("NUMERO", vrNumero, prUsuario)
        prUsuario = jlJSON("NIP", vrNip, prUsuario)
    End Sub

    Public Property Intentos() As String
        Get
            Return vrIntentos
        End Get
        Set(value As String)
            vrIntentos = value
        End Set
    End Property

    ''' <summary>
    ''' These have no setter. Their fields are only handed to the Venta and Traspaso service calls.
    ''' </summary>
    Public ReadOnly Property Motivo() As String
        Get
            Return vrMotivo
        End Get
    End Property

    Public ReadOnly Property FolioOperador() As String
        Get
            Return vrFolioOperador
        End Get
    End Property


    ''' <summary>
    ''' Input is trimmed and upper-cased, so " venta " becomes "VENTA", and a blank value defaults
    ''' to VENTA.
    ''' </summary>
    Public WriteOnly Property Operacion() As String
        Set(ByVal value As String)
            vrOperacion = value.Trim.ToUpper()
            If vrOperacion = Space(0) Then vrOperacion = "VENTA"
        End Set
    End Property


    ''' <summary>
    ''' A blank value defaults to TELCEL, which Venta then sends as the operator.
    ''' </summary>
    Public WriteOnly Property Operadora() As String
        Set(ByVal value As String)
            vrOperadora = value.ToUpper.Trim
            If vrOperadora = Space(0) Then vrOperadora = "TELCEL"
        End Set
    End Property


    Public WriteOnly Property Monto() As String
        Set(ByVal value As String)
            vrMonto = value
        End Set
    End Property


    Public WriteOnly Property Destino() As String
        Set(ByVal value As String)
            vrDestino = value
        End Set
    End Property

    Public WriteOnly Property Transaccion() As String
        Set(ByVal value As String)
            vrTransaccion = value
            ' A value shorter than 30 characters shows a modal error box but is still stored.
            If vrTransaccion.Length < 30 Then
                MsgBox("El dato definido para 'Transaccion' es incorrecto", MsgBoxStyle.Critical, "Error")
            End If
        End Set
    End Property

    Public WriteOnly Property Instancia() As String
        Set(ByVal value As String)
            vrInstancia = value
        End Set
    End Property

    Public WriteOnly Property Usuario() As String
        Set(ByVal value As String)
            vrUsuario = value
        End Set
    End Property

    Public WriteOnly Property Contraseña() As String
        Set(ByVal value As String)
            vrContraseña = value
        End Set
    End Property

    Public WriteOnly Property Numero() As String
        Set(ByVal value As String)
            vrNumero = value
        End Set
    End Property

    Public WriteOnly Property NIP() As String
        Set(ByVal value As String)
            vrNip = value
        End Set
    End Property

    Public WriteOnly Property Nodo() As String
        Set(ByVal value As String)
            vrNodo = value
        End Set
    End Property

    Public WriteOnly Property Bolsa() As String
        Set(ByVal value As String)
            vrBolsa = value
        End Set
    End Property


    ''' <summary>
    ''' Nothing here catches errors, so a failed call, or a reply that CSng cannot convert, throws
    ''' to the caller.
    ''' </summary>
    Public Function Saldo() As Single
        Comun()
        Return CSng(Servicio.consultar_saldo(vrInstancia, prEntidad, prUsuario, vrBolsa, vrNodo))
    End Function

    Public Function Venta() As String
        Comun()
        Return Servicio.ext_venta(vrInstancia, prEntidad, prUsuario, vrNodo, vrDestino, vrMonto, vrOperadora, vrFolioOperador, vrMotivo)
    End Function

    ''' <summary>
    ''' Builds the credentials but returns an empty string without contacting the service.
    ''' </summary>
    Public Function Consultar() As String

        Comun()
        Return Space(0)
    End Function

    ''' <summary>
    ''' Sends the same instance, credentials, node, destination and amount as Venta, with Bolsa and
    ''' Intentos in place of operator and folio.
    ''' </summary>
    Public Function Traspaso() As String
        Comun()
        Return Servicio.ext_traspaso(vrInstancia, prEntidad, prUsuario, vrNodo, vrDestino, vrMonto, vrBolsa, vrIntentos, vrMotivo)
    End Function

End Class
