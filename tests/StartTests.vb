Imports System.Globalization
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests run one at a time because of the assembly attribute. This matters because they share the
''' STUBS_STATE variable, the registry Run values, the thread culture and Application.OpenForms.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' Starts the program through My.MyApplication, as its Main does, and hands the visible form on
    ''' top to act at every tick of a timer until the program ends.
    ''' </summary>
    Public Shared Sub RunProgram(ByVal act As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread inside the program's message loop, so act
        ' can touch forms directly every 100 ms.
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim top As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                                   ' The most recently opened form counts as the top one, and a
                                   ' form that is not yet shown is skipped.
                                   If top.Visible Then act(top)
                               End Sub
        timer.Start()
        ' Run blocks until the program ends, so the timer has to be started before it.
        Call New UninstallerRDP.My.MyApplication().Run(New String() {})
        timer.Dispose()
    End Sub

    <Theory>
    <InlineData("en-US", "This program will delete PCbridge files from this PC.", "Delete")>
    <InlineData("it-IT", "Questo programma cancella il PCBridge ", "Elimina")>
    <InlineData("it-CH", "This program will delete PCbridge files from this PC.", "Delete")>
    Public Sub OpensTheWindowInTheCulturesLanguage(ByVal culture As String, ByVal intro As String, ByVal button As String)
        Dim before As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' The culture is set before the run so the window loads in it, and Finally restores it
        ' even if the run throws.
        Thread.CurrentThread.CurrentCulture = New CultureInfo(culture)
        Dim label1 As String = Nothing, button2 As String = Nothing
        Try
            RunProgram(Sub(top)
                           Dim form As UninstallerRDP.Form1 = top
                           label1 = form.Label1.Text
                           button2 = form.Button2.Text
                           ' Closing the window ends Run. The it-CH row expects the English texts.
                           form.Close()
                       End Sub)
        Finally
            Thread.CurrentThread.CurrentCulture = before
        End Try
        ' StartsWith is used because the label holds more text than the intro given.
        Assert.StartsWith(intro, label1)
        Assert.Equal(button, button2)
    End Sub

End Class
