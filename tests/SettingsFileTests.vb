Public Class SettingsFileTests

    <Fact>
    Public Sub KeysAreTrimmedAndCaseInsensitiveAndTheTwoReadersTakeOtherRepeats()
        Dim lSpace As New Workspace()
        IO.File.WriteAllLines("Settings.ini", {" memberid = 111 ", "MEMBERID=222", "RemoteWEBAddress=a=b"})
        Dim lFile As New File
        lFile.ReadSettingsParameters()
        Assert.Equal("222", lFile.lMemberid)
        Assert.Equal("a=b", lFile.lRemotewebadd)
        Assert.Equal("111", lFile.ReadParameters("MemberID"))
        Assert.Equal("a=b", lFile.ReadParameters(" remotewebaddress"))
        Assert.Equal("", lFile.ReadParameters("FilePath"))
    End Sub

    <Fact>
    Public Sub DeltaDownloadTurnsAllowDownloadToYAndATradeTurnsOnlyThatKeyToN()
        Dim lSpace As New Workspace("ALLOWDOWNLOAD=N", "PASSWORD=ZK]]:=")
        Dim lBefore = IO.File.ReadAllLines("Settings.ini")
        Dim lFile As New File
        lFile.deltafileupdate()
        Assert.Equal(lBefore.Select(Function(l) If(l = "ALLOWDOWNLOAD=N", "ALLOWDOWNLOAD=Y", l)), IO.File.ReadAllLines("Settings.ini"))
        IO.File.AppendAllText("Settings.ini", "allowdownload=Y" & vbLf)
        lFile.fileupdate()
        Dim lAfter = IO.File.ReadAllLines("Settings.ini")
        Assert.Contains("ALLOWDOWNLOAD=N", lAfter)
        Assert.Contains("allowdownload=Y", lAfter)
    End Sub

    <Fact>
    Public Sub ProxyValuesDecodeToWhatWasEntered()
        Dim lDialog As New ProxySettings
        ' Create Proxy writes proxyserverAndPort as the shifted "server:port" and an unshifted ":" after it.
        Dim lServer = lDialog.decrypts(lDialog.encrypts("localhost:3128", 14) & ":", 28)
        Assert.Equal("localhost:3128", lServer.Substring(0, lServer.Length - 1))
        Assert.Equal("user", New BBSIML().decrypts(lDialog.encrypts("user", 4), 28))
    End Sub
End Class
