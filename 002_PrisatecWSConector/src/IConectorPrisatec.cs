/*
 * Declares calls to set credentials, the endpoint and the SOAP action, build a request and fill it
 * with named values, invoke the service, and read named results.
 */
namespace Prisatec.WS.Conector
{
    public interface IConectorPrisatec
    {

        void establecerAcceso(string usuario, string password);
        void establecerEndPoint(string endPoint);
        void establecerSoapAction(string nameSpace, string metodo);
        void crearPeticion();
        void consumirServicio();
        void asignarEnPeticion(string nombre, object value);
        object obtenerDeRespuesta(string nombre);
    }
}
