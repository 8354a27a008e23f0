' Appends text to log files, looks up single settings from Settings.ini, loads the known settings
' into public string fields, and switches the ALLOWDOWNLOAD entry between Y and N by rewriting the
' whole settings file. The append writers and the settings readers catch and discard every
' exception, so a missing file or a failed write leaves no trace for the caller.
' ReadSettingsParameters must run before the public fields hold anything; until then they are
' Nothing. fileupdate and deltafileupdate change only the file on disk, so fields loaded earlier
' keep their old value until ReadSettingsParameters runs again.
Imports System.IO
Imports System.Text


Public Class File

    ''' <summary>
    ''' Writes pMessage with no line terminator, so successive calls run together on one line unless
    ''' the message carries its own line breaks; WriteFile and WriteInFile add a newline instead.
    ''' </summary>
    Public Sub WriteInTradeFile(ByVal pFName As String, ByVal pMessage As String)
        Try
            ' Responsible to put some text on file after loged

            Dim lFStream As FileStream
            Dim lSWriter As StreamWriter

            ' FileMode.Append creates the file when it is missing and positions at its end, and
            ' FileShare.ReadWrite lets other handles keep the file open for reading and writing at
            ' the same time.
            lFStream = System.IO.File.Open(pFName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            lSWriter = New StreamWriter(lFStream)

            lSWriter.Write(pMessage)
            ' Flush pushes the buffered text into the stream before the writer closes; closing the
            ' writer also closes lFStream.
            lSWriter.Flush()
            lSWriter.Close()
            lFStream.Close()

        Catch ex As Exception
            'Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Each call appends pMessage followed by a newline, so every message lands on its own line.
    ''' </summary>
    Public Sub WriteFile(ByVal pFName As String, ByVal pMessage As String)
        Try
            ' Responsible to put some text on file after loged

            Dim lFStream As FileStream
            Dim lSWriter As StreamWriter

            lFStream = System.IO.File.Open(pFName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            lSWriter = New StreamWriter(lFStream)

            lSWriter.WriteLine(pMessage)
            lSWriter.Flush()
            lSWriter.Close()
            lFStream.Close()

        Catch ex As Exception
            'Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Same body as WriteFile: appends pMessage plus a newline.
    ''' </summary>
    Public Sub WriteInFile(ByVal pFName As String, ByVal pMessage As String)
        Try
            ' Responsible to put some text on file after loged

            Dim lFStream As FileStream
            Dim lSWriter As StreamWriter

            lFStream = System.IO.File.Open(pFName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            lSWriter = New StreamWriter(lFStream)

            lSWriter.WriteLine(pMessage)
            lSWriter.Flush()
            lSWriter.Close()
            lFStream.Close()

        Catch ex As Exception
            'Nothing
        End Try
    End Sub

    Public Sub ReadFile(ByVal pFName As String)
        Try
            Dim lFStream As FileStream
            Dim lSReader As StreamReader

            lFStream = System.IO.File.Open(pFName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            lSReader = New StreamReader(lFStream)

            lSReader.Close()
            lFStream.Close()

        Catch ex As Exception
            'Nothing
        End Try
    End Sub

    ''' <summary>
    ''' A relative path, so it resolves against the process's current working directory, not the
    ''' executable's folder.
    ''' </summary>
    Public Const FILE_PARAMETERS As String = "Settings.ini"

    ''' <summary>
    ''' Returns the trimmed value of the first line whose key matches lReqOption, ignoring case and
    ''' surrounding spaces, or "" when no line matches; if the file can't be opened the exception is
    ''' caught and the function falls through, returning Nothing. Example: the line " AllowDownload
    ''' = Y " with lReqOption "allowdownload" gives "Y".
    ''' </summary>
    Public Function ReadParameters(ByVal lReqOption As String) As String

        Dim lStreamReader As StreamReader = Nothing
        Dim lLine As String
        Dim lValue As String = ""

        Try
            lStreamReader = New StreamReader(FILE_PARAMETERS)
            lLine = lStreamReader.ReadLine()

            ' Read until can read or EOF

            Do While Not (lLine Is Nothing)
                ' The limit of 2 splits only at the first "=", so a value may itself contain "=":
                ' "PASSWORD=a=b" yields the value "a=b".
                Dim lElements() As String = Split(lLine, "=", 2)

                ' Lines without "=", such as blank lines or section headers, give one element and
                ' are skipped.
                If lElements.Length = 2 Then
                    Dim lSwitch As String = UCase(Trim(lElements(0)))
                    If lSwitch = UCase(Trim(lReqOption)) Then
                        lValue = Trim(lElements(1))
                        ' The first match wins; later lines with the same key are never read.
                        Exit Do
                    End If
                End If

                lLine = lStreamReader.ReadLine()
            Loop

            ' Return that
            lStreamReader.Dispose()
            lStreamReader.Close()
            Return lValue

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Filled by ReadSettingsParameters; a key absent from the file leaves its field unchanged,
    ''' Nothing on the first load.
    ''' </summary>
    Public lRemoteserverip As String
    Public lRemoteserverport As String
    Public lMemberid As String
    Public lBbsid As String
    Public lLoginid As String
    Public lPassword As String
    Public lAllowdownload As String
    Public lTimestamp As String
    Public lReconnect As String
    Public lIntervalforsenddata As String
    Public lMembertype As String
    Public lEq As String
    Public lEqd As String
    Public lBfx As String
    Public lSlb As String
    Public ldb As String
    Public lOthers As String
    Public lDomain As String
    Public lProxy As String
    Public lProxyuname As String
    Public lProxypass As String
    Public lRemotewebadd As String
    Public lProxyserverandport As String
    Public lencryptpass As String
    Public lFilepath As String
    Public lFileType As String


    Public Sub WriteParameters(ByVal lReqOption As String)

        Dim lStreamReader As StreamReader = Nothing

        Try
            lStreamReader = New StreamReader(FILE_PARAMETERS)
            lStreamReader.Close()

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites the whole settings file and turns ALLOWDOWNLOAD=Y into N. A line without "=" is
    ''' written back as it was.
    ''' </summary>
    Public Sub fileupdate()
        Dim lStreamReader1 As StreamReader
        Dim datatbl_infile1 As DataTable
        Dim datacol1 As DataColumn
        Dim lline1 As String

        ''''''Now update the values in the settings.ini file'''''

        lStreamReader1 = New StreamReader(FILE_PARAMETERS)
        ' Column 0 holds the text before the first "=", untrimmed, and column 1 the rest of the
        ' line, or DBNull when the line has no "=".
        datatbl_infile1 = New DataTable
        datacol1 = New DataColumn("first")
        datatbl_infile1.Columns.Add(datacol1)
        datacol1 = New DataColumn("secod")
        datatbl_infile1.Columns.Add(datacol1)
        ' Peek returns -1 only at end of stream, so every line, blank ones included, becomes a
        ' row.
        Do While lStreamReader1.Peek() > -1
            lline1 = lStreamReader1.ReadLine()
            ' Example: "ALLOWDOWNLOAD=Y" gives {"ALLOWDOWNLOAD", "Y"}; "[Main]" gives {"[Main]"}.
            Dim delimit1() As String = lline1.Split(New Char() {"="c}, 2)
            datatbl_infile1.Rows.Add(New String() {delimit1(0), If(delimit1.Length > 1, delimit1(1), Nothing)})
        Loop
        lStreamReader1.Dispose()
        ' The reader has to be closed before the StreamWriter below opens the same path.
        lStreamReader1.Close()

        ' This constructor truncates the existing file, so everything is rebuilt from the rows
        ' read above; with no Try here, an exception reaches the caller.
        Dim fw As TextWriter = New StreamWriter(FILE_PARAMETERS)
        Dim row As Integer

        For row = 0 To datatbl_infile1.Rows.Count - 1
            ' The key must match exactly, with case and spaces, while the value is trimmed and
            ' uppercased. Example: "ALLOWDOWNLOAD= y" becomes "ALLOWDOWNLOAD=N", but
            ' "AllowDownload=Y" or "ALLOWDOWNLOAD =Y" is left as it is. A DBNull value gives ""
            ' and never matches.
            If datatbl_infile1.Rows(row).Item(1).ToString().Trim().ToUpper() = "Y" AndAlso datatbl_infile1.Rows(row).Item(0).ToString() = "ALLOWDOWNLOAD" Then
                fw.WriteLine(datatbl_infile1.Rows(row).Item(0).ToString() + "=N")
            Else
                ' Other lines are written back with their key and value untouched, keeping their
                ' spacing; a line without "=" stays without one.
                fw.WriteLine(datatbl_infile1.Rows(row).Item(0).ToString() + If(datatbl_infile1.Rows(row).IsNull(1), "", "=" + datatbl_infile1.Rows(row).Item(1).ToString()))
            End If
        Next
        fw.Close()
    End Sub

    ''' <summary>
    ''' Reverse of fileupdate: rewrites the settings file and turns ALLOWDOWNLOAD=N into Y, using
    ''' the same parse and the same exact-key rule; every matching line is changed, duplicates
    ''' included.
    ''' </summary>
    Public Sub deltafileupdate()
        Dim lStreamReader1 As StreamReader
        Dim datatbl_infile1 As DataTable
        Dim datacol1 As DataColumn
        Dim lline1 As String

        ''''''Now update the values in the settings.ini file'''''

        lStreamReader1 = New StreamReader(FILE_PARAMETERS)
        datatbl_infile1 = New DataTable
        datacol1 = New DataColumn("first")
        datatbl_infile1.Columns.Add(datacol1)
        datacol1 = New DataColumn("secod")
        datatbl_infile1.Columns.Add(datacol1)
        Do While lStreamReader1.Peek() > -1
            lline1 = lStreamReader1.ReadLine()
            Dim delimit1() As String = lline1.Split(New Char() {"="c}, 2)
            datatbl_infile1.Rows.Add(New String() {delimit1(0), If(delimit1.Length > 1, delimit1(1), Nothing)})
        Loop
        lStreamReader1.Dispose()
        lStreamReader1.Close()

        Dim fw As TextWriter = New StreamWriter(FILE_PARAMETERS)
        Dim row As Integer

        For row = 0 To datatbl_infile1.Rows.Count - 1
            ' Example: "ALLOWDOWNLOAD=n " becomes "ALLOWDOWNLOAD=Y"; a key with different case or
            ' trailing spaces is not changed.
            If datatbl_infile1.Rows(row).Item(1).ToString().Trim().ToUpper() = "N" AndAlso datatbl_infile1.Rows(row).Item(0).ToString() = "ALLOWDOWNLOAD" Then
                fw.WriteLine(datatbl_infile1.Rows(row).Item(0).ToString() + "=Y")
            Else
                ' Lines without "=" are written back without one, and other values keep their
                ' original spacing.
                fw.WriteLine(datatbl_infile1.Rows(row).Item(0).ToString() + If(datatbl_infile1.Rows(row).IsNull(1), "", "=" + datatbl_infile1.Rows(row).Item(1).ToString()))
            End If
        Next
        fw.Close()
    End Sub

    ''' <summary>
    ''' Scans every line and stores each recognised value in its field; when a key repeats, the last
    ''' line wins, unlike ReadParameters where the first wins.
    ''' </summary>
    Public Sub ReadSettingsParameters()

        Dim lStreamReader As StreamReader = Nothing
        Dim lLine As String

        Try
            lStreamReader = New StreamReader(FILE_PARAMETERS)
            lLine = lStreamReader.ReadLine()

            ' Read until can read or EOF

            Do While Not (lLine Is Nothing)
                ' A line without "=" gives one element and an empty key, which matches no setting.
                Dim lElements() As String = Split(lLine, "=", 2)

                ' Both sides are uppercased and trimmed, so "EncryptPassword" matches
                ' "ENCRYPTPASSWORD = x" in the file.
                Dim lSwitch As String = If(lElements.Length = 2, UCase(Trim(lElements(0))), "")
                If lSwitch = UCase(Trim("REMOTESERVERIP")) Then
                    lRemoteserverip = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("REMOTESERVERPORT")) Then
                    lRemoteserverport = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("MEMBERID")) Then
                    lMemberid = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("BBSID")) Then
                    lBbsid = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("LOGINID")) Then
                    lLoginid = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("PASSWORD")) Then
                    lPassword = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("ALLOWDOWNLOAD")) Then
                    lAllowdownload = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("TIMESTAMP")) Then
                    lTimestamp = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("RECONNECT")) Then
                    lReconnect = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("INTERVALFORSENDDATA")) Then
                    lIntervalforsenddata = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("MEMBERTYPE")) Then
                    lMembertype = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("1")) Then
                    ' The numeric keys "1" to "5" and "0" hold the prefixes of the segments' CSV
                    ' files.
                    lEq = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("2")) Then
                    lEqd = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("3")) Then
                    lBfx = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("4")) Then
                    lSlb = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("5")) Then
                    ldb = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("0")) Then
                    ' Key "0" fills lOthers, after the keys "1" to "5" above.
                    lOthers = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("FILETYPE")) Then
                    lFileType = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("EncryptPassword")) Then
                    lencryptpass = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("Proxy")) Then
                    lProxy = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("Domain")) Then
                    lDomain = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("ProxyUserName")) Then
                    lProxyuname = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("ProxyPassword")) Then
                    lProxypass = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("RemoteWEBAddress")) Then
                    lRemotewebadd = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("ProxyServerAndPort")) Then
                    lProxyserverandport = Trim(lElements(1))
                ElseIf lSwitch = UCase(Trim("FilePath")) Then
                    lFilepath = Trim(lElements(1))
                End If


                ' Read before looping back; at end of file ReadLine returns Nothing, which ends
                ' the loop.
                lLine = lStreamReader.ReadLine()
            Loop

            ' Reached only when the loop ends normally; if the file is missing, the exception is
            ' caught and every field keeps its previous value.
            lStreamReader.Dispose()
            lStreamReader.Close()

        Catch ex As Exception

        End Try
    End Sub

End Class
