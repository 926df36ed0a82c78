// Stand-in for the remote SOAP services that TimbradoDicom and the connector call: stamping
// (timbradoCFD, GeneraTimbre and the connector's timbrar), cancelling (cancelaCFDi) and airtime
// (consultar_saldo, ext_venta, ext_traspaso). It listens on 127.0.0.1, on the port given as its
// first argument or in its settings, and does the work from what it is sent; it keeps what it
// stamped and the balances in memory while it runs.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Security;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;

/// <summary>
/// Any well-formed XML is stamped here once its Emisor check passes, while a real stamping service
/// validates the CFDI's own seal, certificate and schema before it stamps.
/// </summary>
class Rechazo : Exception
{
    public Rechazo(string message) : base(message)
    {
    }
}

class Timbre
{
    public string RfcEmisor;
    public string RfcReceptor;
    public bool Cancelado;
}

static class Program
{
    const string Tfd = "http://www.sat.gob.mx/TimbreFiscalDigital";
    const string Ateb = "https://cfdi.timbrado.com.mx/cfdi/";
    const string Cancela = "http://www.buzonfiscal.com/ns/xsd/bf/bfcorp/32";
    const string Conector = "http://www.buzonfiscal.com/ns/bf/conector/1";

    static readonly Dictionary<string, Timbre> Timbres = new Dictionary<string, Timbre>();
    static readonly Dictionary<string, decimal> Saldos = new Dictionary<string, decimal>();
    static int folios;

    static string Ajuste(string nombre)
    {
        return ConfigurationManager.AppSettings[nombre];
    }

    static void Main(string[] args)
    {
        var listener = new HttpListener();
        listener.Prefixes.Add("http://127.0.0.1:" + (args.Length > 0 ? args[0] : Ajuste("Puerto")) + "/");
        listener.Start();
        Console.WriteLine("Escuchando en " + listener.Prefixes.First());
        while (true)
            Atender(listener.GetContext());
    }

    static void Atender(HttpListenerContext contexto)
    {
        string cuerpo;
        try
        {
            var peticion = new XmlDocument();
            peticion.Load(contexto.Request.InputStream);
            cuerpo = Operacion(peticion, contexto.Request.Headers["Authorization"]);
        }
        catch (UnauthorizedAccessException)
        {
            contexto.Response.StatusCode = 401;
            contexto.Response.Close();
            return;
        }
        catch (Exception ex)
        {
            contexto.Response.StatusCode = 500;
            cuerpo = "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" + SecurityElement.Escape(ex.Message) + "</faultstring></soap:Fault>";
        }
        byte[] respuesta = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>" + cuerpo + "</soap:Body></soap:Envelope>");
        contexto.Response.ContentType = "text/xml; charset=utf-8";
        contexto.Response.OutputStream.Write(respuesta, 0, respuesta.Length);
        contexto.Response.Close();
    }

    static XmlElement Hijo(XmlNode padre, string nombre)
    {
        return padre == null ? null : padre.ChildNodes.OfType<XmlElement>().FirstOrDefault(e => e.LocalName == nombre);
    }

    static string Valor(XmlNode padre, string nombre)
    {
        XmlElement hijo = Hijo(padre, nombre);
        return hijo == null ? null : hijo.InnerText;
    }

    // CFDI 3.2 writes its attributes in lower case (rfc, sello), 3.3 capitalised (Rfc, Sello).
    static string Atributo(XmlElement elemento, string nombre)
    {
        XmlAttribute atributo = elemento == null ? null : elemento.Attributes.Cast<XmlAttribute>()
            .FirstOrDefault(a => string.Equals(a.LocalName, nombre, StringComparison.OrdinalIgnoreCase));
        return atributo == null ? null : atributo.Value;
    }

    static string Operacion(XmlDocument peticion, string autorizacion)
    {
        XmlElement sobre = peticion.DocumentElement;
        XmlElement operacion = Hijo(sobre, "Body").ChildNodes.OfType<XmlElement>().First();
        switch (operacion.LocalName)
        {
            case "RequestTimbradoCFD":
                XmlDocument cfdi;
                return Timbrar(Encoding.UTF8.GetString(Convert.FromBase64String(Valor(Hijo(operacion, "Documento"), "Archivo"))),
                    Atributo(Hijo(operacion, "InfoBasica"), "RfcEmisor"), out cfdi).OuterXml;
            case "RequestCancelaCFDi":
                return Cancelar(Atributo(operacion, "uuid"), Atributo(operacion, "rfcEmisor"), Atributo(operacion, "rfcReceptor"));
            case "GeneraTimbre":
                return "<GeneraTimbreResponse xmlns=\"" + Ateb + "\"><GeneraTimbreResult>" + SecurityElement.Escape(GeneraTimbre(
                    Hijo(Hijo(sobre, "Header"), "AuthenticationHeader"), Valor(operacion, "xmlBytes"))) + "</GeneraTimbreResult></GeneraTimbreResponse>";
            case "timbrar":
                return TimbrarConector(operacion, autorizacion);
            default:
                return TiempoAire(operacion);
        }
    }

    static XmlElement Timbrar(string xml, string rfcEmisor, out XmlDocument cfdi)
    {
        cfdi = new XmlDocument();
        try
        {
            cfdi.LoadXml(xml);
        }
        catch (XmlException ex)
        {
            throw new Rechazo("El documento no es XML: " + ex.Message);
        }
        XmlElement comprobante = cfdi.DocumentElement;
        string emisor = Atributo(Hijo(comprobante, "Emisor"), "Rfc");
        if (rfcEmisor != null && !string.Equals(emisor, rfcEmisor, StringComparison.OrdinalIgnoreCase))
            throw new Rechazo("El RFC del emisor del documento (" + emisor + ") no es el de la solicitud (" + rfcEmisor + ")");

        string uuid = Guid.NewGuid().ToString().ToUpperInvariant();
        string fecha = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture);
        string selloCfd = Atributo(comprobante, "Sello");
        string noCertificado = Ajuste("NoCertificadoSAT");
        string selloSat;
        using (var sha = SHA256.Create())
            selloSat = Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes("||1.0|" + uuid + "|" + fecha + "|" + selloCfd + "|" + noCertificado + "||")));
        Timbres[uuid] = new Timbre { RfcEmisor = emisor, RfcReceptor = Atributo(Hijo(comprobante, "Receptor"), "Rfc") };

        XmlElement timbre = cfdi.CreateElement("tfd", "TimbreFiscalDigital", Tfd);
        timbre.SetAttribute("version", "1.0");
        timbre.SetAttribute("UUID", uuid);
        timbre.SetAttribute("FechaTimbrado", fecha);
        timbre.SetAttribute("selloCFD", selloCfd);
        timbre.SetAttribute("noCertificadoSAT", noCertificado);
        timbre.SetAttribute("selloSAT", selloSat);
        XmlNode complemento = Hijo(comprobante, "Complemento")
            ?? comprobante.AppendChild(cfdi.CreateElement(comprobante.Prefix, "Complemento", comprobante.NamespaceURI));
        complemento.AppendChild(timbre);
        return timbre;
    }

    static string Cancelar(string uuid, string rfcEmisor, string rfcReceptor)
    {
        Timbre timbre;
        string codigo = null, mensaje = null;
        if (uuid == null || !Timbres.TryGetValue(uuid.ToUpperInvariant(), out timbre) 
            || !string.Equals(timbre.RfcEmisor, rfcEmisor, StringComparison.OrdinalIgnoreCase)
            || !string.Equals(timbre.RfcReceptor, rfcReceptor, StringComparison.OrdinalIgnoreCase))
        {
            codigo = "205";
            mensaje = "UUID no encontrado para el emisor " + rfcEmisor + " y el receptor " + rfcReceptor;
        }
        else if (timbre.Cancelado)
        {
            codigo = "202";
            mensaje = "UUID previamente cancelado";
        }
        else
            timbre.Cancelado = true;
        if (codigo != null)
            return "<ResponseCancelaCFDi xmlns=\"" + Cancela + "\" canceled=\"false\"><Result xmlns=\"" + Conector + "\"><Message code=\"" + codigo + "\" message=\"" + SecurityElement.Escape(mensaje) + "\"/></Result></ResponseCancelaCFDi>";
        return "<ResponseCancelaCFDi xmlns=\"" + Cancela + "\" canceled=\"true\" fecha=\"" + DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture) + "\"/>";
    }

    // Answers as the text that TimbradoAteb reads: the stamped CFDI after its XML declaration, or
    // a Codigo of 3xx with its DescripcionError.
    static string GeneraTimbre(XmlElement cabecera, string xmlBytes)
    {
        if (Valor(cabecera, "UserName") != Ajuste("AtebUsuario") || Valor(cabecera, "Password") != Ajuste("AtebPassword"))
            return "<Error Codigo=\"302\"><DescripcionError>Usuario o contraseña incorrectos</DescripcionError></Error>";
        try
        {
            XmlDocument cfdi;
            Timbrar(Encoding.UTF8.GetString(Convert.FromBase64String(xmlBytes)), null, out cfdi);
            return "<?xml version=\"1.0\" encoding=\"UTF-8\"?>" + cfdi.DocumentElement.OuterXml;
        }
        catch (Rechazo ex)
        {
            return "<Error Codigo=\"301\"><DescripcionError>" + SecurityElement.Escape(ex.Message) + "</DescripcionError></Error>";
        }
    }

    // The connector's call: HTTP basic credentials, admin (a RequestAdmin) and request (a
    // RequestPrisatec).
    static string TimbrarConector(XmlElement operacion, string autorizacion)
    {
        if (autorizacion != "Basic " + Convert.ToBase64String(Encoding.UTF8.GetBytes(Ajuste("ConectorUsuario") + ":" + Ajuste("ConectorPassword"))))
            throw new UnauthorizedAccessException();
        XmlElement request = Hijo(operacion, "request");
        XmlDocument cfdi;
        XmlElement timbre = Timbrar(Valor(request, "Xml"), Valor(Hijo(operacion, "admin"), "Rfc") ?? "", out cfdi);
        return "<timbrarResponse xmlns=\"" + operacion.NamespaceURI + "\"><Id>" + SecurityElement.Escape(Valor(request, "Id")) + "</Id><UUID>" + timbre.GetAttribute("UUID")
            + "</UUID><FechaTimbrado>" + timbre.GetAttribute("FechaTimbrado") + "</FechaTimbrado><Xml>" + SecurityElement.Escape(cfdi.DocumentElement.OuterXml) + "</Xml></timbrarResponse>";
    }

    static string Json(string json, string nombre)
    {
        Match dato = Regex.Match(json ?? "", "\"" + nombre + "\":\"([^\"]*)\"");
        return dato.Success ? dato.Groups[1].Value : null;
    }

    // Balances are kept per account (NUMERO) and bolsa; a sale draws on the bolsa of its
    // operator.
    static string TiempoAire(XmlElement operacion)
    {
        string entidad = Valor(operacion, "entidad"), usuario = Valor(operacion, "usuario");
        string numero = Json(usuario, "NUMERO");
        bool acceso = Json(entidad, "USUARIO") == Ajuste("AireUsuario") && Json(entidad, "CONTRASENA") == Ajuste("AireContrasena")
            && numero == Ajuste("AireNumero") && Json(usuario, "NIP") == Ajuste("AireNip");
        string nombre = operacion.LocalName, motivo = "", dato;
        if (nombre == "consultar_saldo")
        {
            if (!acceso)
                throw new Rechazo("Acceso denegado");
            return Respuesta(nombre, "SALDO", Saldo(numero, Valor(operacion, "bolsa")).ToString(CultureInfo.InvariantCulture));
        }
        if (nombre != "ext_venta" && nombre != "ext_traspaso")
            throw new Rechazo("Operación desconocida: " + nombre);

        string bolsa = Valor(operacion, nombre == "ext_venta" ? "operador" : "bolsa");
        decimal monto;
        if (!acceso)
            motivo = "Acceso denegado";
        else if (!decimal.TryParse(Valor(operacion, "monto"), NumberStyles.Number, CultureInfo.InvariantCulture, out monto) || monto <= 0)
            motivo = "Monto no válido";
        else if (monto > Saldo(numero, bolsa))
            motivo = "Saldo insuficiente";
        else
        {
            Saldos[numero + "/" + bolsa] -= monto;
            if (nombre == "ext_traspaso")
                Saldos[Valor(operacion, "destino") + "/" + bolsa] = Saldo(Valor(operacion, "destino"), bolsa) + monto;
        }
        string estado = motivo == "" ? "ACEPTADA" : "RECHAZADA";
        if (nombre == "ext_venta")
            dato = motivo == "" ? (++folios).ToString("D10") : "";
        else
            dato = "1";
        return Respuesta(nombre, "ESTADO", estado, nombre == "ext_venta" ? "FOLIO_OPERADOR" : "INTENTOS", dato, "MOTIVO", motivo);
    }

    static decimal Saldo(string numero, string bolsa)
    {
        decimal saldo;
        if (!Saldos.TryGetValue(numero + "/" + bolsa, out saldo))
            Saldos[numero + "/" + bolsa] = saldo = decimal.Parse(Ajuste("SaldoInicial"), CultureInfo.InvariantCulture);
        return saldo;
    }

    static string Respuesta(string operacion, params string[] pares)
    {
        var texto = new StringBuilder("<" + operacion + "Response>");
        for (int i = 0; i < pares.Length; i += 2)
            texto.Append("<" + pares[i] + ">" + SecurityElement.Escape(pares[i + 1]) + "</" + pares[i] + ">");
        return texto.Append("</" + operacion + "Response>").ToString();
    }
}
