Imports System.IO
Imports System.Reflection
Imports System.Reflection.Emit
Imports Microsoft.Win32
Imports PriviZo.SDK.Utility
Imports selmevio.ndWin32
Imports Stubs.Web
Imports valtaTia

<CollectionDefinition("Updater", DisableParallelization:=True)>
Public Class UpdaterCollection
End Class

''' <summary>
''' The updater (001, AutoUpgrade.exe) against the web stand-in serving a copy of the sample update
''' (stubs/web). The test folder is the updater's program folder: each test lays the sample
''' installation (stubs/install) there and removes it again.
''' </summary>
<Collection("Updater")>
Public Class UpdaterTests
    Implements IDisposable

    ''' <summary>
    ''' The updater treats the test's base directory as its program folder, so the sample
    ''' installation is copied here and Dispose has to clear it again.
    ''' </summary>
    Private ReadOnly app As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' A fresh GUID per test instance keeps each test's web copy and scratch files apart.
    ''' </summary>
    Private ReadOnly scratch As String = Path.Combine(Path.GetTempPath(), "UpdaterTests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Files in this folder are served under /update/, and the tests edit them here to change what
    ''' the updater downloads.
    ''' </summary>
    Private ReadOnly update As String = Path.Combine(scratch, "web", "localhost", "update")
    Private ReadOnly server As WebServer
    ''' <summary>
    ''' Each default handler records the method and path of its request here, which is how the tests
    ''' check the download order.
    ''' </summary>
    Private ReadOnly requests As New List(Of String)
    Private ReadOnly dialogs As New List(Of String)
    ''' <summary>
    ''' These are the names Dispose deletes from the program folder. They cover the sample files and
    ''' every program that MakeExe writes there.
    ''' </summary>
    Private ReadOnly installed As String() = {"Settings.ini", "History.txt", Path.Combine("Data", "Notes.txt"), "Panda PC Suite.exe", "91Mobile.exe", "Launcher.exe", "iPhone PC Suite.exe"}
    ''' <summary>
    ''' Timers started by AnswerDialogs are kept so that Dispose can stop them before the next test
    ''' opens its own dialogs.
    ''' </summary>
    Private ReadOnly answerers As New List(Of Timer)

    ''' <summary>
    ''' The machine's registry keys (HKLM) go to a scratch folder.
    ''' </summary>
    Shared Sub New()
        ' Setting this in the shared constructor puts it in place before any instance touches
        ' Registry.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "UpdaterTests-registry"))
    End Sub

    Public Sub New()
        Copy(StubsFolder("web"), Path.Combine(scratch, "web"))
        Copy(StubsFolder("install"), app)

        server = New WebServer(Path.Combine(scratch, "web"))
        ' Port 0 lets the system pick a free port. The copied files still name the fixed port
        ' 8613, so the loop below rewrites all three to the real one.
        server.Start(0)
        For Each file As String In {Path.Combine(update, "AutoUpgrade.ini"), Path.Combine(update, "FileList.list"), Path.Combine(app, "Settings.ini")}
            IO.File.WriteAllText(file, IO.File.ReadAllText(file).Replace("127.0.0.1:8613", "127.0.0.1:" & server.Port))
        Next
        ' The release's updater is the one under test, so only the packages are new.
        Dim list As String = Path.Combine(update, "FileList.list")
        ' Only a Hash field that is empty at the end of its line is filled in. It gets the same
        ' Base64 MD5 that FileHash gives the updater, so the updater entry matches its installed
        ' file.
        IO.File.WriteAllText(list, IO.File.ReadAllText(list).Replace("Hash=" & vbCrLf, "Hash=" & FileHash(Path.Combine(app, "AutoUpgrade.exe")) & vbCrLf))
        For Each name As String In Directory.GetFiles(update)
            ' A new local on each pass makes each handler read its own file.
            Dim file As String = name
            server.Handle("/update/" & Path.GetFileName(file), Function(request)
                                                                   requests.Add(request.Method & " " & request.Path)
                                                                   ' The file is read on every request, so a test that
                                                                   ' rewrites a stub after construction is served the
                                                                   ' new bytes.
                                                                   Return New WebResponseInfo With {.Body = IO.File.ReadAllBytes(file)}
                                                               End Function)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timers are disposed after the server stops so that no late tick answers a dialog in
        ' the next test. DeleteSubKeyTree is given False so a missing key is no error.
        server.Stop()
        answerers.ForEach(Sub(timer) timer.Dispose())
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", False)
        For Each name As String In installed
            IO.File.Delete(Path.Combine(app, name))
        Next
        If Directory.Exists(Path.Combine(app, "Updater")) Then Directory.Delete(Path.Combine(app, "Updater"), True)
        ' Data is removed only once it is empty, so anything else in it is kept.
        If Directory.GetFileSystemEntries(Path.Combine(app, "Data")).Length = 0 Then Directory.Delete(Path.Combine(app, "Data"))
        Directory.Delete(scratch, True)
    End Sub

    <Fact>
    Public Sub CheckDownloadsANewerReleaseAndThenFindsItLocally()
        MakeExe(Path.Combine(app, "Panda PC Suite.exe"), "2.0.0.0")

        Using form As MainForm = StartUpdater()
            Assert.True(CType(Member(form, "pnl_Update"), Panel).Visible)
            Assert.Equal("3 files to update." & vbCrLf & vbCrLf & "Current version:2.0.0", CType(Member(form, "lbl_LocalUpdate"), Control).Text)
        End Using
        ' The list, then each package whose file differs from the installed one.
        Assert.Equal({"GET /update/AutoUpgrade.ini", "GET /update/FileList.list", "GET /update/History.txt.zip", "GET /update/Data.Notes.txt.zip", "GET /update/Settings.ini.zip"}, requests.Where(Function(r) r.StartsWith("GET")))
        For Each package As String In {"History.txt.zip", "Data.Notes.txt.zip", "Settings.ini.zip"}
            ' Each downloaded package under Updater must hash the same as the file the server
            ' served.
            Assert.Equal(FileHash(Path.Combine(update, package)), FileHash(Path.Combine(app, "Updater", package)))
        Next

        ' With the packages downloaded, the next start offers them without the net.
        server.Stop()
        ' The second start finds the packages in Updater, so the panel shows even with the server
        ' stopped.
        requests.Clear()
        Using form As MainForm = StartUpdater()
            Assert.True(CType(Member(form, "pnl_Update"), Panel).Visible)
        End Using
    End Sub

    <Theory>
    <InlineData("2.0.9.0", "2.0.10", "20250101", True)>
    <InlineData("2.0.10.0", "2.0.9", "20260101", False)>
    <InlineData("2.0.1.0", "2.0.1", "20260101", True)>
    <InlineData("2.0.1.0", "2.0.1", "20250101", False)>
    Public Sub ReleaseIsOfferedWhenItsVersionIsNewerOrTheSameWithANewerDate(ByVal mine As String, ByVal version As String, ByVal lastDate As String, ByVal offered As Boolean)
        ' The versions are compared field by field, not as text, so 2.0.10 beats 2.0.9. With a
        ' newer version the date does not matter, and with an older one a newer date does not
        ' help. Only when the versions are equal does LastDate decide between the two rows.
        MakeExe(Path.Combine(app, "Panda PC Suite.exe"), mine)
        Dim info As String = Path.Combine(update, "AutoUpgrade.ini")
        IniClass.SetIniSectionKey("Update", "Version", version, info)
        IniClass.SetIniSectionKey("Update", "LastDate", lastDate, info)

        Using form As MainForm = StartUpdater()
            Assert.Equal(offered, requests.Contains("GET /update/FileList.list"))
            ' A release that is offered fetches the list and all three packages. One that is not
            ' offered stops before the list.
            Assert.Equal(offered, Directory.GetFiles(Path.Combine(app, "Updater"), "*.zip").Length = 3)
        End Using
    End Sub

    <Fact>
    Public Sub PackageIsDownloadedAgainUntilItsMd5Fits()
        Dim tries As Integer = 0
        ' This replaces the default handler for this path, so these requests are not recorded. The
        ' first two tries flip the lowest bit of the last byte, which breaks the MD5, and the
        ' third sends the file intact.
        server.Handle("/update/History.txt.zip", Function(request)
                                                     tries += 1
                                                     Dim body As Byte() = IO.File.ReadAllBytes(Path.Combine(update, "History.txt.zip"))
                                                     If tries < 3 Then body(body.Length - 1) = CByte(body(body.Length - 1) Xor 1)
                                                     Return New WebResponseInfo With {.Body = body}
                                                 End Function)
        Using form As MainForm = StartUpdater()
            Assert.Equal(3, tries)
            Assert.Equal(FileHash(Path.Combine(update, "History.txt.zip")), FileHash(Path.Combine(app, "Updater", "History.txt.zip")))
            Assert.True(CType(Member(form, "pnl_Update"), Panel).Visible)
        End Using
    End Sub

    <Fact>
    Public Sub PackageThatNeverFitsIsTriedTwelveTimesAndNotOffered()
        Dim tries As Integer = 0
        ' Serving another package's bytes means the MD5 never matches. After twelve tries the
        ' updater gives up, closes its window and leaves no FileList.list in Updater.
        server.Handle("/update/History.txt.zip", Function(request)
                                                     tries += 1
                                                     Return New WebResponseInfo With {.Body = IO.File.ReadAllBytes(Path.Combine(update, "Data.Notes.txt.zip"))}
                                                 End Function)
        Using form As MainForm = StartUpdater()
            Assert.Equal(12, tries)
            Assert.True(form.IsDisposed)
            Assert.False(IO.File.Exists(Path.Combine(app, "Updater", "FileList.list")))
        End Using
    End Sub

    <Fact>
    Public Sub UpgradeNowInstallsShowsTheHistoryRepointsShortcutsAndStartsTheLauncher()
        Dim desktop As String = Path.Combine(scratch, "Desktop")
        Dim programs As String = Path.Combine(scratch, "Programs")
        Dim started As String = Path.Combine(scratch, "started")
        ' Pointing the shared desktop and programs folders into scratch lets the test create
        ' shortcuts and check where the updater repoints them.
        Using folders As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
            folders.SetValue("Common Desktop", desktop)
            folders.SetValue("Common Programs", programs)
        End Using
        Shortcut(Path.Combine(desktop, "PC Suite for WM.lnk"), Path.Combine(app, "91Mobile.exe"))
        Shortcut(Path.Combine(programs, "PC Suite", "PC Suite for WM.lnk"), Path.Combine(app, "91Mobile.exe"))
        ' This shortcut points at another program, so it must come through the upgrade unchanged.
        Shortcut(Path.Combine(desktop, "Notepad.lnk"), "notepad.exe")
        MakeExe(Path.Combine(app, "Panda PC Suite.exe"), "2.0.0.0")
        ' Given a started path, the program writes its own base directory there when run, which
        ' shows both that it ran and where it ran from.
        MakeExe(Path.Combine(app, "91Mobile.exe"), "2.0.0.0", started)

        Using form As MainForm = StartUpdater()
            ' OK confirms the message box, and the history dialog is closed with OK in any case.
            AnswerDialogs(DialogResult.OK)
            ' Processes start and end beside it while it looks for the running program among them.
            Using others As Diagnostics.Process = Diagnostics.Process.Start("sh", "-c ""while :; do /bin/true & /bin/true & /bin/true & /bin/true; wait; done""")
                Try
                    ' The half-second wait lets the process churn get going before the upgrade
                    ' starts looking through running processes.
                    Threading.Thread.Sleep(500)
                    CType(Member(form, "btn_UpdateNow"), Button).PerformClick()
                Finally
                    ' Killed in Finally, so the shell loop ends even if the click throws.
                    others.Kill()
                End Try
            End Using
            Assert.True(form.IsDisposed)
        End Using

        ' First comes the message box, then the history dialog, whose text is recorded instead of
        ' its type name.
        Assert.Equal(2, dialogs.Count)
        Assert.Equal("MessageBoxForm", dialogs(0))
        Assert.StartsWith("PC Suite 2.0.1", dialogs(1))
        Assert.StartsWith("PC Suite 2.0.1", IO.File.ReadAllText(Path.Combine(app, "History.txt")))
        Assert.Equal("Notes of PC Suite 2.0.1" & vbCrLf, IO.File.ReadAllText(Path.Combine(app, "Data", "Notes.txt")))
        Assert.Empty(Directory.GetFiles(Path.Combine(app, "Updater")))
        ' 91Mobile.exe became Launcher.exe, which the shortcuts now start, and which was started.
        Assert.False(IO.File.Exists(Path.Combine(app, "91Mobile.exe")))
        ' Folder.AppFolder is joined directly to the file name, so the expected target is the
        ' program folder followed by Launcher.exe.
        Assert.Equal(Folder.AppFolder & "Launcher.exe", Shortcut(Path.Combine(desktop, "PC Suite for WM.lnk")))
        Assert.Equal(Folder.AppFolder & "Launcher.exe", Shortcut(Path.Combine(programs, "PC Suite", "PC Suite for WM.lnk")))
        Assert.Equal("notepad.exe", Shortcut(Path.Combine(desktop, "Notepad.lnk")))
        ' The launcher runs as a separate process, so its marker file is polled for up to about 30
        ' seconds.
        Dim waited As Integer = 0
        Do Until IO.File.Exists(started) OrElse waited > 30000
            Threading.Thread.Sleep(100)
            waited += 100
        Loop
        Assert.True(IO.File.Exists(started))
    End Sub

    <Fact>
    Public Sub TheMainProgramIsFoundWhateverTheCaseOfItsNameGetsTheRunValueAndIsStartedAfterTheUpgrade()
        Dim started As String = Path.Combine(scratch, "started")
        ' This is the only program made in this test, and its name differs from the other sample
        ' names.
        MakeExe(Path.Combine(app, "iPhone PC Suite.exe"), "2.0.0.0", started)

        Using form As MainForm = StartUpdater()
            Assert.EndsWith("Current version:2.0.0", CType(Member(form, "lbl_LocalUpdate"), Control).Text)
            AnswerDialogs(DialogResult.OK)
            CType(Member(form, "btn_UpdateNow"), Button).PerformClick()
        End Using

        Using run As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
            ' The Run value is the program's full path followed by /start. It is deleted here
            ' because Dispose does not clear the current user's Run key.
            Assert.Equal(Folder.AppFolder & "iPhone PC Suite.exe /start", run.GetValue("iPhone PC Suite"))
            run.DeleteValue("iPhone PC Suite")
        End Using
        ' Started in the installation folder, not the one above.
        Assert.True(WaitUntil(Function() IO.File.Exists(started) AndAlso IO.File.ReadAllText(started).TrimEnd("/"c) = app.TrimEnd("/"c), 30))
    End Sub

    <Fact>
    Public Sub UpgradeTakesOnlyTheUrlFromTheReleasesSettings()
        Dim settings As String = Path.Combine(app, "Settings.ini")
        ' A language is set locally first so the test can show that the upgrade keeps it.
        IniClass.SetIniSectionKey("Config", "Language", "en-US", settings)
        ' The release's settings name another server, another main program and language.
        Dim package As String = Path.Combine(update, "Settings.ini.zip")
        ' The package is rebuilt with a lower-case entry name and different values. Its new MD5 is
        ' then written as zipHash so the download passes its check.
        Using zip As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(IO.File.Create(package))
            zip.PutNextEntry(New ICSharpCode.SharpZipLib.Zip.ZipEntry("settings.ini"))
            Dim content As Byte() = Text.Encoding.ASCII.GetBytes("[Upgrade]" & vbCrLf & "URL=http://127.0.0.1:1/next.ini" & vbCrLf & "MainApp=Other.exe" & vbCrLf & "[Config]" & vbCrLf & "Language=zh-CN" & vbCrLf)
            zip.Write(content, 0, content.Length)
        End Using
        IniClass.SetIniSectionKey("Settings.ini", "zipHash", FileHash(package), Path.Combine(update, "FileList.list"))

        Using form As MainForm = StartUpdater()
            AnswerDialogs(DialogResult.OK)
            CType(Member(form, "btn_UpdateNow"), Button).PerformClick()
        End Using

        ' Only URL comes from the release. MainApp and Language keep their installed values, and
        ' LastUpgrade is written by the upgrade.
        Assert.Equal("http://127.0.0.1:1/next.ini", IniClass.GetIniSectionKey("Upgrade", "URL", settings))
        Assert.Equal("Panda PC Suite.exe", IniClass.GetIniSectionKey("Upgrade", "MainApp", settings))
        Assert.Equal("en-US", IniClass.GetIniSectionKey("Config", "Language", settings))
        Assert.Equal("20260101", IniClass.GetIniSectionKey("Upgrade", "LastUpgrade", settings))
    End Sub

    <Fact>
    Public Sub UpgradeLaterKeepsTheUpdateForLater()
        Using form As MainForm = StartUpdater()
            ' It minimizes the window, which hides it to the tray where a window manager runs.
            CType(Member(form, "btn_UpdateLater"), Button).PerformClick()
            ' DoEvents processes the minimize before the checks run.
            Application.DoEvents()

            Assert.False(form.IsDisposed)
            ' Nothing is installed: all three packages and the list stay under Updater, and
            ' History.txt still shows the old release.
            Assert.Equal(3, Directory.GetFiles(Path.Combine(app, "Updater"), "*.zip").Length)
            Assert.True(IO.File.Exists(Path.Combine(app, "Updater", "FileList.list")))
            Assert.StartsWith("PC Suite 2.0.0", IO.File.ReadAllText(Path.Combine(app, "History.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub TrayIconBringsTheWindowBackWhichClosesOnlyOnThePanelsDoubleClick()
        Using form As MainForm = StartUpdater()
            ' Hidden to the tray, as minimizing does (Xvfb has no window manager to minimize).
            form.Hide()

            Dim tray As NotifyIcon = CType(Member(form, "NotifyIcon1"), NotifyIcon)
            ' OnDoubleClick is protected, so it is invoked through reflection to act as a
            ' double-click on the tray icon.
            GetType(NotifyIcon).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tray, {EventArgs.Empty})
            Assert.True(form.Visible)
            Assert.Equal(FormWindowState.Normal, form.WindowState)

            ' Close leaves the form alive, while a double-click on the update panel disposes it.
            form.Close()
            Assert.False(form.IsDisposed)

            Raise(CType(Member(form, "pnl_Update"), Panel), "OnDoubleClick", EventArgs.Empty)
            Assert.True(form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub CancelDuringTheDownloadEndsTheUpdater()
        ' The form is made without StartUpdater so the handler is attached before Show runs Load.
        Dim form As New MainForm
        Dim cancelled As Boolean = False
        ' The user cancels while the first package comes in.
        AddHandler CType(Member(form, "httpClass"), Http).ProgressChanged, Sub(sender, e)
                                                                               ' The flag makes the cancel happen once, on the
                                                                               ' first progress report after the first package was
                                                                               ' requested. Yes confirms the cancel question.
                                                                               If requests.Contains("GET /update/History.txt.zip") AndAlso Not cancelled Then
                                                                                   cancelled = True
                                                                                   AnswerDialogs(DialogResult.Yes)
                                                                                   CType(Member(form, "btn_Cancel"), Button).PerformClick()
                                                                               End If
                                                                           End Sub
        form.Show()
        Application.DoEvents()

        Assert.Equal({"MessageBoxForm"}, dialogs)
        Assert.True(form.IsDisposed)
        ' Only the ini, the list and the first package were requested before the cancel ended the
        ' run.
        Assert.Equal(3, requests.Where(Function(r) r.StartsWith("GET")).Count())
        form.Dispose()
    End Sub

    <Fact>
    Public Sub DownloadsEndWhenTheServerClosesEarlyOrSendsNoLength()
        Dim http As New Http
        ' This server promises 100 bytes but sends 10 and closes. The chunked one sends a single
        ' chunk of length a (hex 10) followed by the closing zero chunk.
        Dim early As Net.Sockets.TcpListener = RawServer("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: 100" & vbCrLf & vbCrLf & "0123456789")
        Dim chunked As Net.Sockets.TcpListener = RawServer("HTTP/1.1 200 OK" & vbCrLf & "Transfer-Encoding: chunked" & vbCrLf & vbCrLf & "a" & vbCrLf & "0123456789" & vbCrLf & "0" & vbCrLf & vbCrLf)
        Dim package As String = Path.Combine(scratch, "History.txt.zip")

        ' The one-argument call runs in a task with a 10-second limit, so a download that never
        ' ends fails the test instead of blocking it. Its result is the path of the file it saved,
        ' which is deleted at the end.
        Dim info As Task(Of String) = Task.Run(Function() http.DownLoadFile("http://127.0.0.1:" & CType(early.LocalEndpoint, Net.IPEndPoint).Port & "/Early.ini"))
        Assert.True(info.Wait(10000))
        Assert.Equal("0123456789", IO.File.ReadAllText(info.Result))
        Assert.True(http.DownLoadFile("http://127.0.0.1:" & CType(chunked.LocalEndpoint, Net.IPEndPoint).Port & "/History.txt.zip", package, New ProgressBar, False))
        Assert.Equal("0123456789", IO.File.ReadAllText(package))

        ' Asked for as the installer, with or without a target file, it says so in its user agent.
        Dim agents As New List(Of String)
        server.Handle("/Agent.txt", Function(request)
                                        agents.Add(request.Headers("User-Agent"))
                                        Return New WebResponseInfo With {.Body = Text.Encoding.ASCII.GetBytes("ok")}
                                    End Function)
        ' The first form returns the path of a file it saved, which is deleted at once. The second
        ' writes into package.
        IO.File.Delete(http.DownLoadFile("http://127.0.0.1:" & server.Port & "/Agent.txt", False, True))
        http.DownLoadFile("http://127.0.0.1:" & server.Port & "/Agent.txt", package, False, True)
        Assert.Equal({"AppTapp Installer/3.0 (iPhone)", "AppTapp Installer/3.0 (iPhone)"}, agents)

        ' Stopping the listeners makes AcceptTcpClient throw, which ends their serving threads.
        early.Stop()
        chunked.Stop()
        IO.File.Delete(info.Result)
    End Sub

    ''' <summary>
    ''' Starts the updater as the program does: the window's Load checks for updates.
    ''' </summary>
    Private Function StartUpdater() As MainForm
        Dim form As New MainForm
        form.Show()
        ' Show raises Load, which starts the update check. DoEvents then processes pending
        ' messages before the form is returned.
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Answers the message boxes the updater shows with result, and closes its other dialogs,
    ''' noting for each its kind or, for the history, the text it shows.
    ''' </summary>
    Private Sub AnswerDialogs(ByVal result As DialogResult)
        ' The timer keeps running until Dispose, so it answers every modal dialog that opens later
        ' in the test, checking every 100 ms.
        Dim timer As New Timer With {.Interval = 100}
        answerers.Add(timer)
        AddHandler timer.Tick, Sub()
                                   For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList()
                                       Dim history As Control() = dialog.Controls.Find("rtbHistory", True)
                                       ' A dialog holding an rtbHistory control counts as the
                                       ' history: its text is recorded and it is always closed
                                       ' with OK. Any other dialog is recorded by type name and
                                       ' gets result.
                                       dialogs.Add(If(history.Length > 0, history(0).Text, dialog.GetType().Name))
                                       dialog.DialogResult = If(history.Length > 0, DialogResult.OK, result)
                                   Next
                               End Sub
        timer.Start()
    End Sub

    Private Shared Function FileHash(ByVal file As String) As String
        Using stream As FileStream = IO.File.OpenRead(file)
            ' This is a Base64 MD5, the same form the tests write into the Hash and zipHash fields
            ' of FileList.list.
            Return Convert.ToBase64String(Security.Cryptography.MD5.Create().ComputeHash(stream))
        End Using
    End Function

    ''' <summary>
    ''' Writes a shortcut to target through the program's WshShortcut, or reads its target back.
    ''' </summary>
    Private Shared Function Shortcut(ByVal file As String, Optional ByVal target As String = Nothing) As String
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim link As New WshShortcut
        ' Without a target, nothing is saved and the same call reads back the existing link's
        ' target.
        link.Create(file)
        If target IsNot Nothing Then
            link.TargetPath = target
            link.Save()
        End If
        Return link.TargetPath
    End Function

    ''' <summary>
    ''' Writes a program with the given file version; when started, it creates the file started.
    ''' </summary>
    Private Shared Sub MakeExe(ByVal file As String, ByVal version As String, Optional ByVal started As String = "")
        Dim name As New AssemblyName(Path.GetFileNameWithoutExtension(file)) With {.Version = New Version(version)}
        ' The assembly is saved into the folder of file under the file's own name. Its version
        ' comes from version.
        Dim assembly As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(name, AssemblyBuilderAccess.Save, Path.GetDirectoryName(file))
        assembly.SetCustomAttribute(New CustomAttributeBuilder(GetType(AssemblyFileVersionAttribute).GetConstructor({GetType(String)}), {version}))
        ' The version resource is built from the assembly's attributes, so the file version set
        ' just above is what the updater reads from the file.
        assembly.DefineVersionInfoResource()
        Dim type As TypeBuilder = assembly.DefineDynamicModule(name.Name, Path.GetFileName(file)).DefineType("Program")
        Dim main As MethodBuilder = type.DefineMethod("Main", MethodAttributes.Public Or MethodAttributes.Static, Nothing, {GetType(String())})
        Dim il As ILGenerator = main.GetILGenerator()
        ' The path is pushed first and then the base directory, matching the argument order of
        ' File.WriteAllText.
        il.Emit(OpCodes.Ldstr, started)
        il.Emit(OpCodes.Call, GetType(AppDomain).GetProperty("CurrentDomain").GetGetMethod())
        il.Emit(OpCodes.Callvirt, GetType(AppDomain).GetProperty("BaseDirectory").GetGetMethod())
        il.Emit(OpCodes.Call, GetType(IO.File).GetMethod("WriteAllText", {GetType(String), GetType(String)}))
        il.Emit(OpCodes.Ret)
        ' CreateType has to run before the entry point is set and the assembly is saved.
        type.CreateType()
        assembly.SetEntryPoint(main)
        assembly.Save(Path.GetFileName(file))
    End Sub

    ''' <summary>
    ''' A server that answers each request with response and then closes the connection.
    ''' </summary>
    Private Shared Function RawServer(ByVal response As String) As Net.Sockets.TcpListener
        ' Port 0 gives a free loopback port, which callers read back from LocalEndpoint.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim serve As New Threading.Thread(Sub()
                                              Try
                                                  Do
                                                      Using client As Net.Sockets.TcpClient = listener.AcceptTcpClient()
                                                          ' A single read of up to 4096 bytes is taken as the
                                                          ' whole request before the fixed response is
                                                          ' written. Disposing the client then closes the
                                                          ' connection.
                                                          client.GetStream().Read(New Byte(4095) {}, 0, 4096)
                                                          Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(response)
                                                          client.GetStream().Write(bytes, 0, bytes.Length)
                                                      End Using
                                                  Loop
                                              Catch ex As Net.Sockets.SocketException
                                              End Try
                                          End Sub) With {.IsBackground = True}
        ' A background thread does not keep the test process alive if a listener is never stopped.
        serve.Start()
        Return listener
    End Function
End Class
