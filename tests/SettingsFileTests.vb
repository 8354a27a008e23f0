''' <summary>
''' Checks how File and ProxySettings read and rewrite Settings.ini in a scratch Workspace: how keys
''' are matched, which of two repeated keys wins, the ALLOWDOWNLOAD switch, and the shifted and
''' binary forms that the proxy dialog writes and BBSIML reads back. The test that fills the proxy
''' dialog runs the harness's OTD.Tests.exe entry in its own process, which pastes the arguments
''' into the dialog's fields and presses its button.
''' </summary>
Public Class SettingsFileTests

    <Fact>
    Public Sub KeysAreTrimmedAndCaseInsensitiveAndTheTwoReadersTakeOtherRepeats()
        Dim lSpace As New Workspace()
        ' Keys match after trimming and ignoring case, and a value is split at its first "=" only,
        ' so "a=b" survives whole.
        IO.File.WriteAllLines("Settings.ini", {" memberid = 111 ", "MEMBERID=222", "RemoteWEBAddress=a=b"})
        Dim lFile As New File
        lFile.ReadSettingsParameters()
        ' ReadSettingsParameters keeps the last repeat (222) while ReadParameters returns the
        ' first (111); a key absent from the file reads as an empty string.
        Assert.Equal("222", lFile.lMemberid)
        Assert.Equal("a=b", lFile.lRemotewebadd)
        Assert.Equal("111", lFile.ReadParameters("MemberID"))
        Assert.Equal("a=b", lFile.ReadParameters(" remotewebaddress"))
        Assert.Equal("", lFile.ReadParameters("FilePath"))
    End Sub

    <Fact>
    Public Sub DeltaDownloadTurnsAllowDownloadToYAndATradeTurnsOnlyThatKeyToN()
        ' The password value holds an "=" so that rewriting is checked to leave every other line
        ' exactly as it was.
        Dim lSpace As New Workspace("ALLOWDOWNLOAD=N", "PASSWORD=ZK]]:=")
        Dim lBefore = IO.File.ReadAllLines("Settings.ini")
        Dim lFile As New File
        For Each lDelta As Action In New Action() {AddressOf lFile.deltafileupdate, AddressOf New BBSIML().fileupdate}
            ' The file is reset before each action, so both start from ALLOWDOWNLOAD=N.
            IO.File.WriteAllLines("Settings.ini", lBefore)
            lDelta()
            ' Each of the two actions must change only the ALLOWDOWNLOAD=N line to Y.
            Assert.Equal(lBefore.Select(Function(l) If(l = "ALLOWDOWNLOAD=N", "ALLOWDOWNLOAD=Y", l)), IO.File.ReadAllLines("Settings.ini"))
        Next
        IO.File.AppendAllText("Settings.ini", "allowdownload=Y" & vbLf)
        ' File.fileupdate turns the upper-case key to N but leaves the appended lower-case repeat,
        ' so this rewrite matches the key with its case, unlike the two readers above.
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
        ' Only the shifted part must round-trip: the trailing ":" was never shifted, so it is cut
        ' off before comparing.
        Assert.Equal("localhost:3128", lServer.Substring(0, lServer.Length - 1))
        Dim lUrl = "http://trade.example.invalid:9500/otd"
        Assert.Equal(lUrl, lDialog.decrypts(lDialog.encrypts(lUrl, lUrl.Length), lUrl.Length))
        ' BBSIML decodes with its own decrypts, so it must reverse the dialog's encrypts for the
        ' same length.
        Assert.Equal(lUrl, New BBSIML().decrypts(lDialog.encrypts(lUrl, lUrl.Length), lUrl.Length))
    End Sub

    <Fact>
    Public Sub CreateProxyWritesTheShiftedLinesAtTheProxyLineAndKeepsTheLinesAfterIt()
        Dim lSpace As New Workspace()
        IO.File.AppendAllText("Settings.ini", "Domain=OLD" & vbLf & "EXTRA=1" & vbLf & vbLf)
        Dim lUrl = "http://trade.example.invalid:9500/otd"
        ' The arguments fill domain, user, password, URL, proxy server and port in that order; the
        ' password holds "=" to check a value containing the key separator.
        Using lDialog = lSpace.Start("OTD.Tests.exe", "CORP alice se=cr3t " & lUrl & " proxy.corp.invalid 3128")
            Assert.True(lDialog.WaitForExit(20000))
        End Using
        Dim lShift As New ProxySettings
        ' From the first "Proxy=" line on, the six written lines must come first, each shifted by
        ' its own text length, with server and port joined by ":"; then EXTRA=1 and the blank
        ' line, while the appended Domain=OLD must be gone.
        Assert.Equal({"Proxy=Y", "Domain=" & lShift.encrypts("CORP", 4), "ProxyUserName=" & lShift.encrypts("alice", 5),
                      "proxyPassword=" & lShift.encrypts("se=cr3t", 7), "RemoteWEBAddress=" & lShift.encrypts(lUrl, lUrl.Length),
                      "proxyserverAndPort=" & lShift.encrypts("proxy.corp.invalid:3128", 23) & ":", "EXTRA=1", ""},
                     IO.File.ReadAllLines("Settings.ini").SkipWhile(Function(l) Not l.StartsWith("Proxy=")))
    End Sub

    <Fact>
    Public Sub TheBinaryFormHoldsEachCharactersBitsLowestFirstAndReadsBack()
        Dim lDialog As New ProxySettings
        ' A is 65, binary 1000001; written lowest bit first and padded to eight digits it becomes
        ' 10000010, and B (66) becomes 01000010.
        Assert.Equal("10000010" & "01000010", lDialog.stringtobinary("AB", 2))
        Assert.Equal("Proxy", lDialog.binarytostring(lDialog.stringtobinary("Proxy", 5)))
    End Sub
End Class
