''' <summary>
''' Connection settings reachable only through getters. Every value, the port included, is held as a
''' String, so callers parse it if needed.
''' </summary>
Public Class Config

    Private serviceWeb As String = "https://203.0.113.10/PCB"
    Private serverTunnel As String = "203.0.113.10"
    Private serverPort As String = "22"
    Private serverUName As String = "support"
    Private serverPsw As String = "<SERVER_PASSWORD>"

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
