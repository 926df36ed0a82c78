/*
 * Builds a SISEvDFF connector by name and sets access, endpoint, SOAP action, crearPeticion, admin
 * and request in that order before consumirServicio, then checks the stamped answer's fields or
 * the exception each failure raises.
 */
using System;
using System.IO;
using Prisatec.WS.Conector;
using Prisatec.WS.Conector.Impl;
using Xunit;

// Runs against the stand-in service (stubs/ServidorSoap), which the test command starts.
public class SISEvDFFTests
{
    private static readonly string Dll = typeof(RequestAdmin).Assembly.Location;

    private static IConectorPrisatec Conector(string usuario, string endPoint, string rfc)
    {
        var conector = (IConectorPrisatec)new ConectorInstancia().createInstance(Dll, "Prisatec.WS.Conector.Impl.SISEvDFF");
        var admin = (RequestAdmin)ConectorInstancia.newInstance(Dll, "Prisatec.WS.Conector.Impl.RequestAdmin");
        var request = (RequestPrisatec)ConectorInstancia.newInstance(Dll, "Prisatec.WS.Conector.Impl.RequestPrisatec");
        admin.Rfc = rfc;
        request.Id = "F-1";
        // The server in stubs/ServidorSoap rejects a request whose admin Rfc differs from the
        // Emisor Rfc in cfdi.xml, so the passing test relies on that file's emitter being
        // AAA010101AAA.
        request.Xml = File.ReadAllText(Path.Combine(Path.GetDirectoryName(Dll), "cfdi.xml"));
        conector.establecerAcceso(usuario, "clave");
        conector.establecerEndPoint(endPoint);
        conector.establecerSoapAction("urn:timbrado:", "timbrar");
        conector.crearPeticion();
        conector.asignarEnPeticion("admin", admin);
        conector.asignarEnPeticion("request", request);
        return conector;
    }

    [Fact]
    public void TimbraUnCFDIYLeeSuUUID()
    {
        var conector = Conector("conector", "http://127.0.0.1:8731/", "AAA010101AAA");

        conector.consumirServicio();

        Assert.Equal("F-1", conector.obtenerDeRespuesta("Id"));
        Assert.Matches("^[0-9A-F]{8}-([0-9A-F]{4}-){3}[0-9A-F]{12}$", (string)conector.obtenerDeRespuesta("UUID"));
        Assert.Contains((string)conector.obtenerDeRespuesta("UUID"), (string)conector.obtenerDeRespuesta("Xml"));
        Assert.Null(conector.obtenerDeRespuesta("NoExiste"));
    }

    /// <summary>
    /// A user not in the server's settings gets HTTP 401 with an empty body; port 1 has no
    /// listener, so the empty motive only needs some message; a mismatched RFC appears in the
    /// server's rejection text, which the test expects in the exception message.
    /// </summary>
    [Theory]
    [InlineData("otro", "http://127.0.0.1:8731/", "AAA010101AAA", "401")]
    [InlineData("conector", "http://127.0.0.1:1/", "AAA010101AAA", "")]
    [InlineData("conector", "http://127.0.0.1:8731/", "BBB020202BBB", "BBB020202BBB")]
    public void UnaFallaLanzaConectorPrisatecException(string usuario, string endPoint, string rfc, string motivo)
    {
        var conector = Conector(usuario, endPoint, rfc);

        var ex = Assert.Throws<ConectorPrisatecException>(() => conector.consumirServicio());

        Assert.NotNull(ex.InnerException);
        Assert.Contains(motivo, ex.Message);
    }
}
