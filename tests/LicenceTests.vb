Namespace Utility
Public Class LicenceTests

    <Fact>
    Public Sub VerifyKeyIsRefusedByTheLicenceServer()
        Dim finder As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        finder.Start()
        Dim port As Integer = CType(finder.LocalEndpoint, System.Net.IPEndPoint).Port
        finder.Stop()
        Dim server As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenceServer.exe") & """ " & port) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        Dim proxy As System.Net.IWebProxy = System.Net.WebRequest.DefaultWebProxy
        Try
            Assert.StartsWith("Licence server stand-in", server.StandardOutput.ReadLine())
            System.Net.WebRequest.DefaultWebProxy = New System.Net.WebProxy("http://127.0.0.1:" & port)
            Dim compName As String = "c", userName As String = "u", email As String = "e", licenseType As String = "l"
            Dim maxVer As String = "m", expireDate As String = "x", spent As String = "s", canUpgrade As Boolean = True

            ' A blank key must be refused without any request, since the next line the server
            ' prints is checked to be the one for K1.
            Assert.False(General.VerifyKey(" ", "P", compName, userName, licenseType, canUpgrade, maxVer))
            Assert.False(General.VerifyKey("K1", "P", compName, userName, licenseType, canUpgrade, maxVer))
            Assert.Equal("/verifykey.php?key=K1&prod=P", server.StandardOutput.ReadLine())
            Assert.False(General.VerifyKey("K2", "Q", compName, userName, email, licenseType, expireDate, spent))
            Assert.Equal("/verifykey2.php?key=K2&prod=Q", server.StandardOutput.ReadLine())
            ' A refusal must leave all eight variables exactly as they were set above.
            Assert.Equal("c u e l m x s True", String.Join(" ", compName, userName, email, licenseType, maxVer, expireDate, spent, canUpgrade))
        Finally
            ' The default proxy is put back and the server, which loops until ended, is killed
            ' even when an assert fails.
            System.Net.WebRequest.DefaultWebProxy = proxy
            server.Kill()
        End Try
    End Sub

End Class
End Namespace
