''' <summary>
''' Connection settings reachable only through getters. Every value, the port included, is held as a
''' String, so callers parse it if needed. The server account name and password come from the
''' environment variables PCB_SERVER_UNAME and PCB_SERVER_PSW, not from the program.
''' </summary>
Public Class Config

    Private serviceWeb As String = "https://203.0.113.10/PCB"
    Private serverTunnel As String = "203.0.113.10"
    Private serverPort As String = "22"
    Private serverUName As String = Environment.GetEnvironmentVariable("PCB_SERVER_UNAME")
    Private serverPsw As String = Environment.GetEnvironmentVariable("PCB_SERVER_PSW")

    Public Function getServiceWeb() As String
        Return serviceWeb
    End Function

    Public Function getServerTunnel() As String
        Return serverTunnel
    End Function
    Public Function getServerPort() As String
        Return serverPort
    End Function
    Public Function getServerUName() As String
        Return serverUName
    End Function
    Public Function getServerPsw() As String
        Return serverPsw
    End Function
End Class
