' Each test lays out a client machine with stubs/machine.sh in a new folder, makes that the
' working directory and starts Form1 there as the program does: Show runs Form1_Load.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' The launcher's fixed path; tests overwrite it, set its attributes and read it back to see
    ''' what the conversion wrote.
    ''' </summary>
    Private Const Launcher As String = "C:\swhandelj\run.vbs"
    Private Const WrapperConf As String = "C:\swcjava\klassen\servicewrapper\conf\wrapper.conf"
    ''' <summary>
    ''' This field initializer runs before the constructor changes the working directory, so it
    ''' holds the folder that Dispose must restore.
    ''' </summary>
    Private ReadOnly vorher As String = Environment.CurrentDirectory
    ''' <summary>
    ''' The folder exists only after machine.sh has been run on it; a random name keeps each test's
    ''' machine apart.
    ''' </summary>
    Private ReadOnly maschine As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private form As Form1

    Public Sub New()
        Dim skript = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "machine.sh")
        ' Both paths are quoted so spaces survive the shell, and WaitForExit makes sure the layout
        ' is complete before the working directory moves there and Form1 reads it.
        Process.Start(New ProcessStartInfo("sh", """" & skript & """ """ & maschine & """") With {.UseShellExecute = False}).WaitForExit()
        ' The stubs open network.txt and services.txt by relative name, so from here on they read
        ' this machine's files.
        Environment.CurrentDirectory = maschine
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form may be Nothing if a test failed before Starten; it is released before its
        ' folder is deleted.
        form?.Dispose()
        Environment.CurrentDirectory = vorher
        Directory.Delete(maschine, True)
    End Sub

    ''' <summary>
    ''' The form is kept in a field so Dispose can release it and tests can reach it after a click.
    ''' </summary>
    Private Function Starten() As Form1
        form = New Form1()
        form.Show()
        Return form
    End Function

    ' A folder goes with what it lists; a file leaves its folder listing a name that cannot be read.
    Private Shared Sub Loeschen(pfad As String)
        If Directory.Exists(pfad) Then Directory.Delete(pfad, True) Else File.Delete(pfad)
    End Sub

    Private Shared Function Protokoll(ergebnis As String) As String
        ' Builds the expected protocol name from the result, the machine name and today's date as
        ' dd.MM.yyyy, e.g. result "OK" on PC0815 gives "SWNoverifyUmstellung_OK_PC0815_" followed
        ' by that date and ".txt".
        Return "\\logsrv\swupdate\protokolle\\SWNoverifyUmstellung_" & ergebnis & "_" & Environment.MachineName & "_" & Date.Today.ToString("dd.MM.yyyy") & ".txt"
    End Function

    <Fact>
    Public Sub Start_StopsWrapperPutsNoverifyIntoConfAndStartsItAgain()
        Dim status = Starten().StatusBox.Text

        Assert.Equal("wrapper.java.command=java" & vbCrLf & "wrapper.java.additional.1=-noverify" & vbCrLf, File.ReadAllText(WrapperConf))
        ' In the stub, Stop writes StopPending, which reads as Stopped half a second later, and
        ' Start then writes Running. WriteAllLines ends the file with a newline, which Trim
        ' removes.
        Assert.Equal("SWServiceWrapper=Running", File.ReadAllText("services.txt").Trim())
        Assert.Contains("SWServiceWrapper wird beendet", status)
        Assert.DoesNotContain("Fehler beim Starten des Dienstes", status)
    End Sub

    <Fact>
    Public Sub Start_PatchesReadOnlyLauncher()
        File.SetAttributes(Launcher, FileAttributes.ReadOnly)

        Assert.Equal(Color.LightGreen, Starten().StatusBox.BackColor)
        Assert.Contains("WshShell.exec ""javaw.exe -noverify -jar swhandelj.jar"", 0", File.ReadAllText(Launcher))
        Assert.False(File.GetAttributes(Launcher).HasFlag(FileAttributes.ReadOnly))
    End Sub

    <Fact>
    Public Sub Start_WritesProtocolToServerFromIni()
        Starten()

        Assert.Contains("Umstellung erfolgreich beendet", File.ReadAllText(Protokoll("OK")))
    End Sub

    <Fact>
    Public Sub Start_ClosesWindowFifteenSecondsAfterSuccess()
        Dim uhr = Stopwatch.StartNew()
        Starten()
        ' DoEvents pumps messages so the form's timer can tick; the 25-second cap ends the loop
        ' when the form never closes, so the assert fails instead of hanging.
        Do While Not form.IsDisposed AndAlso uhr.Elapsed.TotalSeconds < 25
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop

        Assert.True(form.IsDisposed)
        ' The lower bound of 14 seconds leaves slack for timer granularity below the expected
        ' fifteen.
        Assert.InRange(uhr.Elapsed.TotalSeconds, 14, 25)
    End Sub

    <Fact>
    Public Sub UmstellungStarten_RunsLauncherPassAgain()
        Starten()
        ' An unconverted "run" line is written after the first pass, so the click must turn it
        ' into exec with -noverify again.
        File.WriteAllText(Launcher, "WshShell.run ""javaw.exe -jar runtime\neu.jar""")

        form.btnUmstellungStarten.PerformClick()

        Assert.Equal("WshShell.exec ""javaw.exe -noverify -jar runtime\neu.jar""", File.ReadAllText(Launcher))
    End Sub

    <Fact>
    Public Sub ToolBeenden_ClosesWindow()
        Starten().Button2.PerformClick()

        Assert.True(form.IsDisposed)
    End Sub

    <Theory>
    <InlineData(Launcher)>
    <InlineData("C:\swhandelj\")>
    Public Sub Start_UnreadableLauncherOrNoFolder_ShowsRedWritesFehlerProtocolAndStaysOpen(fehlt As String)
        ' Each case removes either just the launcher or its whole folder.
        Loeschen(fehlt)

        Starten()

        Assert.Equal(Color.LightCoral, form.StatusBox.BackColor)
        Assert.Contains("Umstellung war nicht erfolgreich !", form.StatusBox.Text)
        Assert.True(File.Exists(Protokoll("Fehler")))
        ' A disabled timer means the window stays open, unlike the success case.
        Assert.False(form.Timer1.Enabled)
    End Sub

    <Theory>
    <InlineData(WrapperConf)>
    <InlineData("C:\swcjava\klassen\servicewrapper\conf\")>
    Public Sub Start_UnreadableWrapperConfOrNoFolder_ReportsFailureAndLeavesLaunchers(fehlt As String)
        Loeschen(fehlt)
        ' Captured before the start so the assert can show that a failed wrapper step leaves the
        ' launcher as it was.
        Dim launcherVorher = File.ReadAllText(Launcher)

        Starten()

        Assert.Contains("Umstellung war nicht erfolgreich !", form.StatusBox.Text)
        Assert.Equal(Color.LightCoral, form.StatusBox.BackColor)
        Assert.Equal(launcherVorher, File.ReadAllText(Launcher))
    End Sub

    <Fact>
    Public Sub Start_ConvertedLauncher_IsLeftUnchanged()
        Const umgestellt = "' runs the client" & vbCrLf & "WshShell.exec ""javaw.exe -noverify -jar swhandelj.jar"", 0"
        File.WriteAllText(Launcher, umgestellt)

        Starten()

        Assert.Equal(umgestellt, File.ReadAllText(Launcher))
        Assert.Contains("bereits in der run.vbs hinterlegt", form.StatusBox.Text)
    End Sub

    <Fact>
    Public Sub NwUmstellung_ListsEachDomainWithJustItsComputers()
        File.WriteAllLines("network.txt", {"WinNT://NORDHAFEN Domain", "WinNT://NORDHAFEN/PC0815 Computer", "WinNT://NORDHAFEN/mueller User", "WinNT://NORDHAFEN/PC0816 Computer", "WinNT://SUEDHAFEN Domain", "WinNT://SUEDHAFEN/PC4711 Computer"})
        Starten()

        ' Should the click end in its "Error" box, close that box so that the test fails and does not hang.
        Dim wache As New Timer With {.Interval = 3000, .Enabled = True}
        AddHandler wache.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList().ForEach(Sub(f) f.Close())
        ' Button1 is hidden, so PerformClick would do nothing: raise its Click the way a click does.
        GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.Button1, {EventArgs.Empty})
        ' Disposing the guard stops it from closing windows after this point.
        wache.Dispose()

        ' Each domain node is flattened to "Domain: child, child", so a single Equal checks both
        ' the names and their order.
        Assert.Equal({"NORDHAFEN: PC0815, PC0816", "SUEDHAFEN: PC4711"}, form.TreeView1.Nodes.Cast(Of TreeNode)().Select(Function(d) d.Text & ": " & String.Join(", ", d.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text))))
    End Sub

End Class
