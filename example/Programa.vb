Imports System.Configuration
Imports System.IO
Imports Prisatec.WS.Conector
Imports Prisatec.WS.Conector.Impl
Imports TimbradoDicom

''' <summary>
''' Plays the caller of each job of these libraries from its command line and prints what the job
''' gives back. The services' addresses, and the credentials that a command does not take, come
''' from App.config.
''' </summary>
Module Programa

    ''' <summary>
    ''' Printed, with exit code 1, whenever the first argument names no command; square brackets
    ''' mark the arguments a command can go without.
    ''' </summary>
    Private Const Uso As String = "Uso: mac | instancia <dll> <tipo> | conector <cfdi.xml> <rfc> | " &
        "timbrar <cfdi.xml> <rfcEmisor> <rfcReceptor> [<pfx> <password>] | ateb <cfdi.xml> <usuario> <password> | " &
        "cancelar <uuid> <rfcEmisor> <rfcReceptor> | saldo | venta <destino> <monto> [<operadora>] | traspaso <destino> <monto>"

    ''' <summary>
    ''' Reads one appSettings entry by key; a key missing from App.config yields Nothing, which is
    ''' passed on unchanged to the property it fills.
    ''' </summary>
    Private Function Ajuste(nombre As String) As String
        Return ConfigurationManager.AppSettings(nombre)
    End Function

    ''' <summary>
    ''' Reads each named property through late binding, so a name the object lacks fails at run
    ''' time, not at compile time; a property holding Nothing prints as nothing after the colon,
    ''' since &amp; treats Nothing as an empty string.
    ''' </summary>
    Private Sub Mostrar(objeto As Object, ParamArray propiedades() As String)
        For Each propiedad In propiedades
            Console.WriteLine(propiedad & ": " & CStr(CallByName(objeto, propiedad, CallType.Get)))
        Next
    End Sub

    ''' <summary>
    ''' Returns the exit code: 0 once a known command has run, 1 after printing the usage. Arguments
    ''' are read by position with no count check, so a command given too few of them stops with an
    ''' index exception.
    ''' </summary>
    Function Main(args() As String) As Integer
        ' An empty command line selects the empty string, which matches no case and so reaches the
        ' usage branch.
        Select Case If(args.Length > 0, args(0), "")
            Case "mac"
                Mostrar(New MacAdd.Mac, "Mac1", "Mac2")
            Case "instancia"
                ' The DLL path is made absolute here, so a relative path resolves against the
                ' current directory.
                Dim objeto = New ConectorInstancia().createInstance(Path.GetFullPath(args(1)), args(2))
                Console.WriteLine(If(objeto Is Nothing, "Nothing", objeto.GetType().FullName))
            Case "conector"
                Conector(args(1), args(2))
            Case "timbrar"
                Dim timbrado As New Timbrado
                timbrado.URLWebService = Ajuste("URLServicio")
                timbrado.XMl = args(1)
                timbrado.RFCEmisor = args(2)
                timbrado.RFCReceptor = args(3)
                ' PFX and password are set only when both are present; "timbrar a.xml E R c.pfx"
                ' has five arguments, so its c.pfx is ignored.
                If args.Length > 5 Then
                    timbrado.PFX = args(4)
                    timbrado.ContraseñaPFX = args(5)
                End If
                ' Timbrar runs before any property is read, so the values printed next are read
                ' after it returns.
                Console.WriteLine("Timbrar: " & timbrado.Timbrar())
                Mostrar(timbrado, "UUID", "FechaTimbrado", "SelloCFD", "SelloSAT", "NoCertificadoSAT", "Version", "eError")
            Case "ateb"
                Dim ateb As New TimbradoAteb
                ateb.Usuario = args(2)
                ateb.Password = args(3)
                ' Unlike Timbrado, which is given a path, TimbradoAteb is given the CFDI's text,
                ' so the file is read here.
                Console.WriteLine("Timbrar: " & ateb.Timbrar(File.ReadAllText(args(1))))
                Mostrar(ateb, "UUID", "FechaTimbrado", "SelloSAT", "Version", "eError")
            Case "cancelar"
                Dim cancelado As New Cancelado
                cancelado.URLWebService = Ajuste("URLServicio")
                cancelado.UUID = args(1)
                cancelado.RFCEmisor = args(2)
                cancelado.RFCReceptor = args(3)
                Console.WriteLine("Cancelar: " & cancelado.Cancelar())
                Mostrar(cancelado, "FechaCancelacion", "eError")
            Case "saldo", "venta", "traspaso"
                TiempoAire(args)
            Case Else
                Console.WriteLine(Uso)
                Return 1
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Reaches the connector as 002 is made for: the implementation and its request types are
    ''' created from 004's DLL by their names.
    ''' </summary>
    Private Sub Conector(archivo As String, rfc As String)
        ' The implementation DLL is looked for next to the running program, not in the current
        ' directory.
        Dim dll = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PrisatecWSConectorImpl.dll")
        Dim conector = CType(New ConectorInstancia().createInstance(dll, "Prisatec.WS.Conector.Impl.SISEvDFF"), IConectorPrisatec)
        Dim admin = ConectorInstancia.newInstance(dll, "Prisatec.WS.Conector.Impl.RequestAdmin")
        Dim request = ConectorInstancia.newInstance(dll, "Prisatec.WS.Conector.Impl.RequestPrisatec")
        admin.Rfc = rfc
        request.Id = Path.GetFileNameWithoutExtension(archivo)
        request.Xml = File.ReadAllText(archivo)
        ' The connector gets its access, endpoint and SOAP action before crearPeticion, and both
        ' request objects are assigned after it under the keys "admin" and "request"; the endpoint
        ' is the same URLServicio setting that timbrar and cancelar use.
        conector.establecerAcceso(Ajuste("ConectorUsuario"), Ajuste("ConectorPassword"))
        conector.establecerEndPoint(Ajuste("URLServicio"))
        conector.establecerSoapAction(Ajuste("ConectorNameSpace"), Ajuste("ConectorMetodo"))
        conector.crearPeticion()
        conector.asignarEnPeticion("admin", admin)
        conector.asignarEnPeticion("request", request)
        ' Only ConectorPrisatecException is caught, so any other exception ends the program; the
        ' four response fields are printed only after consumirServicio has returned.
        Try
            conector.consumirServicio()
            For Each nombre In {"Id", "UUID", "FechaTimbrado", "Xml"}
                Console.WriteLine(nombre & ": " & CStr(conector.obtenerDeRespuesta(nombre)))
            Next
        Catch ex As ConectorPrisatecException
            Console.WriteLine("ConectorPrisatecException: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Credentials and the bolsa always come from App.config; only the destination, amount and
    ''' operator come from the command line, and saldo needs none of these.
    ''' </summary>
    Private Sub TiempoAire(args() As String)
        Dim norbevik As New Norbevik
        norbevik.Usuario = Ajuste("Usuario")
        norbevik.Contraseña = Ajuste("Contraseña")
        norbevik.Numero = Ajuste("Numero")
        norbevik.NIP = Ajuste("NIP")
        norbevik.Bolsa = Ajuste("Bolsa")
        If args(0) = "saldo" Then
            Console.WriteLine("Saldo: " & norbevik.Saldo())
            Return
        End If
        norbevik.Destino = args(1)
        norbevik.Monto = args(2)
        If args(0) = "venta" Then
            ' A missing operator becomes an empty string rather than Nothing.
            norbevik.Operadora = If(args.Length > 3, args(3), "")
            Console.WriteLine("ESTADO: " & norbevik.Venta())
            ' A sale prints its operator folio and a transfer its attempt count, each with the
            ' reason.
            Mostrar(norbevik, "FolioOperador", "Motivo")
        Else
            Console.WriteLine("ESTADO: " & norbevik.Traspaso())
            Mostrar(norbevik, "Intentos", "Motivo")
        End If
    End Sub

End Module
