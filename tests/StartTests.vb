Imports System.Text.RegularExpressions

Public Class StartTests

    <Fact>
    Public Sub StartLogsItselfAndRetriesARefusedConnectionFifteenTimes()
        Dim lClosed As New TcpListener(IPAddress.Loopback, 0)
        lClosed.Start()
        lClosed.Stop()
        Dim lSpace As New Workspace("REMOTESERVERPORT=" & CType(lClosed.LocalEndpoint, IPEndPoint).Port)
        Dim lStamp = Today.Day & Today.Month & Today.Year
        Using lProgram = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OTD.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = lSpace.Folder})
            Dim lRefused = Function() Regex.Matches(lSpace.Read("ErrorFile" & lStamp), "^49System.Net.Sockets.SocketException", RegexOptions.Multiline).Count
            Assert.True(Workspace.Pump(Function() lRefused() = 17), "refused connections logged: " & lRefused())
            lProgram.Kill()
        End Using
        Assert.StartsWith("EXE STARTED AT ", lSpace.Read("LogFile" & lStamp))
    End Sub
End Class
