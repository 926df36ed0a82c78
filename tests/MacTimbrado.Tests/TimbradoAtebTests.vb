Imports System.IO
Imports TimbradoDicom
Imports Xunit

' Service1's address comes from App.config: the stand-in service on 127.0.0.1.
Public Class TimbradoAtebTests

    Private Shared Function NuevoTimbrado(password As String) As TimbradoAteb
        Dim timbrado As New TimbradoAteb
        timbrado.Usuario = "usuario"
        timbrado.Password = password
        Return timbrado
    End Function

    <Fact>
    Public Sub TimbraElTextoYLeeElTimbreDelCFDI()
        Dim timbrado = NuevoTimbrado("secreto")

        ' Timbrar is given the file's text, not its path, and reports success as a Boolean.
        Assert.True(timbrado.Timbrar(File.ReadAllText(TimbradoTests.Muestra)))
        Assert.Matches("^[0-9A-F]{8}-([0-9A-F]{4}-){3}[0-9A-F]{12}$", timbrado.UUID)
        Assert.Equal("3.3", timbrado.Version)
        ' The stamped CFDI text must carry, as an attribute, the same UUID that the property
        ' reports.
        Assert.Contains("UUID=""" & timbrado.UUID & """", timbrado.CFDI)
        Assert.NotEqual("", timbrado.SelloSAT)
        Assert.True(Date.TryParse(timbrado.FechaTimbrado, New Date))
    End Sub

    ''' <summary>
    ''' Two failures are tried: a wrong password, and a document cut off before its closing angle
    ''' bracket; each must return False and put the matching phrase into eError.
    ''' </summary>
    <Theory>
    <InlineData("otra", "<cfdi:Comprobante/>", "contraseña")>
    <InlineData("secreto", "<cfdi:Comprobante", "no es XML")>
    Public Sub RechazoDaFalsoConLaDescripcion(password As String, xml As String, descripcion As String)
        Dim timbrado = NuevoTimbrado(password)

        Assert.False(timbrado.Timbrar(xml))
        Assert.Contains(descripcion, timbrado.eError)
    End Sub

End Class
