Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

Public Class UpdaterTests
    ''' <summary>
    ''' Output folder of the test build; RunUpdater copies every file in it, including NorvaDor.exe
    ''' and its config, into a fresh temp folder for each run.
    ''' </summary>
    Private Shared ReadOnly Built As String = AppDomain.CurrentDomain.BaseDirectory
    Private Shared ReadOnly Served As Byte() = IO.File.ReadAllBytes(Path.Combine(Built, "IXVAREL App Legacy.exe"))

    <Fact>
    Public Sub WindowHasItsTitleHeaderIconAndLogo()
        Using form As New Global.NorvaDor.NorvaDor()
            Assert.Equal("T.S.A.S. Legacy App Updater", form.Text)
            Assert.Equal("Updating App" & vbCrLf & "Please Wait...", form.Controls("Header").Text)
            Assert.NotNull(form.Icon)
            Assert.Equal(New Drawing.Size(50, 50), form.BackgroundImage.Size)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateEndsTheRunningAppReplacesItAndStartsTheNewOne()
        ' The old app is the three bytes 1, 2, 3, so finding Served in its place proves it was
        ' replaced.
        RunUpdater({1, 2, 3}, Sub(response) response.OutputStream.Write(Served, 0, Served.Length))
    End Sub

    <Fact>
    Public Sub DownloadLongerThanTheTimerIsStartedOnlyWhenWhole()
        RunUpdater({1, 2, 3},
            Sub(response)
                ' Declaring the full length up front, then sending 1000 bytes and pausing 12
                ' seconds, keeps the download incomplete for a long time before the rest arrives.
                response.ContentLength64 = Served.Length
                response.OutputStream.Write(Served, 0, 1000)
                response.OutputStream.Flush()
                Threading.Thread.Sleep(12000)
                response.OutputStream.Write(Served, 1000, Served.Length - 1000)
            End Sub)
    End Sub

    <Fact>
    Public Sub FailedDownloadKeepsAndStartsTheOldApp()
        ' Here the old app already equals Served and the server answers 500, so the assertions
        ' check that the old file is kept and started.
        RunUpdater(Served, Sub(response) response.StatusCode = 500)
    End Sub

    ' Runs the built updater beside oldApp and a running "IXVAREL App Legacy" against a server that answers
    ' with respond; the app left beside it must be the stand-in, and it must have been started.
    Private Shared Sub RunUpdater(oldApp As Byte(), respond As Action(Of HttpListenerResponse))
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        For Each file In Directory.GetFiles(Built)
            IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
        Next
        Dim app As String = Path.Combine(folder, "IXVAREL App Legacy.exe")
        IO.File.WriteAllBytes(app, oldApp)

        ' Binding to port 0 makes the system pick a free port, which is released again so
        ' HttpListener can take it.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim server As New HttpListener()
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        Dim serving = Threading.Tasks.Task.Run(
            Sub()
                ' GetContext blocks until the first request, so the server answers exactly one
                ' request.
                Dim context = server.GetContext()
                respond(context.Response)
                context.Response.Close()
            End Sub)
        Dim config As String = Path.Combine(folder, "NorvaDor.exe.config")
        Dim settings = XDocument.Load(config)
        ' Points UpdateUrl in the copied config at the local server, so the updater downloads from
        ' it.
        settings...<add>.Single(Function(a) a.@key = "UpdateUrl").@value = "http://127.0.0.1:" & port & "/LegacyAppUpdater/IXVAREL App Legacy.exe"
        settings.Save(config)

        Dim native As String = Path.Combine(folder, "IXVAREL App Legacy")
        ' A copy of /bin/sleep named like the app, without .exe, runs for 600 seconds as the
        ' running app the updater must end.
        IO.File.Copy("/bin/sleep", native)
        Dim running = Process.Start(native, "600")
        Dim start As New ProcessStartInfo("mono", "NorvaDor.exe") With {.UseShellExecute = False, .WorkingDirectory = folder}
        ' Asks Mono to resolve paths case-insensitively and to accept backslash separators.
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim updater = Process.Start(start)
        Try
            Assert.True(updater.WaitForExit(60000), "the updater did not exit")
            Assert.True(running.HasExited, "the running legacy app was not ended")
            Assert.True(serving.Wait(1000))
            Assert.Equal(Served, IO.File.ReadAllBytes(app))
            Dim log As String = Path.Combine(folder, "IXVAREL App Legacy.log")
            ' The app started by the updater may write its log after the updater exits, so this
            ' waits up to 15 seconds for the log.
            Threading.SpinWait.SpinUntil(Function() IO.File.Exists(log), 15000)
            Assert.Equal("IXVAREL App Legacy started", IO.File.ReadAllText(log).Trim())
        Finally
            ' Runs even when an assertion fails, so no processes, listener or temp files are left
            ' behind.
            If Not updater.HasExited Then updater.Kill()
            If Not running.HasExited Then running.Kill()
            server.Close()
            Directory.Delete(folder, True)
        End Try
    End Sub
End Class
