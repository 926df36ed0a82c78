/*
 * Calls a SOAP 1.1 service and reads back its answer, with two plain holder classes for credential
 * and request values. SISEvDFF keeps state between calls: the configuration values, the request
 * document with its operation element, and the last parsed answer. The operation name and
 * namespace must be set before crearPeticion, crearPeticion must run before asignarEnPeticion, and
 * the answer is available only after consumirServicio. Failures of the call are wrapped in
 * ConectorPrisatecException.
 */
using System;
using System.Globalization;
using System.IO;
using System.Net;
using System.Reflection;
using System.Text;
using System.Xml;
using Prisatec.WS.Conector;

namespace Prisatec.WS.Conector.Impl
{
    /// <summary>
    /// Holds credential values as plain get/set properties, with no checks.
    /// </summary>
    public class RequestAdmin 
    {
	        #region Variables privadas
		private string _certificado;
		private string _llave;
		private string _password;
		private string _rfc;
		private string _token;
        #endregion

		#region Métodos y funciones publicos
		public string Certificado
		{
			get {return _certificado;}
			set {_certificado=value;}
		}

		public string Llave
		{
			get {return _llave;}
			set {_llave=value;}
		}

		public string Password
		{
			get {return _password;}
			set {_password=value;}
		}

		public string Rfc
		{
			get {return _rfc;}
			set {_rfc=value;}
		}

		public string Token
		{
			get {return _token;}
			set {_token=value;}
		}
        #endregion
    }

    public class RequestPrisatec 
    {
        #region Variables privadas
	        private string _id;
		private string _Xml;
        #endregion

		#region Métodos y funciones publicos
		public string Id
		{
			get {return _id;}
			set {_id=value;}
		}

		public string Xml
		{
			get {return _Xml;}
			set {_Xml=value;}
		}
        #endregion
    }

    /// <summary>
    /// The connector over SOAP 1.1: the request is built in the order that IConectorPrisatec
    /// documents, sent with HTTP basic credentials, and the answer is kept for reading.
    /// </summary>
    public class SISEvDFF : IConectorPrisatec
    {
        /// <summary>
        /// The "soap" prefix is bound to this namespace on both Envelope and Body.
        /// </summary>
        private const string SoapEnvelope = "http://schemas.xmlsoap.org/soap/envelope/";

        #region Variables privadas
		private string _usuario;
		private string _password;
		private string _endPoint;
		private string _nameSpace;
		private string _metodo;
		private XmlDocument _peticion;
		/// <summary>
		/// Operation element inside Body; asignarEnPeticion appends to it, so it stays null until
		/// crearPeticion runs.
		/// </summary>
		private XmlElement _operacion;
		private XmlDocument _respuesta;
        #endregion

		#region Métodos y funciones publicos
		public void establecerAcceso(string usuario, string password)
		{
			_usuario=usuario;
			_password=password;
		}

		public void establecerEndPoint(string endPoint)
		{
			_endPoint=endPoint;
		}

		public void establecerSoapAction(string nameSpace, string metodo)
		{
			_nameSpace=nameSpace;
			_metodo=metodo;
		}

		public void crearPeticion()
		{
			_peticion=new XmlDocument();
			XmlElement sobre=_peticion.CreateElement("soap", "Envelope", SoapEnvelope);
			XmlElement cuerpo=_peticion.CreateElement("soap", "Body", SoapEnvelope);
			// The operation element is named after _metodo in _nameSpace, so establecerSoapAction
			// has to be called first.
			_operacion=_peticion.CreateElement(_metodo, _nameSpace);
			_peticion.AppendChild(sobre).AppendChild(cuerpo).AppendChild(_operacion);
		}

		public void asignarEnPeticion(string nombre, object value)
		{
			_operacion.AppendChild(Elemento(nombre, value));
		}

		public void consumirServicio()
		{
			// Cleared first, so after a failed call obtenerDeRespuesta returns null rather than
			// the previous answer.
			_respuesta=null;
			try
			{
				HttpWebRequest solicitud=(HttpWebRequest)WebRequest.Create(_endPoint);
				solicitud.Method="POST";
				solicitud.ContentType="text/xml; charset=utf-8";
				solicitud.Headers["SOAPAction"]="\""+_nameSpace+_metodo+"\"";
				// Set by hand, so the credentials go out with the first request instead of waiting
				// for a challenge.
				solicitud.Headers[HttpRequestHeader.Authorization]="Basic "+Convert.ToBase64String(Encoding.UTF8.GetBytes(_usuario+":"+_password));
				using (Stream flujo=solicitud.GetRequestStream())
					_peticion.Save(flujo);
				_respuesta=Leer(solicitud.GetResponse());
			}
			catch (Exception ex)
			{
				// Uses the SOAP faultstring when the error response carries one, otherwise the
				// exception's own message; the original is kept as the inner exception.
				throw new ConectorPrisatecException(Falla(ex as WebException) ?? ex.Message, ex);
			}
		}

		public object obtenerDeRespuesta(string nombre)
		{
			if (_respuesta==null)
				return null;
			// "*" walks every element in document order, and only the local name is compared, so
			// prefixes and namespaces are ignored and the first match wins.
			foreach (XmlElement elemento in _respuesta.GetElementsByTagName("*"))
				if (elemento.LocalName==nombre)
					return elemento.InnerText;
			return null;
		}
		#endregion

		#region Métodos y funciones privados
		// A simple value is written as the element's text; an object, with one child for each
		// public property.
		private XmlElement Elemento(string nombre, object value)
		{
			XmlElement elemento=_peticion.CreateElement(nombre, _nameSpace);
			// Strings and value types become text in the invariant culture, so 1.5m is written as
			// "1.5". A null value gives an empty element. Other objects recurse, one child per
			// public property, each in the same namespace.
			if (value is string || value is ValueType)
				elemento.InnerText=Convert.ToString(value, CultureInfo.InvariantCulture);
			else if (value!=null)
				foreach (PropertyInfo propiedad in value.GetType().GetProperties())
					elemento.AppendChild(Elemento(propiedad.Name, propiedad.GetValue(value, null)));
			return elemento;
		}

		private static XmlDocument Leer(WebResponse respuesta)
		{
			XmlDocument documento=new XmlDocument();
			using (respuesta)
			using (Stream flujo=respuesta.GetResponseStream())
				documento.Load(flujo);
			return documento;
		}

		// A SOAP fault comes with an HTTP error: its faultstring tells why.
		private static string Falla(WebException ex)
		{
			if (ex==null || ex.Response==null)
				return null;
			try
			{
				// Leer also disposes the error response. A body that is not XML yields null, and
				// the caller then falls back to the exception message.
				XmlNodeList texto=Leer(ex.Response).GetElementsByTagName("faultstring");
				return texto.Count>0 ? texto[0].InnerText : null;
			}
			catch (XmlException)
			{
				return null;
			}
		}
		#endregion
    }

    public class ConectorPrisatecException : Exception
    {
        public ConectorPrisatecException(string message)
            : base(message)
        {
        }

        public ConectorPrisatecException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }

}
