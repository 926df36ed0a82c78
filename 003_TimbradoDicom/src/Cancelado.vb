''' <summary>
''' Sends a request to cancel one issued CFDI through the mx.timbrefiscal.cancela web service
''' client. The caller sets the URL, the issuer and receiver RFCs, the UUID, the RefID and, if
''' needed, a PFX path and password through the properties, then calls Cancelar. FechaCancelacion
''' and eError then hold the outcome of that call. Cancelar returns 0 when the service reports the
''' document canceled, the service's message code when it does not, and -1 when any exception is
''' raised.
''' </summary>
<ComClass()> Public Class Cancelado
    ''' <summary>
    ''' Cancelar never clears these settings, so one object can cancel several documents by changing
    ''' only UUID and RefID between calls.
    ''' </summary>
    Dim vURLWebService, vRFCEmisor, vRFCReceptor, vRefID, vUUID, vPFX, vContraseñaPFX, vError, vFechaCanc As String

    Public ReadOnly Property FechaCancelacion As String
        Get
            Return vFechaCanc
        End Get
    End Property

    WriteOnly Property URLWebService() As String
        Set(value As String)
            vURLWebService = value
        End Set
    End Property

    WriteOnly Property ContraseñaPFX() As String
        Set(value As String)
            vContraseñaPFX = value
        End Set
    End Property

    WriteOnly Property RFCEmisor() As String
        Set(value As String)
            vRFCEmisor = value
        End Set
    End Property
    WriteOnly Property RFCReceptor() As String
        Set(value As String)
            vRFCReceptor = value
        End Set
    End Property
    Property RefID() As String
        Get
            Return vRefID
        End Get
        Set(value As String)
            vRefID = value
        End Set
    End Property
    WriteOnly Property UUID() As String
        Set(value As String)
            vUUID = value
        End Set
    End Property
    WriteOnly Property PFX() As String
        Set(value As String)
            vPFX = value
        End Set
    End Property
    ReadOnly Property eError() As String
        Get
            Return vError
        End Get
    End Property
    Public Function Cancelar() As Int16
        Dim oWebService As New mx.timbrefiscal.cancela.BuzonFiscalCorporativoWS
        Dim oRequest As New mx.timbrefiscal.cancela.RequestCancelaCFDiType
        Dim oResponse As mx.timbrefiscal.cancela.ResponseCancelaCFDiType
        Dim vrError As Int16
        Dim vCertificado As Security.Cryptography.X509Certificates.X509Certificate2

        vrError = 0
        ' Cleared first so a call never reports the date or error of an earlier call.
        vFechaCanc = Space(0)
        vError = Space(0)
        oRequest.rfcEmisor = vRFCEmisor
        oRequest.rfcReceptor = vRFCReceptor
        oRequest.uuid = vUUID
        oRequest.refID = vRefID

        ' In Visual Basic an unset string compares equal to an empty one, so the certificate is
        ' attached only when a PFX path was given. A bad path or password returns -1 too.
        Try
            If vPFX <> Space(0) Then
                vCertificado = New Security.Cryptography.X509Certificates.X509Certificate2(vPFX, vContraseñaPFX)
                oWebService.ClientCertificates.Add(vCertificado)
            End If
            oWebService.Url = vURLWebService
            oResponse = oWebService.cancelaCFDi(oRequest)
            If Not oResponse.canceled Then
                ' Only the first message of the result is read. A code that is not numeric, or
                ' that falls outside the Int16 range, throws and turns the return value into -1.
                vrError = CShort(oResponse.Result.Message(0).code)
                vError = oResponse.Result.Message(0).message
            End If
            ' The date is read whether or not the document was canceled, so a refused request can
            ' still leave FechaCancelacion filled.
            vFechaCanc = oResponse.fecha.ToString
        Catch ex As Exception
            vrError = -1
            vError = ex.ToString
        End Try
        Return vrError
    End Function
End Class
