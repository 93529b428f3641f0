''' <summary>
''' How ExitWindows ends the Windows session.
''' </summary>
Public Enum RestartOptions
    Reboot
End Enum

''' <summary>
''' Ends the Windows session through the system's shutdown command.
''' </summary>
Public Class WindowsController

    ''' <summary>
    ''' Asks Windows to restart now. With force, running programs are closed without asking.
    ''' </summary>
    Public Shared Sub ExitWindows(ByVal how As RestartOptions, ByVal force As Boolean)
        Dim psi As New ProcessStartInfo("shutdown", "/r /t 0" & If(force, " /f", ""))
        psi.CreateNoWindow = True
        psi.UseShellExecute = False
        Process.Start(psi).WaitForExit()
    End Sub

End Class
