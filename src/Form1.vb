' Uninstalls the PCBridge software after the user confirms, with every message taken from a
' language object chosen on load from the current culture. The click handler shows the processor
' ID and stops and deletes the PCBridge service through hidden shell commands. It then reads the
' PCBridgeGUI autostart value from the Run key of the current user, local machine and users hives
' in turn to find the install folder, which is used to remove TightVNC. Once a Run key is found,
' the handler clears that value, kills the PCB and PCBgui processes, pauses, deletes the folder
' and offers a reboot.
Imports System.Management
Imports System.Globalization
Imports System.Text
Imports microsoft.win32
Public Class Form1


    ''' <summary>
    ''' Runs a command with no window and waits for it to end. Standard output is read to the end
    ''' before WaitForExit, because waiting first could block if the child fills the pipe. Any
    ''' failure, such as a missing program, is swallowed, so callers get no sign of it.
    ''' </summary>
    Private Sub eseguiShell(ByRef fileName As String, ByRef param As String)

        Try

            Dim p As System.Diagnostics.Process
            Dim psi As New ProcessStartInfo

            psi.WindowStyle = ProcessWindowStyle.Hidden
            psi.RedirectStandardOutput = True

            psi.CreateNoWindow = True
            psi.UseShellExecute = False
            psi.FileName = fileName
            psi.Arguments = param

            p = Process.Start(psi)

            Dim output As String = Trim(p.StandardOutput.ReadToEnd())
            p.WaitForExit()

            If output = "Esecizione comando riuscita." Then
            End If


        Catch ex As Exception

        End Try

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim res As DialogResult = MessageBox.Show(language.getRiavvio(), "PC Bridge Uninstaller", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If res = Windows.Forms.DialogResult.Yes Then

            Try
                Dim myconf As Config = New Config
                Dim service As Win32Wrapper = New Win32Wrapper
                Dim m_SystemInformation() As String = Win32Wrapper.GetInformations("C:\")
                Dim sb As New StringBuilder("")

                Dim mc As New ManagementClass("Win32_NetworkAdapterConfiguration")
                Dim moc As ManagementObjectCollection = mc.GetInstances()

                Dim controllo As String = ""
                Dim CpuId As String
                Dim s As ManagementObjectSearcher = New ManagementObjectSearcher("Select * FROM WIN32_Processor")
                Dim objs As ManagementObjectCollection = s.Get()

                ' Only the last processor's ProcessorId survives the loop. If no processor is
                ' returned, or the last one reports no ProcessorId, CpuId stays empty.
                For Each o As ManagementObject In objs
                    controllo = Convert.ToString(o("ProcessorId"))
                Next
                CpuId = controllo
                ' Drops one trailing comma, so "ABC," becomes "ABC".
                If CpuId.EndsWith(",") Then
                    CpuId = CpuId.Substring(0, CpuId.Length - 1)

                End If
                Label2.Text = CpuId

                Dim dir As String = ""

                ' The service is stopped before it is deleted, and both happen before its files
                ' are removed further down. An error from either command goes unnoticed.
                Me.eseguiShell("NET", " stop PCBridge")
                Me.eseguiShell("sc", " delete PCBridge")

                Dim regError As Boolean = False
                Dim winRegKey As Microsoft.Win32.RegistryKey

                ' The install folder comes from the PCBridgeGUI value under
                ' Software\Microsoft\Windows\CurrentVersion\Run, trying the current user, then the
                ' local machine, then the users hive. Each failure shows its exception and falls
                ' through to the next hive, and regError is set only when all three fail.
                Try
                    winRegKey = Registry.CurrentUser.OpenSubKey("Software")
                    winRegKey = winRegKey.OpenSubKey("Microsoft")
                    winRegKey = winRegKey.OpenSubKey("Windows")
                    winRegKey = winRegKey.OpenSubKey("CurrentVersion")


                    ' Opened writable because the same key is used later to clear the PCBridgeGUI
                    ' value.
                    winRegKey = winRegKey.OpenSubKey("Run", True)
                    Dim path As String
                    path = winRegKey.GetValue("PCBridgeGUI")

                    Dim path_arr() As String

                    ' Every piece but the last is joined back with a trailing backslash, which
                    ' drops the file name: "C:\Apps\PCB\PCBgui.exe" splits into four parts and
                    ' gives "C:\Apps\PCB\". A value with no backslash leaves dir empty. A missing
                    ' value makes Split throw, which moves on to the next hive.
                    path_arr = path.Split("\")

                    For i = 1 To path_arr.Length - 1
                        dir = dir + path_arr(i - 1) + "\"
                    Next
                Catch ex As Exception
                    MsgBox(ex.ToString)

                    Try

                        winRegKey = Registry.LocalMachine.OpenSubKey("Software")
                        winRegKey = winRegKey.OpenSubKey("Microsoft")
                        winRegKey = winRegKey.OpenSubKey("Windows")
                        winRegKey = winRegKey.OpenSubKey("CurrentVersion")

                        winRegKey = winRegKey.OpenSubKey("Run", True)
                        Dim path As String
                        path = winRegKey.GetValue("PCBridgeGUI")

                        Dim path_arr() As String

                        path_arr = path.Split("\")

                        For i = 1 To path_arr.Length - 1
                            dir = dir + path_arr(i - 1) + "\"
                        Next
                    Catch ex2 As Exception
                        MsgBox(ex2.ToString)
                        Try

                            winRegKey = Registry.Users.OpenSubKey("Software")
                            winRegKey = winRegKey.OpenSubKey("Microsoft")
                            winRegKey = winRegKey.OpenSubKey("Windows")
                            winRegKey = winRegKey.OpenSubKey("CurrentVersion")

                            winRegKey = winRegKey.OpenSubKey("Run", True)
                            Dim path As String
                            path = winRegKey.GetValue("PCBridgeGUI")

                            Dim path_arr() As String

                            path_arr = path.Split("\")

                            For i = 1 To path_arr.Length - 1
                                dir = dir + path_arr(i - 1) + "\"
                            Next
                        Catch ex3 As Exception
                            MsgBox(ex3.ToString)
                            regError = True
                        End Try
                    End Try

                End Try
                'Chiudo il TightVNC Server
                Try
                    'Chiudo il TightVNC Server
                    Process.Start(dir + "tvnserver.exe", " -remove -silent")

                Catch ex As Exception
                End Try

                ' winRegKey here is the writable Run key from whichever hive succeeded. The value
                ' is overwritten with an empty string, not deleted.
                If Not regError Then
                    winRegKey.SetValue("PCBridgeGUI", "")

                    ' Each PCB process is killed in its own try, so one that cannot be killed does
                    ' not stop the others.
                    Dim pp() = Process.GetProcessesByName("PCB")
                    Dim count As Integer = 0
                    For Each p3 As Process In pp
                        Try
                            p3.Kill()
                        Catch ex As Exception
                        End Try
                    Next

                    Dim pg() = Process.GetProcessesByName("PCBgui")
                    Dim count2 As Integer = 0
                    'Controllo se esce fuori eccezione di gui non trovata
                    Dim flag_not_found As Boolean = False
                    ' Unlike the loop above, one try covers the whole loop: the first Kill that
                    ' throws ends it and sets the flag, which skips the folder delete. With no
                    ' PCBgui process running, the loop does nothing and the flag stays False.
                    Try
                        For Each p4 As Process In pg
                            p4.Kill()
                        Next
                    Catch ex As Exception
                        flag_not_found = True
                    End Try
                    ' Pauses three seconds after the kills and before the folder is deleted.
                    wait(3000)
                    If Not flag_not_found Then
                        ' An empty dir means no install path was found. An error from the recursive
                        ' delete, such as a locked file, is shown; the folder may be left partly
                        ' removed.
                        If dir.Equals("") = False Then
                            Try
                                IO.Directory.Delete(dir, True)
                            Catch ex As Exception
                                MsgBox(ex.ToString)
                            End Try

                        End If

                    End If
                    MsgBox(language.getOk(), MsgBoxStyle.OkOnly, "PCBridge Uninstaller")
                    Dim res2 As DialogResult = MessageBox.Show(language.getReboot(), "PCBridge Uninstaller", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    ' The application exits in both branches; on Yes the reboot is requested
                    ' first.
                    If res2 = Windows.Forms.DialogResult.Yes Then
                        WindowsController.ExitWindows(RestartOptions.Reboot, False)
                        System.Windows.Forms.Application.Exit()
                        Return
                    Else
                        System.Windows.Forms.Application.Exit()
                        Return
                    End If

                Else
                    ' Reached only when no hive gave the Run key. Nothing is killed or deleted,
                    ' though the service commands and the TightVNC removal have already run.
                    MsgBox(language.getKo(), MsgBoxStyle.OkOnly, "PCBridge Uninstaller")
                End If

            Catch ex As Exception
                ' Any other failure in the handler is shown as exception text.
                MsgBox(ex.ToString)
            End Try
        Else
            Return
        End If

    End Sub

    ''' <summary>
    ''' Declared as Object, so the language getters are called by late binding. Names resolve at run
    ''' time without regard to case, which is why getRiavvio finds GetRiavvio, and a missing method
    ''' throws only when it is called.
    ''' </summary>
    Private language As Object
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim LanguageName As String = System.Globalization.CultureInfo.CurrentCulture.ToString()
        ' The culture name, such as "it-IT", is searched case-sensitively for "IT". So "it-IT"
        ' picks Italian, while "it-CH" falls back to English.
        If LanguageName.Contains("IT") Then
            language = New LangIta()
        Else
            language = New LangEng()

        End If

        Me.Label1.Text = language.getIntro()
        Me.Button2.Text = language.getDisin()
    End Sub


    ''' <summary>
    ''' Joins the physical addresses of all network interfaces, skipping those that report none. It
    ''' has no As clause, so it returns Object, and after a shown exception it returns Nothing.
    ''' </summary>
    Private Function getMacSerial()

        Try
            Dim nics As System.Net.NetworkInformation.NetworkInterface = Nothing
            Dim macSerial As String = ""
            Dim singleMAc As String = ""
            For Each nics In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                singleMAc = (nics.GetPhysicalAddress.ToString)
                If singleMAc <> "" Then macSerial += singleMAc
            Next
            nics = Nothing
            getMacSerial = macSerial
        Catch Ex As Exception
            MsgBox(Ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Pauses without freezing the form by pumping messages until interval milliseconds pass. Other
    ''' events, including another button click, can run during the pause.
    ''' </summary>
    Private Sub wait(ByVal interval As Integer)

        Dim sw As New Stopwatch
        sw.Start()
        Do While sw.ElapsedMilliseconds < interval
            Application.DoEvents()
        Loop
        sw.Stop()

    End Sub
End Class
