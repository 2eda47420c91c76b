Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Xunit

''' <summary>
''' Starts SocketBridgeHost under mono as its dispatcher does, with an INI file named by the
''' environment variable, and plays the dispatcher on a TcpListener on 127.0.0.1.
''' </summary>
Public Class SocketBridgeHostTests
    Implements IDisposable

    ''' <summary>
    ''' The per-test folder holds the INI file and the logs, and it also serves as the bridge's
    ''' TMPDIR.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "bridge-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Port 0 lets the system choose a free port; Port reads the real number back from the started
    ''' listener.
    ''' </summary>
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)

    Public Sub New()
        Directory.CreateDirectory(folder)
        listener.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
        Directory.Delete(folder, True)
    End Sub

    Private ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Function StartBridge(logPath As String, level As String, ParamArray args As String()) As Process
        Dim ini As String = Path.Combine(folder, "bridge.ini")
        ' The sections and keys match the names the bridge reads from its INI file; Level takes
        ' the text passed by each test.
        File.WriteAllLines(ini, {"[RequestTimeout]", "TimeoutInSeconds = 600", "[Log]", "Path = " & logPath, "Level = " & level, "MaxFiles = 2"})
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SocketBridgeHost.exe")
        ' The exe path is quoted in case the base directory contains spaces. The arguments are
        ' joined unquoted, so none of them may contain a space.
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args))
        info.UseShellExecute = False
        info.EnvironmentVariables("SOCKET_BRIDGE_HOST_INI") = ini
        ' The bridge's stop event lives in the test's own folder.
        info.EnvironmentVariables("TMPDIR") = folder
        Return Process.Start(info)
    End Function

    Private Shared Function Receive(dispatcher As Socket) As String
        ' One Receive is treated as one message, which is enough for the short protocol words. It
        ' returns "" once the bridge closes the connection, and the 30-second timeout makes a
        ' silent bridge throw instead of hanging the test.
        Dim buffer(4095) As Byte
        dispatcher.ReceiveTimeout = 30000
        Return Encoding.UTF8.GetString(buffer, 0, dispatcher.Receive(buffer))
    End Function

    <Fact>
    Public Sub StartSaysHelloAndLogsUnderAppNameAndInstance()
        ' The arguments are port, app name and instance. The log name is built as
        ' bridge_reports_7.log from the configured name, the app name and the instance.
        Using bridge As Process = StartBridge(Path.Combine(folder, "bridge.log"), "debug", Port.ToString(), "reports", "7")
            Using dispatcher As Socket = listener.AcceptSocket()
                Assert.Equal("HELLO", Receive(dispatcher))
            End Using
            bridge.Kill()
        End Using
        Dim log As String = File.ReadAllText(Path.Combine(folder, "bridge_reports_7.log"))
        ' "Argument 1" is the app name, so arguments are numbered from 0, with the port as
        ' argument 0.
        Assert.Contains("DEBUG SocketBridgeHost Argument 1: reports", log)
    End Sub

    <Fact>
    Public Sub DisconnectRequestGetsItsReplyAndEndsTheBridge()
        Using bridge As Process = StartBridge(Path.Combine(folder, "bridge.log"), "info", Port.ToString())
            Using dispatcher As Socket = listener.AcceptSocket()
                Assert.Equal("HELLO", Receive(dispatcher))
                dispatcher.Send(Encoding.UTF8.GetBytes("DISCONNECT"))
                Assert.Equal("DISCONNECTED", Receive(dispatcher))
            End Using
            Assert.True(bridge.WaitForExit(30000))
        End Using
    End Sub

    <Fact>
    Public Sub ADispatcherThatClosesTheConnectionEndsTheBridge()
        Using bridge As Process = StartBridge(Path.Combine(folder, "bridge.log"), "info", Port.ToString())
            Using dispatcher As Socket = listener.AcceptSocket()
                Assert.Equal("HELLO", Receive(dispatcher))
            End Using
            ' A bridge that is still running is killed before the assert, so a failing test leaves
            ' no stray mono process behind.
            Dim exited As Boolean = bridge.WaitForExit(30000)
            If Not exited Then bridge.Kill()
            Assert.True(exited)
        End Using
    End Sub

    <Fact>
    Public Sub TheLicenceIsRefusedAndEndsTheBridge()
        Using bridge As Process = StartBridge(Path.Combine(folder, "bridge.log"), "info", Port.ToString(), "reports", "2")
            Using dispatcher As Socket = listener.AcceptSocket()
                Assert.Equal("HELLO", Receive(dispatcher))
                ' After HELLO the dispatcher sends a base64-encoded XML licence, and the bridge
                ' refuses it.
                dispatcher.Send(Encoding.UTF8.GetBytes(Convert.ToBase64String(Encoding.UTF8.GetBytes("<License />"))))
                ' No pipe-initialised reply: the connection closes.
                Assert.Equal("", Receive(dispatcher))
            End Using
            Assert.True(bridge.WaitForExit(30000))
        End Using
        Assert.Contains("ERROR SocketBridgeHost Cannot initialise the pipe", File.ReadAllText(Path.Combine(folder, "bridge_reports_2.log")))
    End Sub

    <Fact>
    Public Sub WithoutADispatcherTheBridgeLogsTheFailureAndExits()
        ' The port is read before Stop, so nothing listens on it any more and the bridge's connect
        ' attempt fails.
        Dim freePort As Integer = Port
        listener.Stop()
        ' A log path without an extension is a folder: the log is named after the instance.
        Using bridge As Process = StartBridge(folder, "info", freePort.ToString())
            Assert.True(bridge.WaitForExit(30000))
        End Using
        ' With only the port passed, the log is named SocketBridgeHost_ followed by the port,
        ' inside the configured folder.
        Dim log As String = File.ReadAllText(Path.Combine(folder, "SocketBridgeHost_" & freePort & ".log"))
        Assert.Contains("FATAL SocketBridgeHost Unable to connect to the dispatcher", log)
    End Sub
End Class
