Imports System.IO
Imports TimbradoDicom
Imports Xunit

' Runs against the stand-in service (stubs/ServidorSoap), which the test command starts.
Public Class TimbradoTests

    ''' <summary>
    ''' Muestra is also read by TimbradoAtebTests; the sample cfdi.xml must sit beside the test
    ''' assembly.
    ''' </summary>
    Public Const Servicio As String = "http://127.0.0.1:8731/"
    Public Shared ReadOnly Muestra As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "cfdi.xml")

    ''' <summary>
    ''' Each test chooses the emitter RFC, while the receptor and the sample file stay fixed.
    ''' </summary>
    Private Shared Function NuevoTimbrado(rfcEmisor As String) As Timbrado
        Dim timbrado As New Timbrado
        timbrado.URLWebService = Servicio
        timbrado.RFCEmisor = rfcEmisor
        timbrado.RFCReceptor = "XAXX010101000"
        timbrado.XMl = Muestra
        Return timbrado
    End Function

    Private Shared Function NuevoCancelado(url As String, uuid As String) As Cancelado
        Dim cancelado As New Cancelado
        cancelado.URLWebService = url
        cancelado.RFCEmisor = "AAA010101AAA"
        cancelado.RFCReceptor = "XAXX010101000"
        cancelado.UUID = uuid
        Return cancelado
    End Function

    <Fact>
    Public Sub TimbraElArchivoYLoCancelaUnaSolaVez()
        Dim timbrado = NuevoTimbrado("AAA010101AAA")

        ' Timbrar and Cancelar return a Short code, hence the S suffix: 0 means success and -1 a
        ' failure.
        Assert.Equal(0S, timbrado.Timbrar())
        Assert.Matches("^[0-9A-F]{8}-([0-9A-F]{4}-){3}[0-9A-F]{12}$", timbrado.UUID)
        Assert.Equal("U2VsbG8gZGVsIGVtaXNvcg==", timbrado.SelloCFD)
        Assert.NotEqual("", timbrado.NoCertificadoSAT)
        Assert.NotEqual("", timbrado.SelloSAT)
        Assert.True(Date.TryParse(timbrado.FechaTimbrado, New Date))

        ' The same UUID is cancelled twice: the first call returns 0 and sets FechaCancelacion,
        ' while the second returns 202 with "cancelado" in eError, so a repeated cancel is
        ' reported by its code, not by an exception.
        Dim cancelado = NuevoCancelado(Servicio, timbrado.UUID)
        Assert.Equal(0S, cancelado.Cancelar())
        Assert.NotEqual("", cancelado.FechaCancelacion)
        Assert.Equal(202S, cancelado.Cancelar())
        Assert.Contains("cancelado", cancelado.eError)
    End Sub

    <Fact>
    Public Sub RechazaUnEmisorQueNoEsElDelArchivo()
        ' An emitter that is not the file's own yields -1, names that RFC in eError and leaves
        ' UUID as an empty string rather than Nothing.
        Dim timbrado = NuevoTimbrado("BBB020202BBB")

        Assert.Equal(-1S, timbrado.Timbrar())
        Assert.Contains("BBB020202BBB", timbrado.eError)
        Assert.Equal("", timbrado.UUID)
    End Sub

    <Fact>
    Public Sub CancelarSinServicioDevuelveMenosUno()
        ' Nothing listens on port 1, so the call cannot connect; Cancelar must turn that into -1
        ' with a message rather than throw.
        Dim cancelado = NuevoCancelado("http://127.0.0.1:1/", Guid.NewGuid().ToString())

        Assert.Equal(-1S, cancelado.Cancelar())
        Assert.NotEqual("", cancelado.eError)
    End Sub

    ''' <summary>
    ''' An XML or PFX path that cannot be read yields -1 with the file's name in eError; the PFX
    ''' case is checked for both Timbrado and Cancelado.
    ''' </summary>
    <Fact>
    Public Sub UnArchivoOUnPFXQueNoSeLeeDevuelveMenosUno()
        Dim timbrado = NuevoTimbrado("AAA010101AAA")
        timbrado.XMl = "no-existe.xml"
        Assert.Equal(-1S, timbrado.Timbrar())
        Assert.Contains("no-existe.xml", timbrado.eError)

        ' The XML path is restored first so that only the PFX can cause the second failure.
        timbrado.XMl = Muestra
        timbrado.PFX = "no-existe.pfx"
        Assert.Equal(-1S, timbrado.Timbrar())
        Assert.Contains("no-existe.pfx", timbrado.eError)

        Dim cancelado = NuevoCancelado(Servicio, Guid.NewGuid().ToString())
        cancelado.PFX = "no-existe.pfx"
        Assert.Equal(-1S, cancelado.Cancelar())
        Assert.Contains("no-existe.pfx", cancelado.eError)
    End Sub

End Class
