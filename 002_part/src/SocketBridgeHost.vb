' Runs a worker process that reads an INI configuration, sets up rolling file logging and creates
' an almevia object with the configured timeout. It then connects as a TCP client to a port given
' on the command line, sends a greeting and serves messages in a loop. The first non-empty message
' sets up the pipe through init_pipe. Each later one goes to handle_request, whose reply bytes are
' sent back followed by a completion marker. The disconnect message ends the loop, and a closed
' connection, a failure or a non-success status ends the process.
Imports System.Net
Imports Nini.Config
Imports System.Text
Imports System.Net.Sockets
Imports almevia

Imports NLog
Imports NLog.Targets
Imports NLog.Config

Friend Class SocketBridgeHost
	''' <summary>
	''' Registered by Main for the whole domain, this handler logs under its own logger name, and
	''' its Finally ends the process with exit code 0 even when logging fails.
	''' </summary>
	Public Shared Sub OnUnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
		Dim appLogger As Logger = Nothing
		Try
			Dim ex As Exception = CType(e.ExceptionObject, Exception)
			appLogger = LogManager.GetLogger(AppStrings.FatalUnhandledException)
			appLogger.ErrorException(AppStrings.UnhandledException, ex)
		Catch handlerEx As Exception
			If appLogger IsNot Nothing Then
				appLogger.ErrorException(AppStrings.UnhandledExceptionLogFailed, handlerEx)
			End If
		Finally
			Environment.Exit(0)
		End Try
	End Sub

	''' <summary>
	''' Lets the Catch blocks in Main also receive corrupted-state exceptions such as access
	''' violations.
	''' </summary>
	<System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions> _
	Friend Shared Sub Main(args As String())
		Dim currentDomain As AppDomain = AppDomain.CurrentDomain

		AddHandler currentDomain.UnhandledException, AddressOf SocketBridgeHost.OnUnhandledException

		Dim appName As String
		Dim instNum As String
		Dim timeout As Single

		Dim logDir As String
		Dim appLogger As Logger = Nothing
		Dim port As Integer
		Dim sb As almevia.almevia = Nothing
		Try
			Dim config As IConfigSource
			' The environment variable overrides the default, which is three directories above the
			' entry assembly's file. For example, C:\root\bin\x86\app.exe gives baseDir C:\root.
			Dim iniPath As String = Environment.GetEnvironmentVariable(AppStrings.PublicConfigIniPath)
			If String.IsNullOrEmpty(iniPath) Then
				Dim assemblyFile As String = System.Reflection.Assembly.GetEntryAssembly().Location
				Dim baseDir As String = System.IO.Directory.GetParent(System.IO.Directory.GetParent(System.IO.Directory.GetParent(assemblyFile).FullName).FullName).FullName
				iniPath = System.IO.Path.Combine(baseDir, AppStrings.ConfigFiles, AppStrings.ConfigFileName)
			End If

			config = New IniConfigSource(iniPath)
			timeout = config.Configs(AppStrings.RequestTimeout).GetFloat(AppStrings.TimeoutInSeconds)

			Dim logPath As String = config.Configs(AppStrings.LogPathSection).Get(AppStrings.LogPathKey)

			' With three arguments they are read as port, app name and instance. Otherwise the
			' instance number is args(0), the same value later used as the port.
			If args.Length = 3 Then
				instNum = args(2)
				appName = args(1)
			Else
				instNum = args(0)
				appName = ""
			End If

			' A path with an extension has the app name and instance worked into its file name. A
			' path without one gets the instance appended through LogPathFormat.
			If System.IO.Path.HasExtension(logPath) Then
				logDir = System.IO.Path.GetDirectoryName(logPath)
				Dim filename As String = System.IO.Path.GetFileNameWithoutExtension(logPath)
				Dim extname As String = System.IO.Path.GetExtension(logPath)
				logPath = System.IO.Path.Combine(logDir, String.Format(AppStrings.LogFileNameFormat, filename, appName, instNum, extname))
			Else
				logPath = String.Format(AppStrings.LogPathFormat, logPath, instNum)
			End If
			' ToUpper makes the match case-insensitive, and any unrecognized level falls back to
			' Warn.
			Dim levelName As String = config.Configs(AppStrings.LogLevelSection).Get(AppStrings.LogLevelKey).ToUpper()
			Dim maxLogFiles = Convert.ToInt32(config.Configs(AppStrings.MaxLogFilesSection).Get(AppStrings.MaxLogFileNumbers))

			Dim level As LogLevel
			Select Case levelName
				Case AppStrings.DebugLevel
					level = LogLevel.Debug
				Case AppStrings.InfoLevel
					level = LogLevel.Info
				Case AppStrings.WarnLevel, AppStrings.WarningLevel
					level = LogLevel.Warn
				Case AppStrings.ErrorLevel
					level = LogLevel.Error
				Case AppStrings.FatalLevel
					level = LogLevel.Fatal
				Case Else
					level = LogLevel.Warn
			End Select

			Dim target As New FileTarget()
			target.Layout = AppStrings.LogLayout
			target.FileName = logPath
			' Files roll over above 1,048,576 bytes, and at most maxLogFiles archives are kept.
			target.ArchiveAboveSize = 1024 * 1024
			target.ArchiveNumbering = ArchiveNumberingMode.Rolling
			target.MaxArchiveFiles = maxLogFiles
			SimpleConfigurator.ConfigureForTargetLogging(target, level)

			appLogger = LogManager.GetLogger(AppStrings.LoggerName)
			' A failure here is only logged, and startup goes on.
			Try
				sb = New almevia.almevia(timeout)
				sb.startStopWatch()
			Catch ex As Exception
				appLogger.ErrorException(AppStrings.FailedToStartStopWatch, ex)
			End Try

			Dim line As String = ""
			For index As Integer = 0 To args.Length - 1
				appLogger.Debug(AppStrings.ApplicationArgList, index, args(index))
			Next
			' The port always comes from args(0), whatever the argument count.
			port = Convert.ToInt32(args(0))

			appLogger.Debug(AppStrings.ServerStartOn & port.ToString())
			' While this is True, the next non-empty message is treated as the pipe setup string,
			' not as a request.
			Dim pipeinited As Boolean = True
			Dim serverAddress As IPAddress = IPAddress.Parse(AppStrings.ServerIp)
			Dim ipEndPoint As New IPEndPoint(serverAddress, port)
			Dim client As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

			Dim utf8 As New UTF8Encoding()
			Try
				client.Connect(ipEndPoint)
				Dim msg As Byte() = utf8.GetBytes(AppStrings.ClientHello)
				client.Send(msg)
			Catch socketEx As Exception
				appLogger.FatalException(AppStrings.UnableToConnectToServer, socketEx)
				Environment.Exit(0)
			End Try

			' Because chars is sized with GetMaxCharCount, one full buffer always decodes into it.
			Dim bytes As Byte() = New Byte(4095) {}
			' One decoder for the whole connection keeps a character split between two reads whole.
			Dim decoder As Decoder = utf8.GetDecoder()
			Dim chars As Char() = New Char(utf8.GetMaxCharCount(bytes.Length) - 1) {}

			While line IsNot Nothing AndAlso Not line.Equals(AppStrings.DisconnectRequest)
				line = ""
				Dim receivedLen As Integer = client.Receive(bytes)
				' A read of no bytes means the dispatcher closed the connection.
				If receivedLen = 0 Then
					Exit While
				End If
				' A read that fills all 4096 bytes may be cut short, so reading continues. A
				' shorter read ends the message. For example, 5000 bytes arriving as 4096 and then
				' 904 are joined into one line.
				While receivedLen <> 0
					line += New String(chars, 0, decoder.GetChars(bytes, 0, receivedLen, chars, 0))
					If receivedLen < bytes.Length Then
						Exit While
					End If
					receivedLen = client.Receive(bytes)
				End While

				If line <> "" Then
					' The disconnect is acknowledged before leaving the loop, and Main then
					' returns normally.
					If line.Equals(AppStrings.DisconnectString) Then
						Dim discresponse As Byte() = utf8.GetBytes(AppStrings.DisconnectOk)
						client.Send(discresponse)
						Exit While
					End If
					' On success the pipe is set up once, an acknowledgement is sent, and Continue
					' While skips request handling. On failure the process exits.
					If pipeinited Then
						Try
							sb.init_pipe(line)
							pipeinited = False
							Dim cresponse As [Byte]() = utf8.GetBytes(AppStrings.PipeInitSuccess)
							client.Send(cresponse)
							Continue While
						Catch ex As Exception
							appLogger.ErrorException(AppStrings.ExceptionInitingPipe, ex)
							Environment.[Exit](0)
							Continue While
						End Try
					End If
					' The raw Rxml bytes are followed by a separate OkDone send so the peer can
					' tell where the reply ends. Any status other than NoError ends the process
					' after both sends.
					Dim callResult As almevia.CallResult = sb.handle_request(line)
					Dim reply As Byte() = callResult.Rxml
					appLogger.Debug(AppStrings.SocketSendBytes & reply.Length.ToString())
					client.Send(reply)
					client.Send(utf8.GetBytes(AppStrings.OkDone))
					If Not callResult.Status.Equals(AppStrings.NoError) Then
						Try
							System.Environment.Exit(0)
						Catch ex As Exception
							appLogger.ErrorException(AppStrings.ErrorStoppingPipeServer, ex)
							Environment.Exit(0)
						End Try
					End If
				End If
			End While
		Catch ex As Exception
			' Any failure in Main is logged as fatal if logging was configured, and then the
			' process exits with code 0.
			If appLogger IsNot Nothing Then
				appLogger.Fatal(ex)
			End If
			Try
				Environment.Exit(0)
			Catch exx As Exception
				appLogger.ErrorException(AppStrings.ExitFailed, exx)
				Environment.Exit(0)
			End Try

		End Try
	End Sub

End Class
