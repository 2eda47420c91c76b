''' <summary>
''' The bridge's fixed texts: where its INI file is and what it holds, its log texts, and the
''' texts of the dispatcher protocol.
''' </summary>
Friend NotInheritable Class AppStrings
    Private Sub New()
    End Sub

    ' The INI file: an environment variable may name it, else config\SocketBridgeHost.ini
    ' two folders above the program's folder.
    Friend Const PublicConfigIniPath As String = "SOCKET_BRIDGE_HOST_INI"
    Friend Const ConfigFiles As String = "config"
    Friend Const ConfigFileName As String = "SocketBridgeHost.ini"
    Friend Const RequestTimeout As String = "RequestTimeout"
    Friend Const TimeoutInSeconds As String = "TimeoutInSeconds"
    Friend Const LogPathSection As String = "Log"
    Friend Const LogPathKey As String = "Path"
    Friend Const LogLevelSection As String = "Log"
    Friend Const LogLevelKey As String = "Level"
    Friend Const MaxLogFilesSection As String = "Log"
    Friend Const MaxLogFileNumbers As String = "MaxFiles"

    ' Logging: {0} file name, {1} app name, {2} instance, {3} extension; {0} folder, {1} instance.
    Friend Const LogFileNameFormat As String = "{0}_{1}_{2}{3}"
    Friend Const LogPathFormat As String = "{0}/SocketBridgeHost_{1}.log"
    Friend Const LogLayout As String = "${longdate} ${level:uppercase=true} ${logger} ${message} ${exception:format=tostring}"
    Friend Const LoggerName As String = "SocketBridgeHost"
    Friend Const DebugLevel As String = "DEBUG"
    Friend Const InfoLevel As String = "INFO"
    Friend Const WarnLevel As String = "WARN"
    Friend Const WarningLevel As String = "WARNING"
    Friend Const ErrorLevel As String = "ERROR"
    Friend Const FatalLevel As String = "FATAL"

    ' Log messages.
    Friend Const FatalUnhandledException As String = "SocketBridgeHost.Unhandled"
    Friend Const UnhandledException As String = "Unhandled exception"
    Friend Const UnhandledExceptionLogFailed As String = "Cannot log the unhandled exception"
    Friend Const FailedToStartStopWatch As String = "Cannot start the stop watch"
    Friend Const ApplicationArgList As String = "Argument {0}: {1}"
    Friend Const ServerStartOn As String = "Connecting to the dispatcher on port "
    Friend Const UnableToConnectToServer As String = "Unable to connect to the dispatcher"
    Friend Const ExceptionInitingPipe As String = "Cannot initialise the pipe"
    Friend Const SocketSendBytes As String = "Sending bytes: "
    Friend Const ErrorStoppingPipeServer As String = "Cannot stop the pipe server"
    Friend Const ExitFailed As String = "Cannot exit"

    ' The dispatcher runs on this machine.
    Friend Const ServerIp As String = "127.0.0.1"

    ' The protocol.
    Friend Const ClientHello As String = "HELLO"
    Friend Const DisconnectRequest As String = "DISCONNECT"
    Friend Const DisconnectString As String = DisconnectRequest
    Friend Const DisconnectOk As String = "DISCONNECTED"
    Friend Const PipeInitSuccess As String = "PIPE_INIT_OK"
    Friend Const OkDone As String = "OK_DONE"
    ' The status almevia's CallResult carries on success.
    Friend Const NoError As String = "success"
End Class
