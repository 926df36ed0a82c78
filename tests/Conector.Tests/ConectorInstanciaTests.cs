/*
 * Checks that ConectorInstancia builds objects by full type name from the assembly holding
 * RequestAdmin, through an instance and through the static newInstance, and gives null for an
 * unknown name.
 */
using Prisatec.WS.Conector;
using Prisatec.WS.Conector.Impl;
using Xunit;

public class ConectorInstanciaTests
{
    private static readonly string Dll = typeof(RequestAdmin).Assembly.Location;

    [Fact]
    public void CreaObjetosDeLaDllPorSuNombre()
    {
        Assert.IsType<RequestAdmin>(new ConectorInstancia().createInstance(Dll, "Prisatec.WS.Conector.Impl.RequestAdmin"));
        Assert.IsType<RequestPrisatec>(ConectorInstancia.newInstance(Dll, "Prisatec.WS.Conector.Impl.RequestPrisatec"));
        Assert.Null(new ConectorInstancia().createInstance(Dll, "Prisatec.WS.Conector.Impl.NoExiste"));
    }
}
