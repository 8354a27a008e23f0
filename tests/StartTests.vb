Imports System.Text.RegularExpressions

Public Class StartTests

    <Fact>
    Public Sub StartLogsItselfAndRetriesARefusedConnectionFifteenTimes()
        Dim lSpace As New Workspace("REMOTESERVERPORT=" & ClosedPort())
        ' Day, month and year are joined without padding, matching how the program names its daily
        ' log and error files.
        Dim lStamp = Today.Day & Today.Month & Today.Year
        Using lProgram = lSpace.Start("OTD.exe")
            Dim lRefused = Function() Regex.Matches(lSpace.Read("ErrorFile" & lStamp), "^49System.Net.Sockets.SocketException", RegexOptions.Multiline).Count
            ' The count must reach exactly 17 within ten seconds; if it jumps past 17 between
            ' polls, the test fails.
            Assert.True(Workspace.Pump(Function() lRefused() = 17), "refused connections logged: " & lRefused())
            lProgram.Kill()
        End Using
        Assert.StartsWith("EXE STARTED AT ", lSpace.Read("LogFile" & lStamp))
    End Sub
End Class
