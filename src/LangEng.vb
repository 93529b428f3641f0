''' <summary>
''' English strings. The getter names must match LangIta because Form1 calls them late-bound through
''' an Object field.
''' </summary>
Public Class LangEng

    ''' <summary>
    ''' Each field holds one English message, assigned only in the constructor.
    ''' </summary>
    Private intro As String
    Private disin As String
    Private riavvio As String
    Private ok As String
    Private ko As String
    Private reboot As String


    ''' <summary>
    ''' All six messages are set here, before any getter can run.
    ''' </summary>
    Public Sub New()
        intro = "This program will delete PCbridge files from this PC."
        disin = "Delete"
        riavvio = "Are you sure you want to delete PCBridge?"
        ok = "Service deleted successfully. Thank you for choosing a product Contoso S.r.l."
        ko = "Service is not properly deleted."
        reboot = "Restart PC Now?"
    End Sub


    ''' <summary>
    ''' Without an As clause, each getter returns its String as Object.
    ''' </summary>
    Public Function GetIntro()
        Return intro
    End Function

    Public Function GetDisin()
        Return disin
    End Function

    Public Function GetRiavvio()
        Return riavvio
    End Function

    Public Function GetOk()
        Return ok
    End Function

    Public Function GetKo()
        Return ko
    End Function

    ''' <summary>
    ''' The lowercase initial still matches, since Visual Basic resolves names case-insensitively,
    ''' late-bound calls included.
    ''' </summary>
    Public Function getReboot()
        Return reboot
    End Function

End Class
