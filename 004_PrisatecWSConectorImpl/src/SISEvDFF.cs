using System;
using System.Xml;
using Prisatec.WS.Conector;

namespace Prisatec.WS.Conector.Impl
{
    /// <summary>
    /// Holds the issuer's credentials for one service call. Setters store values as given, with no
    /// null or empty check, so callers must validate them.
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

    /// <summary>
    /// Pairs a document identifier with its XML text, which is kept as a string and not parsed
    /// here.
    /// </summary>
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

    public class ConectorPrisatecException : Exception
    {
        public ConectorPrisatecException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Keeps the underlying failure as InnerException so its cause survives wrapping.
        /// </summary>
        public ConectorPrisatecException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }

}
