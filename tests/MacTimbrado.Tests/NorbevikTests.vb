Imports TimbradoDicom
Imports Xunit

' pyxter's address comes from App.config: the stand-in service on 127.0.0.1. Each test uses its
' own bolsa, since the stand-in keeps the balances while it runs.
Public Class NorbevikTests

    ''' <summary>
    ''' Operadora is given the bolsa's name too; the NIP defaults to the accepted one and is
    ''' overridden only to test a rejection.
    ''' </summary>
    Private Shared Function NuevoNorbevik(bolsa As String, Optional nip As String = "1234") As Norbevik
        Dim norbevik As New Norbevik
        norbevik.Usuario = "distribuidor"
        norbevik.Contraseña = "contrasena"
        norbevik.Numero = "5512345678"
        norbevik.NIP = nip
        norbevik.Bolsa = bolsa
        norbevik.Operadora = bolsa
        norbevik.Destino = "5587654321"
        Return norbevik
    End Function

    <Fact>
    Public Sub VentaDescuentaDelSaldo()
        Dim norbevik = NuevoNorbevik("VENTA")
        Dim saldo = norbevik.Saldo()
        norbevik.Monto = "100"

        ' The bolsa starts at 1000, so after a sale of 100 the balance must read 900; a sale of
        ' 1001 then exceeds it and must leave 900 untouched.
        Assert.Equal(1000, saldo)
        Assert.Equal("ACEPTADA", norbevik.Venta())
        Assert.NotEqual("", norbevik.FolioOperador)
        Assert.Equal(saldo - 100, norbevik.Saldo())

        norbevik.Monto = (saldo + 1).ToString()
        Assert.Equal("RECHAZADA", norbevik.Venta())
        Assert.Equal("Saldo insuficiente", norbevik.Motivo)
        Assert.Equal(saldo - 100, norbevik.Saldo())
    End Sub

    <Fact>
    Public Sub TraspasoMueveElSaldoAlDestino()
        Dim norbevik = NuevoNorbevik("TRASPASO")
        Dim saldo = norbevik.Saldo()
        norbevik.Monto = "250"

        Assert.Equal("ACEPTADA", norbevik.Traspaso())
        ' Intentos comes back as text; a transfer accepted on its first try reports "1".
        Assert.Equal("1", norbevik.Intentos)
        Assert.Equal(saldo - 250, norbevik.Saldo())
    End Sub

    <Fact>
    Public Sub NipIncorrectoSeRechaza()
        Dim norbevik = NuevoNorbevik("NIP", "0000")
        norbevik.Monto = "10"

        Assert.Equal("RECHAZADA", norbevik.Venta())
        Assert.Equal("Acceso denegado", norbevik.Motivo)
        ' With a wrong NIP, Saldo throws, whereas Venta reports the refusal through its return
        ' value and Motivo.
        Assert.ThrowsAny(Of Exception)(Function() norbevik.Saldo())
    End Sub

End Class
