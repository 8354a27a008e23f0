<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A new scratch folder, made the current folder for the rest of the run, holding the shipped Settings.ini
''' with some keys changed: the program reads and writes its files relative to the current folder.
''' </summary>
Public Class Workspace
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "otd-" & Guid.NewGuid().ToString("N"))

    ''' <param name="pChanges">"KEY=value" lines that replace the shipped line of that key.</param>
    Public Sub New(ParamArray pChanges() As String)
        Dim lLines = IO.File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.ini"))
        For Each lChange In pChanges
            Dim lKey = lChange.Split("="c)(0) & "="
            lLines = lLines.Select(Function(l) If(l.StartsWith(lKey), lChange, l)).ToArray()
        Next
        Directory.CreateDirectory(Folder)
        Environment.CurrentDirectory = Folder
        IO.File.WriteAllLines("Settings.ini", lLines)
    End Sub

    ''' <summary>Starts a program of the build folder under Mono, in this folder.</summary>
    Public Function Start(pProgram As String, Optional pArguments As String = "") As Process
        Return Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, pProgram) & """ " & pArguments) With {.UseShellExecute = False, .WorkingDirectory = Folder})
    End Function

    Public Function Read(pName As String) As String
        Return If(IO.File.Exists(pName), IO.File.ReadAllText(pName), "")
    End Function

    ''' <summary>Runs the form's message loop until the condition holds or ten seconds pass.</summary>
    Public Shared Function Pump(pUntil As Func(Of Boolean)) As Boolean
        Dim lEnd = DateTime.Now.AddSeconds(10)
        Do Until pUntil() OrElse DateTime.Now > lEnd
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return pUntil()
    End Function
End Class

''' <summary>
''' The remote trade server, played by a TcpListener on this machine. A connection it has accepted is kept
''' open until the test run ends, since the program reconnects whenever its server drops it.
''' </summary>
Public Class FakeServer
    Private Shared ReadOnly Parked As New List(Of TcpClient)
    Private ReadOnly lListener As New TcpListener(IPAddress.Loopback, 0)
    Public Reader As StreamReader
    Public Writer As StreamWriter
    Public Login As String

    Public Sub New()
        lListener.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(lListener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ''' <summary>Accepts the program's connection and reads its login line.</summary>
    Public Sub Accept()
        Assert.True(Workspace.Pump(Function() lListener.Pending()), "the program did not connect")
        Dim lClient = lListener.AcceptTcpClient()
        lListener.Stop()
        SyncLock Parked
            Parked.Add(lClient)
        End SyncLock
        lClient.ReceiveTimeout = 10000
        Reader = New StreamReader(lClient.GetStream())
        Writer = New StreamWriter(lClient.GetStream()) With {.AutoFlush = True}
        Login = Reader.ReadLine()
    End Sub
End Class

Public Module Program
    ''' <summary>
    ''' "OTD.Tests.exe domain user password url server port", run in a folder that holds Settings.ini, pastes
    ''' the values into the proxy dialog's fields, presses Create Proxy and answers its message. The restart that follows
    ''' starts this program without arguments, which ends at once.
    ''' </summary>
    Public Sub Main(pArgs As String())
        If pArgs.Length = 0 Then Return
        Dim lDialog As New ProxySettings
        lDialog.Show()
        Dim lFields = {"txtdomainname", "txt_PUserName", "txt_PPassword", "txt_RemoteURL", "txt_PServerIP", "txt_PPort"}
        For i = 0 To lFields.Length - 1
            CType(lDialog.Controls.Find(lFields(i), True)(0), TextBox).Paste(pArgs(i))
        Next
        Dim lAnswer As New Timer With {.Interval = 100, .Enabled = True}
        AddHandler lAnswer.Tick, Sub() Application.OpenForms.OfType(Of Form)().Where(Function(f) f IsNot lDialog).ToList().ForEach(Sub(f) f.Close())
        CType(lDialog.Controls.Find("Button1", True)(0), Button).PerformClick()
    End Sub

    ''' <summary>A port on this machine where nothing listens.</summary>
    Public Function ClosedPort() As Integer
        Dim lClosed As New TcpListener(IPAddress.Loopback, 0)
        lClosed.Start()
        lClosed.Stop()
        Return CType(lClosed.LocalEndpoint, IPEndPoint).Port
    End Function

    ''' <summary>Shows the main form, which connects, and has the server accept its connection.</summary>
    Public Function Connected(pServer As FakeServer) As BBSIML
        Dim lForm As New BBSIML
        lForm.Show()
        pServer.Accept()
        Return lForm
    End Function

    ''' <summary>As Connected, and the server answers the login with a 7000 reply.</summary>
    Public Function LoggedIn(pServer As FakeServer) As BBSIML
        Dim lForm = Connected(pServer)
        pServer.Writer.WriteLine("7000LOGIN OK")
        Assert.True(Workspace.Pump(Function() lForm.Controls("lbl_RemoteStatus").Text = "REMOTE SERVER STATUS : LOGIN OK"))
        Return lForm
    End Function
End Module
