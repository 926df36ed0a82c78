' Sends one stamping request over SOAP and is usable from COM. Callers set the emitter and
' receiver RFCs, series, RefID, the XML input, the service URL and optionally a PFX certificate
' with its password, then call Timbrar and read the stamp fields back. Timbrar turns the XML input
' into a byte array and builds a RequestTimbradoCFDType from it and the basic info. It attaches
' the client certificate when one is given, calls timbradoCFD and copies the returned
' TimbreFiscalDigital fields into the private fields that the read-only properties expose.
' Failures never escape as exceptions; they come back as a return code plus eError text.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.Xml

<ComClass()> _
Public Class Timbrado
    ''' <summary>
    ''' Each field starts as Space(0), so a getter read before any successful Timbrar returns that
    ''' value rather than Nothing.
    ''' </summary>
    Private vRFCEmisor As String = Space(0)
    Private vRFCReceptor As String = Space(0)
    Private vSerie As String = Space(0)
    Private vRefID As String = Space(0)
    Private vXML As String = Space(0)
    Private vContraseñaPFX As String = Space(0)
    Private vURLWebService As String = Space(0)
    Private vSelloSAT As String = Space(0)
    Private vSelloCFD As String = Space(0)
    Private vFechaTimbrado As String = Space(0)
    Private vUUID As String = Space(0)
    Private vVersion As String = Space(0)
    Private vNoCertificadoSAT As String = Space(0)
    Private vPFX As String = Space(0)
    Private vError As String = Space(0)

    WriteOnly Property URLWebService() As String
        Set(Value As String)
            vURLWebService = Value
        End Set
    End Property
    WriteOnly Property ContraseñaPFX() As String
        Set(Value As String)
            vContraseñaPFX = Value
        End Set
    End Property
    WriteOnly Property PFX() As String
        Set(Value As String)
            vPFX = Value
        End Set
    End Property
    ReadOnly Property [eError]() As String
        Get
            Return vError
        End Get
    End Property
    WriteOnly Property RFCEmisor() As String
        Set(Value As String)
            vRFCEmisor = Value
        End Set
    End Property
    WriteOnly Property RFCReceptor() As String
        Set(Value As String)
            vRFCReceptor = Value
        End Set
    End Property
    WriteOnly Property Serie() As String
        Set(Value As String)
            vSerie = Value
        End Set
    End Property
    ''' <summary>
    ''' RefID is the only input that can also be read back; Timbrar copies it unchanged into
    ''' Request.RefID.
    ''' </summary>
    Property RefID() As String
        Get
            RefID = vRefID
        End Get
        Set(Value As String)
            vRefID = Value
        End Set
    End Property
    WriteOnly Property XMl() As String
        Set(Value As String)
            vXML = Value
        End Set
    End Property
    ReadOnly Property SelloSAT() As String
        Get
            SelloSAT = vSelloSAT
        End Get
    End Property
    ReadOnly Property SelloCFD() As String
        Get
            SelloCFD = vSelloCFD
        End Get
    End Property
    ReadOnly Property FechaTimbrado() As String
        Get
            FechaTimbrado = vFechaTimbrado
        End Get
    End Property
    ReadOnly Property UUID() As String
        Get
            UUID = vUUID
        End Get
    End Property
    ReadOnly Property Version() As String
        Get
            Version = vVersion
        End Get
    End Property
    ReadOnly Property NoCertificadoSAT() As String
        Get
            NoCertificadoSAT = vNoCertificadoSAT
        End Get
    End Property
    ''' <summary>
    ''' Reads only the fields set through the properties; the input properties must be assigned
    ''' before calling, because nothing is validated up front and a bad value surfaces as an
    ''' exception caught below.
    ''' </summary>
    Function Timbrar() As Short
        Dim TimbreFiscal As TimbradoDicom.mx.timbrefiscal.www.TimbreFiscalDigital
        Dim Request As New TimbradoDicom.mx.timbrefiscal.www.RequestTimbradoCFDType
        Dim ServicioTimbrado As New TimbradoDicom.mx.timbrefiscal.www.TimbradoCFDI
        Dim MsInput As MemoryStream
        Dim ErrorCode As Short

        ' Cleared first so a failure text from an earlier call is not mistaken for the result of
        ' this one.
        vError = Space(0)
        Try
            ' A file that cannot be read, or a wrong password or unreadable certificate, also
            ' sets eError and returns -1.
            MsInput = FileToMemory(vXML)
            ' Assumes success; only the Catch changes this to -1.
            ErrorCode = 0

            ' Each nested part of the request is created here before its fields are assigned.
            Request.InfoBasica = New TimbradoDicom.mx.timbrefiscal.www.InfoBasicaType
            Request.InfoBasica.RfcEmisor = vRFCEmisor
            Request.InfoBasica.RfcReceptor = vRFCReceptor
            Request.InfoBasica.Serie = vSerie
            Request.RefID = vRefID
            Request.Documento = New TimbradoDicom.mx.timbrefiscal.www.DocumentoType
            ' MemoryStream.ToArray copies the whole stream regardless of its current Position, so
            ' the full document is sent.
            Request.Documento.Archivo = MsInput.ToArray()

            ' The certificate is loaded only when PFX holds a non-empty value; X509Certificate2
            ' treats PFX as a file name and ContraseñaPFX as its password.
            If vPFX <> Space(0) Then
                Dim certificado As New System.Security.Cryptography.X509Certificates.X509Certificate2(vPFX, vContraseñaPFX)
                ServicioTimbrado.ClientCertificates.Add(certificado)
            End If
            ' Set on every call, replacing whatever address the proxy would otherwise use.
            ServicioTimbrado.Url = vURLWebService
            ' Result fields are overwritten only after a successful call. On failure they keep
            ' values from any earlier call on this instance; eError is cleared on each call.
            TimbreFiscal = ServicioTimbrado.timbradoCFD(Request)
            vSelloSAT = TimbreFiscal.selloSAT
            vSelloCFD = TimbreFiscal.selloCFD
            vFechaTimbrado = TimbreFiscal.FechaTimbrado
            vUUID = TimbreFiscal.UUID
            vVersion = TimbreFiscal.version
            vNoCertificadoSAT = TimbreFiscal.noCertificadoSAT
        Catch Ex As Exception
            ' Any exception, including a SOAP fault from the service, ends here.
            ErrorCode = -1
            vError = Ex.ToString
        End Try
        ' 0 on success, -1 when any step above raised an exception; eError then holds the full
        ' exception text.
        Timbrar = ErrorCode
    End Function
End Class
