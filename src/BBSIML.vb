Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Text
Imports System.Collections
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Net.IPAddress
Public Class BBSIML
#Region "--------------------------Delegate Updation---------------------------------------------"
    Delegate Sub ERRORLOG(ByVal lErrorMess As String)
    Delegate Sub MESSLOG(ByVal lMess As String, ByVal lFileType As Integer)
    Delegate Sub STATUSUPDATE(ByVal lStatusMess As String, ByVal lColorCode As String)
    Delegate Sub BROADCASTMESSUPDATE(ByVal lstatusMessage As String)
#End Region
#Region "-------------------------Reading Setting File (External)--------------------------------"
    Public Const FILE_PARAMETERS As String = "Settings.ini"
    ''' <summary>
    ''' Public fields hold the padded login values that ValidateIMLSettings records through the
    ''' setters below; the 6001 records built on exit and close read them back through the getters,
    ''' so before a login they are Nothing.
    ''' </summary>
    Public lMemberID As String
    Public lLoginID As String
    Public lBBSID As String
    Public lPASSWORD As String
    Public lTIMESTAMP As String
    Public lALLOWDOWNLOAD As String
    Function getMemberID() As String
        Return lMemberID
    End Function

    Sub setMemberID(ByVal pMemberID As String)
        lMemberID = pMemberID
    End Sub
    Function getLoginID() As String
        Return lLoginID
    End Function

    Sub setLoginID(ByVal pLoginID As String)
        lLoginID = pLoginID
    End Sub
    Function getBBSID() As String
        Return lBBSID
    End Function

    Sub setBBSID(ByVal pBBSID As String)
        lBBSID = pBBSID
    End Sub

    Function getPASSWORD() As String
        Return lPASSWORD
    End Function

    Sub setPASSWORD(ByVal pPASSWORD As String)
        lPASSWORD = pPASSWORD
    End Sub
    Function getTIMESTAMP() As String
        Return lTIMESTAMP
    End Function

    Sub setTIMESTAMP(ByVal pTIMESTAMP As String)
        lTIMESTAMP = pTIMESTAMP
    End Sub
    Function getALLOWDOWNLOAD() As String
        Return lALLOWDOWNLOAD
    End Function

    Sub setALLOWDOWNLOAD(ByVal pALLOWDOWNLOAD As String)
        lALLOWDOWNLOAD = pALLOWDOWNLOAD
    End Sub

    ''' <summary>
    ''' Writes lMemberType, which is declared further down with Dim rather than with the other login
    ''' fields.
    ''' </summary>
    Sub setMemberType(ByVal pMemberType As String)
        lMemberType = pMemberType
    End Sub

    Function getMemberType() As String
        Return lMemberType
    End Function


#End Region
#Region "Variable & Object Declaration"

    Dim lMemberType As String

    Dim lRemoteThreadProcess As Thread
    Dim lConnected As Boolean = True

    'Kept to Stop
    Dim lStopLocal As Boolean = False
    ''' <summary>
    ''' True only while a logged-in connection is live: it keeps ProcessReceiveMessageFromRemote
    ''' looping and lets ProcessSendMessageForRemote send. RemoteConnect sets it and StopAllActivity
    ''' clears it.
    ''' </summary>
    Dim lStopRemote As Boolean = False

    ''' <summary>
    ''' The reader and writer both wrap lNetworkStreamRemote and are replaced on every connect. The
    ''' login exchange, the receive loop, the health check and PushData all share them.
    ''' </summary>
    Dim lRemoteWriteStream As StreamWriter
    Dim lRemoteReadStream As StreamReader

    ''' <summary>
    ''' StopAllActivity replaces this with a new, unconnected TcpClient instead of leaving the
    ''' closed one, so later Connected checks find a client that reports False.
    ''' </summary>
    Dim lTCPClientRemote As TcpClient
    Dim lNetworkStreamRemote As NetworkStream

    ''' <summary>
    ''' Nothing in this class assigns it, so PushData pads it to five spaces before the "1.3  "
    ''' suffix.
    ''' </summary>
    Private lNetWorkID As String = ""

    'Display Or Template String
    Dim lClientMessage As New StringBuilder

    ''' <summary>
    ''' The login request code; ValidateIMLSettings pads it to the first 10 characters of the login
    ''' record.
    ''' </summary>
    Dim lRequestCode As String = "1900"

    ''' <summary>
    ''' The daily names are built in Load from day, month and year with no zero padding, so 5 March
    ''' 2024 gives "LogFile532024".
    ''' </summary>
    Dim lLogFile As String
    Dim lErrorFile As String
    Dim lRemoteSendFile As String
    Dim lFilePath As String
    Dim CurrentDirPath As String
    Dim lRemoteReceiveFile As String


    Dim lTradeMessageFile As String
    Dim lInxTradeMessageFile As String
    ''' <summary>
    ''' UPDATE_MESSLOG writes message kind 1 to this name.
    ''' </summary>
    Dim lCTCLReceiveFile As String

    ''' <summary>
    ''' Holds the values read from the settings file (member id, proxy data, file prefixes, paths)
    ''' and does the file writes. ReadSettingsParameters must run before any of its fields are read.
    ''' </summary>
    Dim lFile As New File

    Dim lServerIp As String
    Dim lServerPort As String

    ''' <summary>
    ''' FileWrite uses these two values to choose between the error log and the message log.
    ''' </summary>
    Dim lERROR As Integer = 1
    Dim lLOG As Integer = 2

    ''' <summary>
    ''' One flag per trade segment, plus one for other segments. Each starts at 0 and becomes 1
    ''' after the first row of that segment in this run has moved any existing CSV aside. Nothing
    ''' resets them, so each file is backed up at most once per process run.
    ''' </summary>
    Dim lSegment1BackedUp As Integer = 0
    Dim lSegment2BackedUp As Integer = 0
    Dim lSegment4BackedUp As Integer = 0
    Dim lOthersBackedUp As Integer = 0
    Dim lSegment5BackedUp As Integer = 0
    Dim lSegment3BackedUp As Integer = 0

#End Region
#Region "Variable For Thread"
    ''' <summary>
    ''' Queue between threads: the receive loop appends raw lines and getData takes them from index
    ''' 0. Each Add, read and RemoveAt is done under SyncLock on the list itself, and
    ''' StopAllActivity clears it.
    ''' </summary>
    Public gMessageList As New System.Collections.ArrayList
    ''' <summary>
    ''' lLoop keeps getData running. lStatus is set True at the start of each receive iteration, and
    ''' the receive loop ends once something sets it False.
    ''' </summary>
    Dim lLoop As Boolean = True
    Dim lStatus As Boolean = True

#End Region

#Region "Remote Part Connection"
    ''' <summary>
    ''' Prepares the daily file names and the trade CSV name, logs the start, then queues
    ''' RemoteConnect on the thread pool so the form can appear while the connection and its
    ''' blocking receive loop run in the background.
    ''' </summary>
    Private Sub BBSIML_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MesaageLogToolStripMenuItem.Checked = True
        lbl_RemoteStatus.Visible = False
        NotifyIcon1.Visible = False
        Me.Location = New Point(0, 0)
        lLogFile = "LogFile" & (Date.Today.Day).ToString & Date.Today.Month.ToString & (Date.Today.Year).ToString
        lErrorFile = "ErrorFile" & (Date.Today.Day).ToString & Date.Today.Month.ToString & Date.Today.Year.ToString
        lRemoteSendFile = "ToRemoteSendFile" & (Date.Today.Day).ToString & Date.Today.Month.ToString & Date.Today.Year.ToString
        lRemoteReceiveFile = "ToRemoteReceiveFile" & (Date.Today.Day).ToString & Date.Today.Month.ToString & Date.Today.Year.ToString
        lConnectionLog = "OTDConnectionLog_" & (Date.Today.Day).ToString & Date.Today.Month.ToString & Date.Today.Year.ToString
        lFile.ReadSettingsParameters()
        ' If the member type is neither "TM" nor "CM", lTradeMessageFile stays Nothing and the
        ' segment file names built later end in just the prefix and "_".
        If lFile.lMembertype = "TM" Then
            ' For member id "ABC" on 5 March 2024 this gives "ITRTM_ABC_20240305.csv".
            lTradeMessageFile = "ITRTM_" & lFile.lMemberid & "_" & Me.fnDate(Date.Today) & ".csv"
        ElseIf lFile.lMembertype = "CM" Then
            lTradeMessageFile = "ITRCM_" & lFile.lMemberid & "_" & Me.fnDate(Date.Today) & ".csv"

        End If

        lFile.WriteInFile(lLogFile, "EXE STARTED AT " & Date.Now.ToString & vbCrLf)
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf RemoteConnect)
    End Sub
    ''' <summary>
    ''' Builds a yyyyMMdd string by hand: days and months below 10 get a leading "0", so 5 March
    ''' 2024 becomes "2024" &amp; "03" &amp; "05" = "20240305".
    ''' </summary>
    Private Function fnDate(ByVal dt As DateTime) As String
        Dim lDay As String
        Dim lMonth As String
        If dt.Day < 10 Then
            lDay = "0" & dt.Day
        Else
            lDay = dt.Day
        End If
        If dt.Month < 10 Then
            lMonth = "0" & dt.Month
        Else
            lMonth = dt.Month
        End If
        Return dt.Year & lMonth & lDay
    End Function
    ''' <summary>
    ''' Opens a tunnel by sending an HTTP CONNECT through the configured proxy. It then uses
    ''' reflection on non-public members (Connection, NetworkStream, Socket) of the response stream
    ''' to pull out the raw socket and hands that socket to a new TcpClient. Only WebException is
    ''' caught, so any other exception, including a NullReferenceException when one of those members
    ''' is absent, goes up to the caller.
    ''' </summary>
    Function ConnectViaHTTPProxy() As TcpClient
        Dim s As Net.Sockets.Socket = Nothing
        Try
            'We use the HttpWebRequest object for issuing a HTTP CONNECT-Statement to the proxy:
            Dim httpRequest As HttpWebRequest = WebRequest.Create(ProxySettings.decrypts(lFile.lRemotewebadd, Len(lFile.lRemotewebadd)))
            Dim proxyServerAndPort As String
            ' The proxy "server:port" comes from the settings file and is passed through
            ' ProxySettings.decrypts. The last character of the result is dropped before it is
            ' used as the proxy address.
            proxyServerAndPort = lFile.ReadParameters("proxyserverAndPort")
            proxyServerAndPort = ProxySettings.decrypts(proxyServerAndPort, Len(proxyServerAndPort))
            proxyServerAndPort = proxyServerAndPort.Substring(0, proxyServerAndPort.Length - 1)
            Dim proxy = New WebProxy(proxyServerAndPort)
            httpRequest.Proxy = proxy
            ' 360000 ms is six minutes for the CONNECT handshake itself. The socket timeouts are
            ' cleared afterwards.
            httpRequest.Timeout = 360000
            httpRequest.ReadWriteTimeout = 360000
            httpRequest.Method = "CONNECT"
            Dim creds = New NetworkCredential(ProxySettings.decrypts(lFile.lProxyuname, Len(lFile.lProxyuname)), ProxySettings.decrypts(lFile.lProxypass, Len(lFile.lProxypass)), ProxySettings.decrypts(lFile.lDomain, Len(lFile.lDomain)))
            proxy.Credentials = creds
            'and get the network stream
            Dim responseStream = httpRequest.GetResponse().GetResponseStream()

            'we are making use of reflection to read the Socket and NetworkStream privately used by the reource stream
            Debug.Assert(responseStream IsNot Nothing)
            'and then we are reading out the (almost) hidden Connection Property which holds the Connection Object
            Dim connection = responseStream.GetType().GetProperty("Connection", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(responseStream, Nothing)
            'Out of the Connection Object we now need the networkStream instance
            Dim connectionStream = connection.GetType().GetProperty("NetworkStream", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(connection, Nothing)

            'and out of the networkStream instance the Socket for a svelte TcpClient instance
            s = DirectCast(connectionStream.GetType().GetProperty("Socket", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(connectionStream, Nothing), System.Net.Sockets.Socket)
            ' Zero means no timeout, so ReadLine in the receive loop blocks until data arrives or
            ' the connection drops.
            s.ReceiveTimeout = 0
            s.SendTimeout = 0

            Dim client As New TcpClient
            client.Client = s
            Return client
        Catch ex As Net.WebException
            ' "Red" is not "1", so lblStatusMessUpdate shows this text in red.
            UpdateStatusMess(ex.Message, "Red", "U")
            ' A ProtocolError means the proxy answered with an HTTP error status; its response
            ' body is copied into the error log.
            If ex.Status = WebExceptionStatus.ProtocolError Then
                Using sr As New StreamReader(ex.Response.GetResponseStream)
                    lFile.WriteInFile(lErrorFile, sr.ReadToEnd)
                End Using
            End If
            ' If GetResponse failed, s is still Nothing and the returned client is unconnected, so
            ' RemoteConnect reports "Unable to Connect Remote Machine" instead of throwing.
            Dim client As New TcpClient
            If s IsNot Nothing Then client.Client = s
            Return client
        End Try
    End Function

    ''' <summary>
    ''' Connects, logs in and then runs the receive loop on the calling thread, so a call returns
    ''' only after the connection ends. Order: re-read the settings, start the health-check timer,
    ''' connect directly or through the proxy, open the streams, log in, start the getData consumer,
    ''' and then block in ProcessReceiveMessageFromRemote.
    ''' </summary>
    Private Sub RemoteConnect()

        Try

            lFile.ReadSettingsParameters()
            TMR_SENDMSGTOSERVER.Enabled = True
            TMR_SENDMSGTOSERVER.Start()
            '<PROXY CONNECTION>
            If lFile.lProxy = "Y" Then
                ' With proxy mode on but no remote web address, it stops with stage "49" and asks
                ' for the proxy to be entered.
                If lFile.lRemotewebadd <> vbNullString Then

                    lTCPClientRemote = ConnectViaHTTPProxy()
                    lTCPClientRemote.ReceiveTimeout = 0
                    lTCPClientRemote.SendTimeout = 0
                Else
                    StopAllActivity("49", String.Empty)
                    UpdateStatusMess("PLEASE ENTER PROXY AND RESTART OTD", "2", "U")
                    Return
                End If
            Else
                lServerIp = lFile.lRemoteserverip
                lServerPort = lFile.lRemoteserverport
                lTCPClientRemote = New System.Net.Sockets.TcpClient

                ' lServerPort is a String and is converted to the port number implicitly. A
                ' refused or unreachable host raises the SocketException handled below.
                lTCPClientRemote.Connect(lServerIp, lServerPort)
            End If
            If lTCPClientRemote.Connected Then
                TMR_SENDMSGTOSERVER.Enabled = True
                TMR_SENDMSGTOSERVER.Start()
                ' The shared retry counter goes back to 0 after each successful connect, so a
                ' later drop gets the full 15 attempts again.
                count = 0
                lStopRemote = True
                lLoop = True
                lNetworkStreamRemote = lTCPClientRemote.GetStream()
                lRemoteReadStream = New StreamReader(lNetworkStreamRemote)
                lRemoteWriteStream = New StreamWriter(lNetworkStreamRemote)
                ' The login must finish before getData and the receive loop start, because
                ' ValidateIMLSettings reads its reply straight from lRemoteReadStream; a running
                ' receive loop would take that reply first.
                If Not ValidateIMLSettings() Then
                    lTCPClientRemote.Close()
                    Exit Sub
                End If
                Dim t As New Thread(AddressOf getData)
                t.Start()

                ' This thread stays here, reading lines, until the connection stops.
                ProcessReceiveMessageFromRemote()
            Else
                UpdateStatusMess("Unable to Connect Remote Machine", "2", "U")
                FileWrite(lERROR, "Unable to Connect Remote Machine", 0)
            End If
        Catch ex As SocketException
            ' Retries by calling RemoteConnect recursively. count is shared by all nested calls,
            ' so failures anywhere add to one total. Starting from 0, the loop tries up to 15
            ' times; at 16 it stops everything and halts the timer. A nested call that connects
            ' resets count to 0, and when its receive loop ends, this loop goes on with whatever
            ' count then holds.
            StopAllActivity("49", ex.ToString)
            Do While count <= 15
                count += 1
                If count <= 15 Then
                    RemoteConnect()

                Else
                    StopAllActivity("49", ex.ToString)
                    TMR_SENDMSGTOSERVER.Stop()
                    Exit Sub
                End If
            Loop


        End Try

    End Sub
    ''' <summary>
    ''' Reads one line at a time and queues every non-empty line for getData. A Nothing or empty
    ''' line is treated as the server going silent: the connection is stopped with stage "46" and
    ''' the same bounded reconnect loop used in RemoteConnect takes over.
    ''' </summary>
    Private Sub ProcessReceiveMessageFromRemote()
        Dim pMessage As String = ""
        While lStopRemote
            Try
                lStatus = True
                pMessage = lRemoteReadStream.ReadLine

                ' In VB a String compared with = or <> treats Nothing and "" as equal, so both the
                ' end of the stream and an empty line take the Else branch.
                If pMessage <> vbNullString Then

                    SyncLock gMessageList

                        gMessageList.Add(pMessage)

                    End SyncLock

                Else

                    StopAllActivity("46", "Receiving Nothing from Server")
                    Do While count <= 15
                        count += 1
                        If count <= 15 Then
                            RemoteConnect()

                        Else
                            StopAllActivity("49", "Receiving Nothing from Server")
                            TMR_SENDMSGTOSERVER.Stop()
                            Exit Sub
                        End If
                    Loop
                    ' Any reconnect above ran its own receive loop inside RemoteConnect, so this
                    ' older loop ends here instead of reading on a stream that was replaced.
                    Exit Sub

                End If

            Catch ex As Exception
                ' After StopAllActivity (a CLS broadcast) closed the connection, the loop ends as its condition says
                If Not lStopRemote Then Exit While
                Try
                    ' A read failure on a live connection logs stage "44" and reconnects. Exit Do
                    ' (rather than Exit Sub) drops to the lStatus check below, which
                    ' StopAllActivity has set False, so this loop still ends.
                    StopAllActivity("44", ex.ToString)
                    Do While count <= 15
                        count += 1
                        If count <= 15 Then
                            RemoteConnect()

                        Else
                            StopAllActivity("49", ex.ToString)
                            TMR_SENDMSGTOSERVER.Stop()
                            Exit Do
                        End If
                    Loop

                Catch ex1 As Exception
                    ' If stopping or reconnecting throws, every flag is cleared so both the
                    ' receive loop and getData end, and the original read error is logged with
                    ' stage "45".
                    UpdateStatusMess("Disconnected from Remote Machine" & vbCrLf & "Check the Connectivity And Restart OTD Exe", "2", "U")
                    lStatus = False
                    lLoop = False
                    lStopRemote = False

                    FileWrite(lERROR, "45:-" & ex.ToString(), 0)

                End Try

            End Try
            If Not lStatus Then
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Shared teardown for all failure paths. It drops queued messages, logs the stage code joined
    ''' to the text (for example "46Receiving Nothing from Server"), closes the socket, swaps in a
    ''' fresh TcpClient and updates the status label. The Finally block clears lStatus, lLoop and
    ''' lStopRemote even if a step throws, so the receive loop and getData both wind down.
    ''' </summary>
    Private Sub StopAllActivity(ByVal pErrorStage As String, ByVal pExMessage As String, Optional ByVal pmsgShow As String = "1")
        Try
            SyncLock gMessageList
                gMessageList.Clear()
            End SyncLock
            FileWrite(lERROR, pErrorStage & pExMessage, 0)
            If lTCPClientRemote IsNot Nothing AndAlso lTCPClientRemote.Connected Then
                lTCPClientRemote.Close()
            End If
            lTCPClientRemote = New Net.Sockets.TcpClient

            ' pmsgShow is a String compared with the number 1, so the default "1" shows the
            ' generic disconnect text. getData passes 2 for a CLS broadcast, so the broadcast text
            ' itself is shown.
            If pmsgShow = 1 Then
                UpdateStatusMess("Disconnected from Remote Machine" & vbCrLf & "Check the Connectivity And Restart OTD Exe", "2", "U")
            Else
                UpdateStatusMess(pExMessage, "2", "U")
            End If

        Catch ex As Exception

        Finally
            lStatus = False
            lLoop = False
            lStopRemote = False
        End Try
    End Sub
    ''' <summary>
    ''' Consumer thread. In each pass it handles only as many messages as were queued at its start,
    ''' always reading index 0 and removing it after handling, then sleeps 10 ms. The message type
    ''' comes from the leading characters: "1" and "2" carry trade rows, "700" an alert, "9999" a
    ''' broadcast. Their first characters all differ, so at most one branch runs per message.
    ''' </summary>
    Private Sub getData()
        Dim lMessage As String = ""
        While lLoop
            Try
                ' Count is read without the lock. This is enough because only this thread removes
                ' items, but if StopAllActivity clears the list mid-pass, reading index 0 throws
                ' and the Catch below stops everything again, which also ends this loop.
                Dim lCountMessage As Integer = gMessageList.Count
                Dim lCount As Integer = 0

                While lCount < lCountMessage
                    SyncLock gMessageList
                        lMessage = gMessageList(0).ToString
                    End SyncLock


                    If lMessage.StartsWith("1") Then
                        ' Element 1 holds the text between the first and second TradeSeparator. A
                        ' message without a separator throws IndexOutOfRange and ends in the stage
                        ' "21" stop below.
                        Dim lMsg As String() = lMessage.Split(TradeSeparator)
                        'the trade rows after the code
                        Dim lTradeRows As String = lMsg(1)
                        FileWrite(lLOG, lTradeRows, 4)

                    End If

                    If lMessage.StartsWith("2") Then
                        Dim lMsg As String() = lMessage.Split(TradeSeparator)
                        'the trade rows after the code
                        Dim lTradeRows As String = lMsg(1).Trim
                        FileWrite(lLOG, lTradeRows, 4)
                        ' Code "2" rows are trimmed before writing, unlike code "1" rows, and are
                        ' followed by lFile.fileupdate.
                        lFile.fileupdate()

                    End If

                    If lMessage.StartsWith("700") Then '700 Status Message For MDMS Functions & INDEX & CTCL FUNCTIONS
                        ' Expects a fixed layout: a 4-character code, then a 250-character text
                        ' field. A message shorter than 254 characters makes Substring throw and
                        ' leads to the stage "21" stop.
                        Dim lAlert As String = Trim(lMessage.Substring(4, 250))
                        UpdateStatusMess(lAlert, "1", "U")
                        FileWrite(lLOG, lMessage, 3)
                    End If

                    If lMessage.StartsWith("9999") Then
                        Dim livalue As String
                        ' A broadcast ending in "CLS" has its last 8 characters dropped, any other
                        ' broadcast its last 5, and Substring(4) then strips the code. For
                        ' example, "9999HELLO" & "12345CLS" (17 characters) keeps "9999HELLO" and
                        ' shows "HELLO".
                        If lMessage.Substring(lMessage.Length - 3, 3) = "CLS" Then
                            livalue = lMessage.Substring(0, lMessage.Length - 8)
                        Else
                            livalue = lMessage.Substring(0, lMessage.Length - 5)
                        End If
                        ' This runs on the worker thread, so the label change is passed to the UI
                        ' thread with Invoke.
                        Me.Invoke(New BROADCASTMESSUPDATE(AddressOf lblBroadCastMessUpdate), livalue.Substring(4))
                        If lMessage.Substring(lMessage.Length - 3, 3) = "CLS" Then
                            ' A CLS broadcast closes the connection; the receive loop's Catch then
                            ' sees lStopRemote False and exits without reconnecting.
                            StopAllActivity("999", livalue, 2)
                        End If
                    End If

                    lCount += 1
                    SyncLock gMessageList
                        gMessageList.RemoveAt(0)
                    End SyncLock

                End While

                Thread.Sleep(10)
            Catch ex As Exception
                ' Any failure while handling a message stops everything with stage "21" (or "42"
                ' if that stop itself throws). The stop clears lLoop, so this thread exits after
                ' the current pass.
                Try
                    StopAllActivity("21", ex.ToString)
                Catch ex1 As Exception
                    StopAllActivity("42", ex.ToString)
                End Try

            End Try
        End While

    End Sub
    Sub lblBroadCastMessUpdate(ByVal lStatusMess As String)
        lbl_BroadCastMsg.Text = "BROADCAST STATUS : " & lStatusMess
    End Sub

#End Region
#Region "File Writing Related Stuff"

    ''' <summary>
    ''' Routes a message to the error log or the message log. Error text is written only while the
    ''' message-log menu item is checked (Load checks it); log text is always passed on with its
    ''' kind. The delegates are invoked directly, so the write happens on the caller's thread.
    ''' </summary>
    Private Sub FileWrite(ByVal pFileType As Integer, ByVal pMessage As String, ByVal pFileKind As Integer)
        Select Case pFileType
            Case lERROR
                If MesaageLogToolStripMenuItem.Checked Then
                    Dim lUpdateErrorLog As New ERRORLOG(AddressOf UPDATE_ERRORLOG)
                    lUpdateErrorLog.Invoke(pMessage)
                End If
            Case lLOG

                Dim lUpdateMessSLog As New MESSLOG(AddressOf UPDATE_MESSLOG)
                lUpdateMessSLog.Invoke(pMessage, pFileKind)


        End Select
    End Sub
    ''' <summary>
    ''' Sends the fixed-width login record, stores the padded values through the setters, then reads
    ''' exactly one reply line. It returns True only if the reply starts with "7000". The two
    ''' branches differ only in the member-id width: ids longer than 8 characters get 20 columns,
    ''' others 10, which makes the record 80 or 70 characters (10+20 or 10, then 15, 10, 8, 8, 1, a
    ''' space, 2 and "1.3  "). PadRight never truncates, so an overlong field shifts every field
    ''' after it.
    ''' </summary>
    Private Function ValidateIMLSettings() As Boolean


        Try
            If lFile.lMemberid.Length > 8 Then
                lClientMessage.Append(lRequestCode.PadRight(10, " "))
                lClientMessage.Append(lFile.lMemberid.Trim.PadRight(20, " "))
                lClientMessage.Append(lFile.lLoginid.Trim.PadRight(15, " "))
                lClientMessage.Append(lFile.lBbsid.Trim.PadRight(10, " "))
                If lFile.lencryptpass = "Y" Then
                    ' When the settings mark the password as encrypted ("Y"), it is decoded with
                    ' decrypts first.
                    lClientMessage.Append(decrypts(lFile.lPassword, lFile.lPassword.Length).Trim.PadRight(8, " "))
                Else
                    lClientMessage.Append(lFile.lPassword.Trim.PadRight(8, " "))
                End If
                ' Timestamp, download flag and member type are uppercased in the record sent, but
                ' the setters below store them in their original case.
                lClientMessage.Append(lFile.lTimestamp.Trim.ToUpper.PadRight(8, " "))
                lClientMessage.Append(lFile.lAllowdownload.Trim.ToUpper.PadRight(1, " "))
                lClientMessage.Append(" ")
                lClientMessage.Append(lFile.lMembertype.Trim.ToUpper.PadRight(2, " "))
                lClientMessage.Append("1.3  ")
                lRemoteWriteStream.WriteLine(lClientMessage.ToString)
                lRemoteWriteStream.Flush()
                lClientMessage.Remove(0, lClientMessage.Length)

                setMemberID(lFile.lMemberid.Trim.PadRight(20, " "))
                setLoginID(lFile.lLoginid.Trim.PadRight(15, " "))
                setBBSID(lFile.lBbsid.Trim.PadRight(10, " "))
                If lFile.lencryptpass = "Y" Then
                    setPASSWORD(decrypts(lFile.lPassword, lFile.lPassword.Length).Trim.PadRight(8, " "))
                Else
                    setPASSWORD(lFile.lPassword.Trim.PadRight(8, " "))
                End If
                setTIMESTAMP(lFile.lTimestamp.Trim.PadRight(8, " "))
                setALLOWDOWNLOAD(lFile.lAllowdownload.Trim.PadRight(1, " "))
                setMemberType(lFile.lMembertype.Trim.PadRight(2, " "))
            Else
                lClientMessage.Append(lRequestCode.PadRight(10, " "))
                lClientMessage.Append(lFile.lMemberid.Trim.PadRight(10, " "))
                lClientMessage.Append(lFile.lLoginid.Trim.PadRight(15, " "))
                lClientMessage.Append(lFile.lBbsid.Trim.PadRight(10, " "))
                If lFile.lencryptpass = "Y" Then
                    lClientMessage.Append(decrypts(lFile.lPassword, lFile.lPassword.Length).Trim.PadRight(8, " "))
                Else
                    lClientMessage.Append(lFile.lPassword.Trim.PadRight(8, " "))
                End If
                lClientMessage.Append(lFile.lTimestamp.Trim.ToUpper.PadRight(8, " "))
                lClientMessage.Append(lFile.lAllowdownload.Trim.ToUpper.PadRight(1, " "))
                lClientMessage.Append(" ")
                lClientMessage.Append(lFile.lMembertype.Trim.ToUpper.PadRight(2, " "))
                lClientMessage.Append("1.3  ")
                lRemoteWriteStream.WriteLine(lClientMessage.ToString)
                lRemoteWriteStream.Flush()
                lClientMessage.Remove(0, lClientMessage.Length)

                setMemberID(lFile.lMemberid.Trim.PadRight(10, " "))
                setLoginID(lFile.lLoginid.Trim.PadRight(15, " "))
                setBBSID(lFile.lBbsid.Trim.PadRight(10, " "))
                If lFile.lencryptpass = "Y" Then
                    setPASSWORD(decrypts(lFile.lPassword, lFile.lPassword.Length).Trim.PadRight(8, " "))
                Else
                    setPASSWORD(lFile.lPassword.Trim.PadRight(8, " "))
                End If
                setTIMESTAMP(lFile.lTimestamp.Trim.PadRight(8, " "))
                setALLOWDOWNLOAD(lFile.lAllowdownload.Trim.PadRight(1, " "))
                setMemberType(lFile.lMembertype.Trim.PadRight(2, " "))
            End If

            FileWrite(lLOG, lClientMessage.ToString, 2)
            ' The reply is a 4-character code followed by text. A reply that is Nothing or shorter
            ' than 4 characters makes Substring throw, which the Catch turns into False.
            Dim lMessage As String = lRemoteReadStream.ReadLine
            FileWrite(lLOG, lMessage, 3)
            If lMessage.Substring(0, 4) = "7000" Then
                UpdateStatusMess(lMessage.Substring(4, lMessage.Length - 4), "1", "U")
            Else
                UpdateStatusMess(lMessage.Substring(4, lMessage.Length - 4), "2", "U")
                Return False
            End If
        Catch ex As Exception
            FileWrite(lERROR, ex.Message, 0)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sends only while a logged-in connection is live; otherwise the call does nothing. The Object
    ''' argument is converted to String when passed to PushData.
    ''' </summary>
    Private Sub ProcessSendMessageForRemote(ByVal pClientData As Object)
        If lStopRemote Then
            PushData(pClientData)
        End If

    End Sub

    ''' <summary>
    ''' Sends a single record: only the text before the first CRLF, followed by the network id
    ''' padded to 5 characters and "1.3  ". Closing the writer also closes lNetworkStreamRemote, so
    ''' the connection can carry nothing more afterwards. FormClosing and the exit menu call this
    ''' just before killing the process.
    ''' </summary>
    Private Sub PushData(ByVal pClientData As String)
        Dim lDisplayMess As String = ""
        If InStr(pClientData, vbCrLf) > 0 Then
            ' InStr is 1-based, so subtracting 1 gives the number of characters before the CRLF.
            ' For "ABC" & vbCrLf & "D", InStr returns 4 and Substring(0, 3) keeps "ABC".
            lDisplayMess = pClientData.Substring(0, InStr(pClientData, vbCrLf) - 1)
        Else
            lDisplayMess = pClientData
        End If
        lDisplayMess = lDisplayMess & lNetWorkID.PadRight(5, " ") & "1.3  "
        lRemoteWriteStream.WriteLine(lDisplayMess)
        lRemoteWriteStream.Flush()
        lRemoteWriteStream.Close()
        FileWrite(lLOG, lDisplayMess, 2)
        lDisplayMess = ""

    End Sub
    ''' <summary>
    ''' Lowers the character code of each of the first MyMax characters by 10, so "K" (75) becomes
    ''' "A" (65). On Error sends any failure, such as MyMax beyond the string length or a code that
    ''' drops below zero, to LogErr, which returns what was built so far. With MyMax 0 the loop
    ''' never runs and the result is Nothing.
    ''' </summary>
    Function decrypts(ByVal mystring, ByVal MyMax) As String
        On Error GoTo LogErr
        Dim lIndex As Object
        Dim Chars As String
        Dim newchar As Integer
        Dim newstring As String

        For lIndex = 1 To MyMax
            Chars = Mid(CStr(mystring), lIndex, 1)
            newchar = Asc(Chars)
            newchar = newchar - 10
            newstring = newstring & Chr(newchar)
        Next
LogErr:

        decrypts = newstring


    End Function

    ''' <summary>
    ''' Appends to the day's error file through lFile.
    ''' </summary>
    Sub UPDATE_ERRORLOG(ByVal lErrorMessage As String)
        lFile.WriteInFile(lErrorFile, lErrorMessage)
    End Sub

    ''' <summary>
    ''' Subroutine to update file messages
    ''' </summary>
    ''' <param name="lMess">Log Messages</param>
    ''' <param name="lFileType">Kind of message</param>
    ''' <remarks>To Update File Messages</remarks>
    Sub UPDATE_MESSLOG(ByVal lMess As String, ByVal lFileType As Integer)
        ' Kind 1 goes to the lCTCLReceiveFile name and kind 4 to the trade CSVs. Kinds 2 and 3,
        ' passed for sent and received protocol lines, match neither branch and write nothing.
        If lFileType = 1 Then
            lFile.WriteInFile(lCTCLReceiveFile, lMess)
        ElseIf lFileType = 4 Then
            Dim llFile As String = ""
            'Function which write the Trade Message File to the CSV Files.
            If lFile.lAllowdownload.ToUpper = "Y" Then
                Dim lLines As String()
                Dim Filetrade As String()
                Dim lRows As String()
                lLines = lMess.Split(vbCr)
                lRows = lLines(0).Split(TradeRowSeparator.Trim)
                For i As Integer = 0 To lRows.Length - 1
                    Filetrade = lRows(i).Split(TradeSegIndSeparator.Trim)
                    ' Every row must contain the segment separator. A row without it, including an
                    ' empty last row left by a trailing row separator, throws IndexOutOfRange up
                    ' to getData.
                    If Filetrade(1) = "1" Then
                        llFile = lFile.lEq & "_" & lTradeMessageFile
                        ' Every "TM" and "CM" anywhere in the name is removed, so
                        ' "P_ITRTM_ABC_20240305.csv" becomes "P_ITR_ABC_20240305.csv".
                        llFile = llFile.Replace("TM", "")
                        llFile = llFile.Replace("CM", "")
                        If lSegment1BackedUp = 0 Then
                            'Retun Exisits True if the file exists.
                            If lFile.lFilepath <> "" And System.IO.File.Exists(lFile.lFilepath & llFile) Then
                                ' The backup name adds the hour, minute and second without
                                ' padding, so 9:05:07 gives "_Backup_957". File.Copy without
                                ' overwrite throws if that backup name already exists.
                                System.IO.File.Copy(lFile.lFilepath & llFile, lFile.lFilepath & llFile & "_Backup_" & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString)
                                System.IO.File.Delete(lFile.lFilepath & llFile)
                            Else
                                If System.IO.File.Exists(llFile) Then
                                    System.IO.File.Copy(llFile, llFile & "_Backup_" & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString)
                                    System.IO.File.Delete(llFile)
                                End If
                            End If

                            ' The flag is set even when no file existed, so a file created later
                            ' in the run is never backed up.
                            lSegment1BackedUp = 1
                        End If
                    ElseIf Filetrade(1) = "2" Then
                        llFile = lFile.lEqd & "_" & lTradeMessageFile
                        If lSegment2BackedUp = 0 Then
                            If lFile.lFilepath <> "" And System.IO.File.Exists(lFile.lFilepath & llFile) Then
                                System.IO.File.Copy(lFile.lFilepath & llFile, lFile.lFilepath & llFile & "_Backup_" & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString)
                                System.IO.File.Delete(lFile.lFilepath & llFile)
                            Else
                                If System.IO.File.Exists(llFile) Then
                                    System.IO.File.Copy(llFile, llFile & "_Backup_" & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString)
                                    System.IO.File.Delete(llFile)
                                End If
                            End If

                            lSegment2BackedUp = 1
                        End If
                    ElseIf Filetrade(1) = "3" Then
                        llFile = lFile.lBfx & "_" & lTradeMessageFile
                        If lSegment3BackedUp = 0 Then
                            If lFile.lFilepath <> "" And System.IO.File.Exists(lFile.lFilepath & llFile) Then
                                System.IO.File.Copy(lFile.lFilepath & llFile, lFile.lFilepath & llFile & "_Backup_" & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString)
                                System.IO.File.Delete(lFile.lFilepath & llFile)
                            Else
                                If System.IO.File.Exists(llFile) Then
                                    System.IO.File.Copy(llFile, llFile & "_Backup_" & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString)
                                    System.IO.File.Delete(llFile)
                                End If
                            End If

                            lSegment3BackedUp = 1
                        End If
                    ElseIf Filetrade(1) = "4" Then
                        llFile = lFile.lSlb & "_" & lTradeMessageFile
                        If lSegment4BackedUp = 0 Then
                            If lFile.lFilepath <> "" And System.IO.File.Exists(lFile.lFilepath & llFile) Then
                                System.IO.File.Copy(lFile.lFilepath & llFile, lFile.lFilepath & llFile & "_Backup_" & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString)
                                System.IO.File.Delete(lFile.lFilepath & llFile)
                            Else
                                If System.IO.File.Exists(llFile) Then
                                    System.IO.File.Copy(llFile, llFile & "_Backup_" & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString)
                                    System.IO.File.Delete(llFile)
                                End If
                            End If

                            lSegment4BackedUp = 1
                        End If
                    ElseIf Filetrade(1) = "5" Then
                        llFile = lFile.ldb & "_" & lTradeMessageFile
                        llFile = llFile.Replace("TM", "")
                        llFile = llFile.Replace("CM", "")
                        If lSegment5BackedUp = 0 Then
                            If lFile.lFilepath <> "" And System.IO.File.Exists(lFile.lFilepath & llFile) Then
                                System.IO.File.Copy(lFile.lFilepath & llFile, lFile.lFilepath & llFile & "_Backup_" & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString)
                                System.IO.File.Delete(lFile.lFilepath & llFile)
                            Else
                                If System.IO.File.Exists(llFile) Then
                                    System.IO.File.Copy(llFile, llFile & "_Backup_" & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString)
                                    System.IO.File.Delete(llFile)
                                End If
                            End If

                            lSegment5BackedUp = 1
                        End If
                    Else
                        ' An unknown segment code writes to the plain ITR file name. If the member
                        ' type is neither "TM" nor "CM", llFile keeps the name from the previous
                        ' row, or "" for the first row.
                        If lFile.lMembertype = "TM" Then
                            llFile = "ITRTM_" & lFile.lMemberid & "_" & Me.fnDate(Date.Today) & ".csv"
                        ElseIf lFile.lMembertype = "CM" Then
                            llFile = "ITRCM_" & lFile.lMemberid & "_" & Me.fnDate(Date.Today) & ".csv"

                        End If
                        If lOthersBackedUp = 0 Then
                            If lFile.lFilepath <> "" And System.IO.File.Exists(lFile.lFilepath & llFile) Then
                                System.IO.File.Copy(lFile.lFilepath & llFile, lFile.lFilepath & llFile & "_Backup_" & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString)
                                System.IO.File.Delete(lFile.lFilepath & llFile)
                            Else
                                If System.IO.File.Exists(llFile) Then
                                    System.IO.File.Copy(llFile, llFile & "_Backup_" & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString)
                                    System.IO.File.Delete(llFile)
                                End If
                            End If

                            lOthersBackedUp = 1
                        End If
                    End If
                    ' Data separators become CRLF, so each record becomes one CSV line. If writing
                    ' to the configured folder fails, the same data is written under the bare name
                    ' in the current directory.
                    Try
                        If lFile.lFilepath <> "" Then
                            lFile.WriteFile(lFile.lFilepath & llFile, Filetrade(0).Replace(TradeDataSeparator, ControlChars.CrLf))
                        Else
                            lFile.WriteFile(llFile, Filetrade(0).Replace(TradeDataSeparator, ControlChars.CrLf))
                        End If
                    Catch ex As Exception
                        lFile.WriteFile(llFile, Filetrade(0).Replace(TradeDataSeparator, ControlChars.CrLf))
                    End Try

                Next
            Else
                ' Same file naming as above, but nothing is backed up or deleted, so rows are
                ' added to whatever files already exist.
                Dim lLines As String()
                Dim Filetrade As String()
                Dim lRows As String()
                lLines = lMess.Split(vbCr)
                lRows = lLines(0).Split(TradeRowSeparator.Trim)
                For i As Integer = 0 To lRows.Length - 1
                    Filetrade = lRows(i).Split(TradeSegIndSeparator.Trim)
                    If Filetrade(1) = "1" Then
                        llFile = lFile.lEq & "_" & lTradeMessageFile
                        llFile = llFile.Replace("TM", "")
                        llFile = llFile.Replace("CM", "")
                    ElseIf Filetrade(1) = "2" Then
                        llFile = lFile.lEqd & "_" & lTradeMessageFile
                    ElseIf Filetrade(1) = "3" Then
                        llFile = lFile.lBfx & "_" & lTradeMessageFile
                    ElseIf Filetrade(1) = "4" Then
                        llFile = lFile.lSlb & "_" & lTradeMessageFile
                    ElseIf Filetrade(1) = "5" Then
                        llFile = lFile.ldb & "_" & lTradeMessageFile
                        llFile = llFile.Replace("TM", "")
                        llFile = llFile.Replace("CM", "")
                    Else
                        If lFile.lMembertype = "TM" Then
                            llFile = "ITRTM_" & lFile.lMemberid & "_" & Me.fnDate(Date.Today) & ".csv"
                        ElseIf lFile.lMembertype = "CM" Then
                            llFile = "ITRCM_" & lFile.lMemberid & "_" & Me.fnDate(Date.Today) & ".csv"

                        End If
                    End If

                    Try
                        If lFile.lFilepath <> "" Then
                            lFile.WriteFile(lFile.lFilepath & llFile, Filetrade(0).Replace(TradeDataSeparator.Trim, ControlChars.CrLf))
                        Else
                            lFile.WriteFile(llFile, Filetrade(0).Replace(TradeDataSeparator.Trim, ControlChars.CrLf))
                        End If
                    Catch ex As Exception
                        lFile.WriteFile(llFile, Filetrade(0).Replace(TradeDataSeparator.Trim, ControlChars.CrLf))
                    End Try

                Next

            End If

            End If
    End Sub
    ''' <summary>
    ''' Shared reconnect counter; RemoteConnect and the receive loop's failure paths all increment
    ''' it, and only a successful connect resets it.
    ''' </summary>
    Dim count As Integer
    Dim lConnectionLog As String
    Dim lIssueLog As String
    ''' <summary>
    ''' The four separators are read from application settings when the form is constructed.
    ''' </summary>
    Public TradeSeparator As String = My.Settings.TradeSeparate
    Public TradeRowSeparator As String = My.Settings.TradeRowSeparate
    Public TradeSegIndSeparator As String = My.Settings.SegIndSeparate
    Public TradeDataSeparator As String = My.Settings.TradeDataSeparate
    Dim counter As Integer


#End Region

#Region "Common Part For All the CTCL and Remote Operations"

    ''' <summary>
    ''' Marshals a status update to the UI thread and waits for it. Only the text and color are
    ''' passed, so lblStatusMessUpdate always uses its default "U" and updates the remote status
    ''' label whatever lblBroadCast holds. Errors, for example Invoke failing, are sent to the error
    ''' log.
    ''' </summary>
    Public Sub UpdateStatusMess(ByVal lStatusMess As String, ByVal lColorCode As String, Optional ByVal lblBroadCast As String = "U")
        Try

            Dim lUpdateSatus As New STATUSUPDATE(AddressOf lblStatusMessUpdate)
            Dim Values(1) As String
            Values(0) = lStatusMess
            Values(1) = lColorCode
            Me.Invoke(lUpdateSatus, Values)
        Catch ex As Exception

            FileWrite(lERROR, ex.ToString, 0)
        End Try
    End Sub
    ''' <summary>
    ''' A color code of "1" shows blue; any other value, whether "2" or "Red", shows red.
    ''' </summary>
    Sub lblStatusMessUpdate(ByVal lStatusMess As String, ByVal lColorCode As String, Optional ByVal lblBroadCast As String = "U")
        If lblBroadCast = "U" Then
            lbl_RemoteStatus.Visible = True
            lbl_RemoteStatus.Text = "REMOTE SERVER STATUS : " & lStatusMess

            If lColorCode = "1" Then
                lbl_RemoteStatus.ForeColor = Color.Blue
            Else
                lbl_RemoteStatus.ForeColor = Color.Red
            End If
        Else
            lbl_BroadCastMsg.Text = "BROADCAST STATUS : " & lStatusMess
        End If
    End Sub

    ''' <summary>
    ''' Same as UpdateStatusMess but for the CTCL label, and without a Try, so an Invoke failure
    ''' reaches the caller.
    ''' </summary>
    Public Sub UpdateCTCLStatusMess(ByVal lStatusMess As String, ByVal lColorCode As String)
        Dim lUpdateCTCLSatus As New STATUSUPDATE(AddressOf lblCTCLStatusMessUpdate)
        Dim Values(1) As String
        Values(0) = lStatusMess
        Values(1) = lColorCode
        Me.Invoke(lUpdateCTCLSatus, Values)
    End Sub
    Sub lblCTCLStatusMessUpdate(ByVal lStatusMess As String, ByVal lColorCode As String)
        lbl_CTCLStatus.Visible = True
        lbl_CTCLStatus.Text = "REMOTE SERVER MESSAGE : " & lStatusMess
        If lColorCode = "1" Then
            lbl_CTCLStatus.ForeColor = Color.Blue
        Else
            lbl_CTCLStatus.ForeColor = Color.Red
        End If

    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Try
            Me.Show()
            Me.WindowState = FormWindowState.Normal
            NotifyIcon1.Visible = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Minimizing hides the form and shows the tray icon; a double-click on the icon restores it.
    ''' </summary>
    Private Sub BBSIML_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                Me.WindowState = FormWindowState.Minimized
                NotifyIcon1.Visible = True
                Me.Hide()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Builds a 6001 record from the stored login values (login 15, member id 10, password 8, BBS
    ''' id 10 columns). The setters have already padded them, so a 20-column member id stays 20
    ''' wide. This handler has no Handles clause.
    ''' </summary>
    Private Sub ErrorLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lMessage As String
        lMessage = "6001" & getLoginID().PadRight(15, " ") & getMemberID().PadRight(10, " ") & getPASSWORD().PadRight(8, " ") & getBBSID().PadRight(10, " ")
        ProcessSendMessageForRemote(lMessage)
    End Sub
#End Region

#Region "CTCL Part"

    ''' <summary>
    ''' Logs the close, sends the 6001 record if a connection is still live, and kills the process
    ''' immediately, so no other shutdown code runs after it. The Catch kills the process too.
    ''' </summary>
    Private Sub BBSIML_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            lFile.WriteInFile(lLogFile, "EXE CLOSED AT " & Date.Now.ToString & vbCrLf)
            Dim lMessage As String
            lMessage = "6001" & getLoginID().PadRight(15, " ") & getMemberID().PadRight(10, " ") & getPASSWORD().PadRight(8, " ") & getBBSID().PadRight(10, " ")
            ProcessSendMessageForRemote(lMessage)
            Process.GetCurrentProcess().Kill()
        Catch ex As Exception
            Process.GetCurrentProcess().Kill()
        End Try

    End Sub
    ''' <summary>
    ''' Sends "Healthcheckup" on each timer tick. Connected reports the state as of the last socket
    ''' operation, so a silently dropped link is detected only when a write fails. Only
    ''' SocketException is caught here.
    ''' </summary>
    Public Sub sendData30Sec()
        Try

            If lTCPClientRemote.Connected Then

                lRemoteWriteStream.WriteLine("Healthcheckup")
                lRemoteWriteStream.Flush()
                lClientMessage.Remove(0, lClientMessage.Length)
            Else
                UpdateStatusMess("Unable to Connect Remote Machine", "2", "U")
                FileWrite(lERROR, "Unable to Connect Remote Machine", 0)
                Exit Sub
            End If
        Catch ex As SocketException
            StopAllActivity("52", ex.ToString)
            FileWrite(lERROR, ex.ToString, 0)

        End Try
    End Sub
    Private Sub TMR_SENDMSGTOSERVER_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TMR_SENDMSGTOSERVER.Tick
        sendData30Sec()
    End Sub

#End Region

#Region "DeleteLOG"

    ''' <summary>
    ''' Opens the day's error file with the program associated with it through the shell; if there
    ''' is no file, it shows today's date without zero padding.
    ''' </summary>
    Private Sub MesaageLogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MesaageLogToolStripMenuItem.Click
        If System.IO.File.Exists(lErrorFile) Then
            System.Diagnostics.Process.Start(lErrorFile)
        Else
            MsgBox("No Error Log in Created On " & Date.Today.Day.ToString & "-" & Date.Today.Month.ToString & "-" & Date.Today.Year.ToString)
        End If
    End Sub

#End Region

#Region "Exit From Application"
    ''' <summary>
    ''' Same shutdown as FormClosing: send the 6001 record if connected, then kill the process.
    ''' </summary>
    Private Sub ExitToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem1.Click

        Try
            Dim lMessage As String
            lMessage = "6001" & getLoginID().PadRight(15, " ") & getMemberID().PadRight(10, " ") & getPASSWORD().PadRight(8, " ") & getBBSID().PadRight(10, " ")
            ProcessSendMessageForRemote(lMessage)
            Process.GetCurrentProcess().Kill()
        Catch ex As Exception
            Process.GetCurrentProcess().Kill()
        End Try

    End Sub
#End Region

#Region "Settings.ini"
    ''' <summary>
    ''' Opens Settings.ini, looked up relative to the current directory, with its associated
    ''' program.
    ''' </summary>
    Private Sub SettingsiniToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsiniToolStripMenuItem.Click
        If System.IO.File.Exists(FILE_PARAMETERS) Then
            System.Diagnostics.Process.Start(FILE_PARAMETERS)
        Else
            MsgBox("There is no Settings.ini Present in Folder")
        End If
    End Sub
#End Region

#Region "Delta Download "
    ''' <summary>
    ''' Logs the request and calls lFile.deltafileupdate, then starts a new copy of the executable
    ''' and exits. Application.Exit raises FormClosing, whose handler sends the 6001 record and
    ''' kills this process.
    ''' </summary>
    Private Sub DeltaDownloadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeltaDownloadToolStripMenuItem.Click
        lFile.WriteInFile(lLogFile, "Delta Download At   -----     " & Date.Now.ToString & vbCrLf)
        lFile.deltafileupdate()
        Process.Start(Application.ExecutablePath)
        Application.Exit()
    End Sub
    ''' <summary>
    ''' Rewrites Settings.ini line by line. Only a line whose key is exactly "ALLOWDOWNLOAD" and
    ''' whose value trims to "N" (in any case) changes, becoming "ALLOWDOWNLOAD=Y". So
    ''' "ALLOWDOWNLOAD= n" is rewritten, while "ALLOWDOWNLOAD =N" is kept as it is.
    ''' </summary>
    Public Sub fileupdate()
        Dim filereader As New StreamReader(FILE_PARAMETERS)
        Dim linedata As String
        Dim data() As String
        Dim dt As New DataTable
        Dim dc As New DataColumn("first")
        dt.Columns.Add(dc)
        dc = New DataColumn("secod")
        dt.Columns.Add(dc)
        While filereader.Peek > -1
            linedata = filereader.ReadLine()
            ' The limit of 2 keeps any further "=" inside the value, so "A=B=C" stores "A" and
            ' "B=C".
            data = Split(linedata, "=", 2)
            ' A line without "=" stores Nothing, which the DataTable holds as DBNull; IsNull then
            ' writes that line back without an "=".
            dt.Rows.Add(New Object() {data(0), If(data.Length > 1, data(1), Nothing)})

        End While
        filereader.Dispose()
        filereader.Close()
        ' Opening the StreamWriter without the append flag replaces the old file, which is why the
        ' whole file was first read into the table and the reader closed.
        Dim filewriter As New StreamWriter(FILE_PARAMETERS)

        For i As Integer = 0 To dt.Rows.Count - 1
            If dt.Rows(i).Item(1).ToString.Trim.ToUpper = "N" AndAlso dt.Rows(i).Item(0).ToString = "ALLOWDOWNLOAD" Then
                filewriter.WriteLine(dt.Rows(i).Item(0).ToString & "=Y")
            Else
                filewriter.WriteLine(dt.Rows(i).Item(0).ToString & If(dt.Rows(i).IsNull(1), "", "=" & dt.Rows(i).Item(1).ToString))

            End If

        Next

        filewriter.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Opens the ProxySettings form, whose decrypts is also used when connecting through the proxy.
    ''' </summary>
    Private Sub ProxyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProxyToolStripMenuItem.Click
        ProxySettings.Show()

    End Sub
End Class
