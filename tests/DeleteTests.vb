Imports System.IO
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' The Delete button, run through the program's own start against a trial install: a folder
''' with a tvnserver.exe script and the two processes, the Run value, and the stand-ins' state
''' (a services line and wmi.txt) in the folder that STUBS_STATE names.
''' </summary>
Public Class DeleteTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own random temporary folder for the files that STUBS_STATE points at,
    ''' such as wmi.txt, services and the logs, so no state carries over between tests.
    ''' </summary>
    Private ReadOnly state As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ''' <summary>
    ''' The trial install folder. The Yes paths expect the program to delete it, which is why
    ''' Dispose checks that it still exists.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ''' <summary>
    ''' The order matters. Installed takes an index into this array, and the theory expects one
    ''' error box for each hive before the one that holds the value: 0 is HKCU, 1 is HKLM and 2 is
    ''' HKEY_USERS.
    ''' </summary>
    Private ReadOnly hives() As RegistryKey = {Registry.CurrentUser, Registry.LocalMachine, Registry.Users}
    Private ReadOnly running As New List(Of Process)
    Private form As UninstallerRDP.Form1
    Private Const RunKey As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    ''' <summary>
    ''' A leftover Run value is cleared first, so a value from an earlier run cannot make the
    ''' program see an install.
    ''' </summary>
    Public Sub New()
        ClearRunValue()
        Environment.SetEnvironmentVariable("STUBS_STATE", state)
        File.WriteAllText(Path.Combine(state, "services"), "PCBridge running" & vbLf)
        ' Both lines match Win32_Processor because class and property names compare
        ' case-insensitively, so two instances come back in file order. The Yes test expects
        ' Label2 to read BBBB, the second value without its comma.
        File.WriteAllText(Path.Combine(state, "wmi.txt"), "Win32_Processor|ProcessorId=AAAA," & vbLf & "WIN32_PROCESSOR|processorid=BBBB," & vbLf)
        ' The fake server is a shell script that writes its arguments to tvnserver.log in state,
        ' so a test can check exactly which arguments the program passed.
        File.WriteAllText(Path.Combine(folder, "tvnserver.exe"), "#!/bin/sh" & vbLf & "echo ""$@"" > " & state & "/tvnserver.log" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(folder, "tvnserver.exe")).WaitForExit()
        ' PCB and PCBgui are copies of /bin/sleep running for 60 seconds. That outlasts a test, so
        ' if they exit early, the program stopped them.
        For Each name In {"PCB", "PCBgui"}
            File.Copy("/bin/sleep", Path.Combine(folder, name))
            running.Add(Process.Start(Path.Combine(folder, name), "60"))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ClearRunValue()
        For Each p In running
            ' Calling Kill on a process that has already exited throws, and the Yes tests expect
            ' these processes to be gone.
            If Not p.HasExited Then p.Kill()
        Next
        For Each made In {state, folder}
            If Directory.Exists(made) Then Directory.Delete(made, True)
        Next
    End Sub

    ''' <summary>
    ''' DeleteValue with False does nothing when the value is absent, and a hive without the Run key
    ''' is skipped.
    ''' </summary>
    Private Sub ClearRunValue()
        For Each hive In hives
            Dim run As RegistryKey = hive.OpenSubKey(RunKey, True)
            If run IsNot Nothing Then run.DeleteValue("PCBridgeGUI", False)
        Next
    End Sub

    ''' <summary>
    ''' Writes the Run value into one hive as a Windows-style path: for example, folder /tmp/x5
    ''' becomes \tmp\x5\PCBgui.exe. The key is returned so a test can read the value after the
    ''' program has run.
    ''' </summary>
    Private Function Installed(ByVal hive As Integer) As RegistryKey
        Dim run As RegistryKey = hives(hive).CreateSubKey(RunKey)
        run.SetValue("PCBridgeGUI", folder.Replace("/", "\") & "\PCBgui.exe")
        Return run
    End Function

    ''' <summary>
    ''' Clicks Delete once the window is up, answers each message box in turn, and closes the window
    ''' when the answers run out. Returns each box as its caption and buttons.
    ''' </summary>
    Private Function Delete(ByVal ParamArray answers() As String) As List(Of String)
        Dim boxes As New List(Of String)
        StartTests.RunProgram(Sub(top)
                                  If TypeOf top Is UninstallerRDP.Form1 Then
                                      If form Is Nothing Then
                                          form = top
                                          ' BeginInvoke queues the click, so Delete and the modal
                                          ' boxes it opens run after this tick handler returns.
                                          ' Setting form first makes later ticks skip this branch.
                                          top.BeginInvoke(New MethodInvoker(AddressOf form.Button2.PerformClick))
                                      ElseIf boxes.Count >= answers.Length Then
                                          top.Close()
                                      End If
                                  Else
                                      ' Any other visible top form is treated as a message box and
                                      ' recorded as caption and buttons, such as "PC Bridge
                                      ' Uninstaller:Yes,No".
                                      Dim buttons = top.Controls.OfType(Of Button)().ToList()
                                      boxes.Add(top.Text & ":" & String.Join(",", buttons.Select(Function(b) b.Text)))
                                      ' A box beyond the given answers is recorded and closed
                                      ' unanswered, so the test fails on the extra box instead of
                                      ' hanging.
                                      If boxes.Count > answers.Length Then
                                          top.Close()
                                      Else
                                          ' boxes.Count - 1 is the index of this box's answer.
                                          ' First throws if no button carries that text.
                                          buttons.First(Function(b) b.Text = answers(boxes.Count - 1)).PerformClick()
                                      End If
                                  End If
                              End Sub)
        Return boxes
    End Function

    <Fact>
    Public Sub AnswerNoLeavesTheInstallAlone()
        Dim run As RegistryKey = Installed(0)
        ' Answering No to the confirmation must end the run after one box with nothing changed,
        ' which the following asserts check.
        Assert.Equal({"PC Bridge Uninstaller:Yes,No"}, Delete("No"))
        Assert.Equal(folder.Replace("/", "\") & "\PCBgui.exe", run.GetValue("PCBridgeGUI"))
        Assert.True(File.Exists(Path.Combine(folder, "tvnserver.exe")))
        Assert.Equal("PCBridge running" & vbLf, File.ReadAllText(Path.Combine(state, "services")))
    End Sub

    ''' <summary>
    ''' The Run value in HKCU, else HKLM, else HKEY_USERS: an error box for each hive before it,
    ''' then the uninstall, and No to the restart.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    <InlineData(2)>
    Public Sub AnswerYesRemovesTheInstall(ByVal hive As Integer)
        Dim run As RegistryKey = Installed(hive)
        Dim answers As New List(Of String) From {"Yes"}
        ' For example, hive 1 gives Yes, OK, OK, No: confirm, dismiss the HKCU error, dismiss the
        ' success box, then decline the restart.
        answers.AddRange(Enumerable.Repeat("OK", hive + 1))
        answers.Add("No")
        Dim boxes = Delete(answers.ToArray())
        Assert.Equal(Enumerable.Repeat("UninstallerRDP:OK", hive), boxes.Skip(1).Take(hive))
        Assert.Equal({"PCBridge Uninstaller:OK", "PCBridge Uninstaller:Yes,No"}, boxes.Skip(hive + 1))
        Assert.Equal("", File.ReadAllText(Path.Combine(state, "services")))
        Assert.Equal("-remove -silent" & vbLf, File.ReadAllText(Path.Combine(state, "tvnserver.log")))
        ' The Run value is expected to be emptied, not deleted.
        Assert.Equal("", run.GetValue("PCBridgeGUI"))
        ' WaitForExit returning True within 5 seconds shows that the sleep processes ended long
        ' before their 60 seconds.
        Assert.All(running, Sub(p) Assert.True(p.WaitForExit(5000)))
        Assert.False(Directory.Exists(folder))
        Assert.Equal("BBBB", form.Label2.Text)
        ' Declining the restart must leave no shutdown.log behind.
        Assert.False(File.Exists(Path.Combine(state, "shutdown.log")))
    End Sub

    <Fact>
    Public Sub ProcessorWithNoIdStillRemovesTheInstall()
        ' This line has no ProcessorId, so that property reads as Nothing, and the uninstall must
        ' still finish.
        File.WriteAllText(Path.Combine(state, "wmi.txt"), "Win32_Processor|Name=Virtual CPU" & vbLf)
        Installed(0)
        Assert.Equal({"PC Bridge Uninstaller:Yes,No", "PCBridge Uninstaller:OK", "PCBridge Uninstaller:Yes,No"}, Delete("Yes", "OK"))
        Assert.False(Directory.Exists(folder))
        Assert.Equal("", form.Label2.Text)
    End Sub

    <Fact>
    Public Sub NotInstalledShowsTheErrorsAndLeavesTheProcesses()
        ' With no Run value anywhere, five boxes appear: confirm, three hive errors and one final
        ' box, one answer for each.
        Dim boxes = Delete("Yes", "OK", "OK", "OK", "OK")
        Assert.Equal({"PC Bridge Uninstaller:Yes,No", "UninstallerRDP:OK", "UninstallerRDP:OK", "UninstallerRDP:OK", "PCBridge Uninstaller:OK"}, boxes)
        Assert.True(File.Exists(Path.Combine(folder, "tvnserver.exe")))
        Assert.All(running, Sub(p) Assert.False(p.HasExited))
        ' The services file is emptied even when no install is found.
        Assert.Equal("", File.ReadAllText(Path.Combine(state, "services")))
    End Sub

    <Fact>
    Public Sub AnswerYesToTheRestartAsksForOne()
        Installed(0)
        Delete("Yes", "OK", "Yes")
        ' The single line without /f shows that the restart was asked for without force.
        Assert.Equal({"/r /t 0"}, File.ReadAllLines(Path.Combine(state, "shutdown.log")))
    End Sub

End Class
