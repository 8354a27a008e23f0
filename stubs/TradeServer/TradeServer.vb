' Stand-in for the remote trade server, which cannot be had here. It listens on 127.0.0.1 at the port
' given and serves one connection after another: it checks OTD's 1900 login line against the login id
' and password it was started with, answers 7000 (or 7001 and closes), sends each line of the feed file
' after a good login, and prints each line that OTD sends until OTD disconnects.
' Usage: dotnet run --project stubs/TradeServer -- <port> <login id> <password> <feed file>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Module TradeServer
    Sub Main(ByVal pArgs As String())
        Dim lListener As New TcpListener(IPAddress.Loopback, CInt(pArgs(0)))
        lListener.Start()
        Console.WriteLine("Listening on 127.0.0.1:" & pArgs(0))
        Do
            Using lClient = lListener.AcceptTcpClient()
                Try
                    Serve(New StreamReader(lClient.GetStream()), New StreamWriter(lClient.GetStream()) With {.AutoFlush = True}, pArgs)
                Catch ex As IOException
                    Console.WriteLine("Connection dropped: " & ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Sub Serve(ByVal pReader As StreamReader, ByVal pWriter As StreamWriter, ByVal pArgs As String())
        Dim lLine As String = pReader.ReadLine()
        If lLine Is Nothing Then Exit Sub
        Console.WriteLine("< " & lLine)
        ' After the 10-wide request code, the member id is 10 wide, or 20 when it is longer than 8.
        Dim lAt As Integer = If(Mid(lLine, 11, 10).Trim().Length > 8, 30, 20)
        Dim lLoginID As String = Mid(lLine, lAt + 1, 15).Trim()
        Dim lPassword As String = Mid(lLine, lAt + 26, 8).Trim()
        If Not lLine.StartsWith("1900") OrElse lLoginID <> pArgs(1) OrElse lPassword <> pArgs(2) Then
            pWriter.WriteLine("7001INVALID LOGIN ID OR PASSWORD")
            Console.WriteLine("> login refused")
            Exit Sub
        End If
        pWriter.WriteLine("7000LOGIN SUCCESSFUL")
        For Each lFeed As String In File.ReadLines(pArgs(3))
            pWriter.WriteLine(lFeed)
        Next
        Console.WriteLine("> login accepted, feed sent")
        lLine = pReader.ReadLine()
        Do While lLine IsNot Nothing
            Console.WriteLine("< " & lLine)
            lLine = pReader.ReadLine()
        Loop
        Console.WriteLine("Disconnected")
    End Sub
End Module
