Imports System.Net.NetworkInformation
Imports MacAdd
Imports Xunit

Public Class MacTests

    <Fact>
    Public Sub LeeLasMacDeLosAdaptadoresActivos()
        ' The expected list is built from adapters that are up only, with each byte as two
        ' uppercase hex digits joined by colons, the same form the regex below demands.
        Dim activas = NetworkInterface.GetAllNetworkInterfaces().
            Where(Function(a) a.OperationalStatus = OperationalStatus.Up).
            Select(Function(a) String.Join(":", a.GetPhysicalAddress().GetAddressBytes().Select(Function(b) b.ToString("X2")))).ToList()
        Dim mac As New Mac

        Assert.Matches("^([0-9A-F]{2}:){5}[0-9A-F]{2}$", mac.Mac1)
        Assert.Contains(mac.Mac1, activas)
        ' Mac2 may be empty; otherwise it must differ from Mac1 and belong to an active adapter.
        Assert.True(mac.Mac2 = "" OrElse (mac.Mac2 <> mac.Mac1 AndAlso activas.Contains(mac.Mac2)))
    End Sub

End Class
