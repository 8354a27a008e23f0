Imports System.Drawing

Public Class TradeTests
    ''' <summary>
    ''' The download file names end in the day as yyyyMMdd.
    ''' </summary>
    Private ReadOnly lDate As String = Today.ToString("yyyyMMdd")

    ''' <summary>
    ''' Builds a trade message: the code, TradeSeparator, then rows joined by TradeRowSeparator.
    ''' Each row's leading fields are joined by TradeDataSeparator, and its last element follows
    ''' TradeSegIndSeparator as the segment indicator, so {"T1,A","T2,B","1"} sends two CSV lines
    ''' with indicator 1.
    ''' </summary>
    Private Shared Function Trade(pForm As BBSIML, pCode As String, ParamArray pRows()() As String) As String
        Return pCode & pForm.TradeSeparator & String.Join(pForm.TradeRowSeparator,
            pRows.Select(Function(r) String.Join(pForm.TradeDataSeparator, r.Take(r.Length - 1)) & pForm.TradeSegIndSeparator & r.Last()))
    End Function

    <Fact>
    Public Sub LoginThenDownloadKeepsOldFilesAndWritesOneCsvPerSegment()
        Dim lServer As New FakeServer
        Dim lSpace As New Workspace("REMOTESERVERPORT=" & lServer.Port)
        IO.File.WriteAllText("EQ_ITR_1234_" & lDate & ".csv", "OLD" & vbLf)
        Dim lForm = LoggedIn(lServer)
        ' Fixed-width login line: the 10-wide code 1900, a 10-wide member id, a 15-wide login id,
        ' a 10-wide field, then the 8-wide password at column 46, the offsets the trade server
        ' stub parses.
        Assert.Equal("1900      1234      USER01         BBS01     PASS01  00:00:00Y TM1.3  ", lServer.Login)
        Assert.Equal(Color.Blue, lForm.Controls("lbl_RemoteStatus").ForeColor)

        ' Indicator 1 rows go to EQ_ITR and indicator 2 rows to EQD_ITRTM; the code 2 row with
        ' indicator 9 goes to ITRTM.
        lServer.Writer.WriteLine(Trade(lForm, "1", {"T1,A", "T2,B", "1"}, {"T3,C", "2"}))
        lServer.Writer.WriteLine(Trade(lForm, "2", {"T4,D", "9"}))
        ' The status line comes after the trades, so once the label shows it, the two trade
        ' messages sent before it have been read.
        lServer.Writer.WriteLine("700 " & "MARKET OPEN".PadRight(250))
        Assert.True(Workspace.Pump(Function() lForm.Controls("lbl_RemoteStatus").Text = "REMOTE SERVER STATUS : MARKET OPEN"))

        Assert.Equal({"T1,A", "T2,B"}, IO.File.ReadAllLines("EQ_ITR_1234_" & lDate & ".csv"))
        ' With ALLOWDOWNLOAD on, the day's existing file is moved aside under a _Backup_ name
        ' before the new rows are written.
        Assert.Equal("OLD", IO.File.ReadAllText(Directory.GetFiles(".", "EQ_ITR_1234_" & lDate & ".csv_Backup_*").Single()).Trim())
        Assert.Equal({"T3,C"}, IO.File.ReadAllLines("EQD_ITRTM_1234_" & lDate & ".csv"))
        Assert.Equal({"T4,D"}, IO.File.ReadAllLines("ITRTM_1234_" & lDate & ".csv"))
        Assert.Contains("ALLOWDOWNLOAD=N", IO.File.ReadAllLines("Settings.ini"))
    End Sub

    <Fact>
    Public Sub WithoutAllowDownloadTradesAreAppendedInFilePath()
        Dim lServer As New FakeServer
        ' With ALLOWDOWNLOAD=N, MEMBERTYPE=CM and FilePath=out/, indicator 3 rows go to BFX_ITRCM
        ' and indicator 5 rows to DB_ITR, both under out/.
        Dim lSpace As New Workspace("REMOTESERVERPORT=" & lServer.Port, "ALLOWDOWNLOAD=N", "FilePath=out/", "MEMBERTYPE=CM")
        Directory.CreateDirectory("out")
        IO.File.WriteAllText("out/BFX_ITRCM_1234_" & lDate & ".csv", "OLD" & vbLf)
        Dim lForm = LoggedIn(lServer)
        lServer.Writer.WriteLine(Trade(lForm, "1", {"T1,A", "3"}, {"T2,B", "5"}))
        Assert.True(Workspace.Pump(Function() lSpace.Read("out/DB_ITR_1234_" & lDate & ".csv") <> ""))
        ' The old line stays first: rows are appended, not replacing the file, and no backup is
        ' made.
        Assert.Equal({"OLD", "T1,A"}, IO.File.ReadAllLines("out/BFX_ITRCM_1234_" & lDate & ".csv"))
        Assert.Equal({"T2,B"}, IO.File.ReadAllLines("out/DB_ITR_1234_" & lDate & ".csv"))
        Assert.DoesNotContain(Directory.GetFiles("out"), Function(f) f.Contains("_Backup_"))
    End Sub

    <Fact>
    Public Sub RefusedOrUnreadableLoginClosesTheConnection()
        Dim lServer As New FakeServer
        Dim lSpace As New Workspace("REMOTESERVERPORT=" & lServer.Port)
        Dim lForm = Connected(lServer)
        lServer.Writer.WriteLine("7001INVALID LOGIN")
        Dim lStatus = lForm.Controls("lbl_RemoteStatus")
        Assert.True(Workspace.Pump(Function() lStatus.Text = "REMOTE SERVER STATUS : INVALID LOGIN"))
        Assert.Equal(Color.Red, lStatus.ForeColor)
        ' A null read means the program closed its end after the 7001 reply.
        Assert.Null(lServer.Reader.ReadLine())
        ' So does a reply too short to read.
        Dim lShort As New FakeServer
        ' A fresh server and workspace are used because Accept stops the first listener.
        lSpace = New Workspace("REMOTESERVERPORT=" & lShort.Port)
        Connected(lShort)
        lShort.Writer.WriteLine("70")
        Assert.Null(lShort.Reader.ReadLine())
    End Sub

    <Fact>
    Public Sub LongMemberIdAndEncryptedPasswordGoDecodedIntoTheLoginLine()
        Dim lServer As New FakeServer
        Dim lSpace As New Workspace("REMOTESERVERPORT=" & lServer.Port, "MEMBERID=123456789", "EncryptPassword=Y", "PASSWORD=ZK]]:;")
        Connected(lServer)
        ' A member id longer than 8 characters takes a 20-wide field, which moves every later
        ' field 10 columns right.
        Assert.Equal("1900      123456789           USER01         BBS01     PASS01  00:00:00Y TM1.3  ", lServer.Login)
    End Sub

    <Fact>
    Public Sub BroadcastShowsOnItsLineAndOneEndingInClsDisconnects()
        Dim lServer As New FakeServer
        Dim lSpace As New Workspace("REMOTESERVERPORT=" & lServer.Port)
        Dim lForm = LoggedIn(lServer)
        Dim lBroadcast = lForm.Controls("lbl_BroadCastMsg")
        Dim lStatus = lForm.Controls("lbl_RemoteStatus")
        ' The label shows the text between the 4-character code and the trailing 5 characters.
        lServer.Writer.WriteLine("9999MARKET CLOSES EARLY12345")
        Assert.True(Workspace.Pump(Function() lBroadcast.Text = "BROADCAST STATUS : MARKET CLOSES EARLY"))
        lServer.Writer.WriteLine("9999SESSION ENDED12345CLS")
        Assert.True(Workspace.Pump(Function() lBroadcast.Text = "BROADCAST STATUS : SESSION ENDED"))
        Assert.True(Workspace.Pump(Function() lStatus.Text.StartsWith("REMOTE SERVER STATUS : Disconnected from Remote Machine")))
        Assert.Null(lServer.Reader.ReadLine())
        ' The listener stopped once it accepted, so the health check after the CLS disconnect
        ' cannot reconnect and logs the failure.
        lForm.sendData30Sec()
        Assert.Equal("REMOTE SERVER STATUS : Unable to Connect Remote Machine", lStatus.Text)
        Assert.Contains("Unable to Connect Remote Machine", lSpace.Read("ErrorFile" & Today.Day & Today.Month & Today.Year))
    End Sub

    <Fact>
    Public Sub HealthCheckSendsHealthcheckupWhileConnected()
        Dim lServer As New FakeServer
        Dim lSpace As New Workspace("REMOTESERVERPORT=" & lServer.Port)
        LoggedIn(lServer).sendData30Sec()
        ' While connected, the health check sends the single line Healthcheckup.
        Assert.Equal("Healthcheckup", lServer.Reader.ReadLine())
    End Sub

    <Fact>
    Public Sub ProxyWithoutRemoteAddressAsksForIt()
        ' Proxy is switched on with no proxy or remote address written by the dialog.
        Dim lSpace As New Workspace("Proxy=Y")
        Dim lForm As New BBSIML
        lForm.Show()
        Assert.True(Workspace.Pump(Function() lForm.Controls("lbl_RemoteStatus").Text = "REMOTE SERVER STATUS : PLEASE ENTER PROXY AND RESTART OTD"))
    End Sub

    <Fact>
    Public Sub AProxyThatRefusesTheConnectionIsLoggedAndTheProgramRunsOn()
        Dim lSpace As New Workspace("Proxy=Y")
        Dim lShift As New ProxySettings
        Dim lProxy = "127.0.0.1:" & ClosedPort()
        IO.File.AppendAllLines("Settings.ini", {"RemoteWEBAddress=" & lShift.encrypts("http://trade.invalid/", 21), "proxyserverAndPort=" & lShift.encrypts(lProxy, lProxy.Length) & ":"})
        Using lProgram = lSpace.Start("OTD.exe")
            Assert.True(Workspace.Pump(Function() lSpace.Read("ErrorFile" & Today.Day & Today.Month & Today.Year).Contains("Unable to Connect Remote Machine")))
            ' The refused proxy connection is logged without ending the process.
            Assert.False(lProgram.HasExited)
            lProgram.Kill()
        End Using
    End Sub
End Class
