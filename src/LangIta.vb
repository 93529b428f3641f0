''' <summary>
''' Holds the Italian texts of the uninstaller, filled once by the constructor and read through
''' getters that Form1 calls by late binding, matching names without regard to case. The getters
''' have no As clause and return Object.
''' </summary>
Public Class LangIta

    Private intro As String
    Private disin As String
    Private riavvio As String
    Private ok As String
    Private ko As String
    Private reboot As String


    Public Sub New()
        ' The vbCrLf breaks split the introduction over several lines of the form's label.
        intro = "Questo programma cancella il PCBridge " & vbCrLf & "dalla macchina, ma poi si dovrà resettare" & vbCrLf & "l'account dal repository mediante " & vbCrLf & "l'appositopannello, " & vbCrLf & "prima di poterlo reinstallare."
        disin = "Elimina"
        riavvio = "Sei sicuro di voler eliminare PCBridge?"
        ok = "Servizio eliminato correttamente. Grazie per aver scelto un prodotto Contoso S.r.l."
        ko = "Servizio non disinstallato correttamente. Contattare l'assistenza."
        reboot = "Vuoi riavviare ora il PC?"
    End Sub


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

    Public Function getReboot()
        Return reboot
    End Function

End Class
