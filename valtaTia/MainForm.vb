Imports System.Security.Cryptography
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Net
Imports Microsoft.Win32

Public Class MainForm
    ''' <summary>
    ''' Gate checked by MainForm_FormClosing: while False, a user close is turned into
    ''' minimize-to-tray. It must be set True before any intended Close or Application.Exit, and
    ''' CheckLocalUpdate sets it False while an update offer is on screen.
    ''' </summary>
    Dim mblnCanClose As Boolean = False
    ''' <summary>
    ''' Set True only once a close actually proceeds. The download loops in CheckNetUpdate test it
    ''' to stop fetching further packages after the form starts closing.
    ''' </summary>
    Dim mblnClosing As Boolean = False

    ''' <summary>
    ''' Staging folder for downloaded zips and the file list. A zip's name is its section path with
    ''' backslashes turned to dots plus ".zip", so section "Dlls\a.dll" is staged as
    ''' "Dlls.a.dll.zip".
    ''' </summary>
    Dim m_LocalUpdatePath As String = Folder.AppFolder & "Updater\"
    ''' <summary>
    ''' INI file whose section names are paths relative to the program folder, each with keys Path,
    ''' Hash, zipHash and PkgUrl. Hash is compared with GetHash of the installed file, and zipHash
    ''' with GetHash of the staged zip.
    ''' </summary>
    Dim m_LocalUpgradeFileList As String = m_LocalUpdatePath & "FileList.list"
    Dim m_PcSuite As String = Folder.AppFolder & "iPhone PC Suite.exe"
    Dim m_Launcher As String = Folder.AppFolder & "Launcher.exe"
    Dim m_IniFile As String = Folder.AppFolder & "Settings.ini"
    ''' <summary>
    ''' m_UpgradeUrl is read from Settings.ini in MainForm_Load. m_LocalUpgradeUrl is the local copy
    ''' of the update descriptor set by CheckNetUpdate; it stays empty when no network check ran, so
    ''' btn_UpdateNow then skips recording LastUpgrade.
    ''' </summary>
    Dim m_UpgradeUrl As String = ""
    Dim m_LocalUpgradeUrl As String = ""
    ''' <summary>
    ''' True when the marker DLL exists. In that mode CheckLocalUpdate tolerates listed files that
    ''' are absent, and CheckNetUpdate fetches packages under aryNotMustUpgradeDirs only for files
    ''' already installed.
    ''' </summary>
    Dim m_blnLiteVersion As Boolean = False
    Dim m_91LiteMark As String = Folder.AppFolder & "91Lite.dll"
    ''' <summary>
    ''' Top-level folders, matched as name plus backslash against the start of a section name, whose
    ''' files a lite install does not need.
    ''' </summary>
    Dim aryNotMustUpgradeDirs() As String = New String() {"Codes", "Dlls"}

    ''' <summary>
    ''' Used in two ways: DownLoadFile with one argument returns a local path, and the two- and
    ''' four-argument forms return whether the download succeeded.
    ''' </summary>
    Dim httpClass As New Http()


    ''' <summary>
    ''' Localizes captions, stacks both panels at one spot, centers the form and makes sure the
    ''' folders exist. With a "check" command-line argument the form stays hidden and only the tray
    ''' icon shows. CheckUpdate runs last, so it can show the offer or close the form.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Language.GetString("Form.Title.Update")
        lblSingleProgress.Text = Language.GetString("Label.DownloadProgress")
        lbl_LocalUpdate.Text = Language.GetString("Label.HasNewFile")
        btn_Cancel.Text = Language.GetString("Button.Cancel")
        btn_CodesUpdateNow.Text = Language.GetString("Button.UpdateNow")
        btn_UpdateNow.Text = Language.GetString("Button.UpgradeNow")
        btn_UpdateLater.Text = Language.GetString("Button.UpgradeLater")

        With NotifyIcon1
            .Text = My.Application.Info.Title & " " & My.Application.Info.Version.ToString(3)
            .Visible = True
        End With

        With pnl_Download
            .Visible = False
            .Location = New Point(10, 173)
            .Size = New Size(454, 108)
        End With

        With pnl_Update
            .Visible = False
            .Location = New Point(10, 173)
            .Size = New Size(454, 108)
        End With

        ' Both "now" buttons share a place, and CheckLocalUpdate makes only one of them visible.
        btn_CodesUpdateNow.Location = btn_UpdateNow.Location
        Me.Size = New Size(480, 320)

        ' Centers in the working area. For example, a 1920-pixel-wide area gives (1920 - 480) / 2
        ' = 720 for X.
        Me.Location = New Point((My.Computer.Screen.WorkingArea.Width - Me.Width) / 2, (My.Computer.Screen.WorkingArea.Height - Me.Height) / 2)

        Folder.CheckFolder()
        Folder.CheckFolder(m_LocalUpdatePath)

        If My.Computer.FileSystem.FileExists(m_91LiteMark) Then
            m_blnLiteVersion = True
        End If

        m_UpgradeUrl = IniClass.GetIniSectionKey("Upgrade", "URL", m_IniFile)
        ' The argument is matched case-insensitively by CheckCmd.
        Me.Visible = IIf(Me.CheckCmd("check"), False, True)

        mblnClosing = False
        ' Leaves closing allowed unless CheckLocalUpdate offers an update, which resets the gate
        ' to False.
        mblnCanClose = True

        Me.CheckUpdate()
    End Sub

    ''' <summary>
    ''' Lets the close go through on Windows shutdown or when the gate is open. Otherwise it cancels
    ''' the close and minimizes, and MainForm_Resize then hides the window to the tray.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.WindowsShutDown OrElse mblnCanClose = True Then
        Else
            e.Cancel = True
            Me.WindowState = FormWindowState.Minimized
            Exit Sub
        End If

        mblnClosing = True
    End Sub

    ''' <summary>
    ''' The only way back from the tray to a visible window.
    ''' </summary>
    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        Me.Visible = True
        Me.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Minimizing hides the window so only the tray icon remains. Cancelled closes and the "later"
    ''' button both end up here.
    ''' </summary>
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation with No as the default button; only Yes opens the gate and exits.
    ''' </summary>
    Private Sub btn_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        If MessageBox.Show(Language.GetString("Message.CofirmDownload"), Language.GetString("Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
            mblnCanClose = True
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Applies staged updates in order: confirm, stop running processes, back up and clear a 1.x
    ''' install, extract every listed zip, record the result, set autostart and elevation, then
    ''' start the launcher or main application and close. Processes are stopped first so their files
    ''' are not locked during extraction.
    ''' </summary>
    Private Sub btn_UpdateNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_UpdateNow.Click
        If MessageBox.Show(Language.GetString("Message.Warning") & vbCrLf & "==================================================" & vbCrLf & vbCrLf & Language.GetString("Message.SaveOperater") & vbCrLf & vbCrLf & Language.GetString("Message.ClickContinue") & vbCrLf & vbCrLf & "==================================================", Language.GetString("Message.Info"), MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        pnl_Update.Visible = False
        pnl_Download.Visible = True

        lblSingleProgress.Text = Language.GetString("Message.Upgrading")

        ' The bar counts staged zips, and each applied zip advances it by one, capped at Maximum.
        Dim FileCount As Integer = My.Computer.FileSystem.GetFiles(m_LocalUpdatePath, FileIO.SearchOption.SearchTopLevelOnly, "*.zip").Count

        pgbSingle.Maximum = FileCount

        ' Matches by name without extension, case-insensitively, and waits up to 10 seconds for
        ' each killed process to exit. InvalidOperationException covers a process that has already
        ' ended.
        For Each p As Process In Process.GetProcesses
            Try
                If p.ProcessName.ToLower = IO.Path.GetFileNameWithoutExtension(GetMainApp).ToLower OrElse p.ProcessName.ToLower = "phonedaemon" Then
                    p.Kill()
                    p.WaitForExit(10000)
                End If
            Catch ex As InvalidOperationException
                '进程已经退出
            End Try
        Next

        Dim IPhone1x As String = Folder.AppFolder & "iPhone Pc Suite.exe"

        If My.Computer.FileSystem.FileExists(IPhone1x) Then
            ' Only an install whose four-field file version starts with "1." is backed up and
            ' cleared before extraction.
            If GetVersion(IPhone1x, 4).StartsWith("1.") Then

                ' Timer counts seconds since midnight. The loop pauses about two seconds while
                ' still pumping window messages before touching any files.
                Dim st As Double = Timer

                Do
                    My.Application.DoEvents()
                    Threading.Thread.Sleep(50)
                Loop While Timer - st <= 2

                ' The backup folder and the "updater" folder are left out of both copying and
                ' deleting. This keeps the backup itself and the staged zips and file list.
                Dim Ver1xBackupPath As String = Folder.AppFolder & "iPhone PC Suite 1.x"

                For Each subdir As String In My.Computer.FileSystem.GetDirectories(Folder.AppFolder)
                    If subdir.ToLower <> Ver1xBackupPath.ToLower AndAlso IO.Path.GetFileName(subdir).ToLower <> "updater" Then
                        Try
                            lblSingleProgress.Text = Language.GetString("Message.BackupV1") & IO.Path.GetFileName(subdir)
                            Application.DoEvents()
                            My.Computer.FileSystem.CopyDirectory(subdir, Ver1xBackupPath & "\" & IO.Path.GetFileName(subdir), True)
                        Catch ex As Exception
                            Debug.Print(ex.Message)
                        End Try
                    End If
                Next

                ' Every top-level file is copied except the running updater executable. Copy
                ' failures are only printed, so the backup can be partial.
                For Each file As String In My.Computer.FileSystem.GetFiles(Folder.AppFolder)
                    If Not file.ToLower.EndsWith("autoupgrade.exe") Then
                        Try
                            lblSingleProgress.Text = Language.GetString("Message.BackupV1") & IO.Path.GetFileName(file)
                            Application.DoEvents()
                            My.Computer.FileSystem.CopyFile(file, Ver1xBackupPath & "\" & IO.Path.GetFileName(file), True)
                        Catch ex As Exception
                            Debug.Print(ex.Message)
                        End Try
                    End If
                Next

                ' Deletion runs after the whole copy. A locked folder or file is only printed and
                ' stays in place.
                For Each subdir As String In My.Computer.FileSystem.GetDirectories(Folder.AppFolder)
                    If subdir.ToLower <> Ver1xBackupPath.ToLower AndAlso IO.Path.GetFileName(subdir).ToLower <> "updater" Then
                        Try
                            System.IO.Directory.Delete(subdir, True)
                        Catch ex As Exception
                            Debug.Print(ex.Message)
                        End Try
                    End If
                Next

                ' Besides the updater, the zip library DLL is kept, because unzip below needs it
                ' to extract the packages.
                For Each file As String In My.Computer.FileSystem.GetFiles(Folder.AppFolder)
                    If Not file.ToLower.EndsWith("autoupgrade.exe") AndAlso Not file.ToLower.EndsWith("icsharpcode.sharpziplib.dll") Then
                        Try
                            My.Computer.FileSystem.DeleteFile(file)
                        Catch ex As Exception
                            Debug.Print(ex.Message)
                        End Try
                    End If
                Next

                ' A modal warning shown once the old install has been cleared.
                Dim frmWarning As New WarningForm

                frmWarning.ShowDialog()

            End If
        End If

        Dim strLocalPath As String
        Dim strLocalHash As String
        Dim strLocalZipHash As String
        Dim strPcUrl As String
        Dim strSectionPath As String
        Dim strLocalZipPath As String
        Dim blnNeedReboot As Boolean = False
        Dim strHistoryFileName As String = ""

        ' Section names come back separated by null characters. Blank entries, such as a trailing
        ' one, fail the Trim length test and are skipped. Only sections whose zip is actually
        ' staged are applied.
        If My.Computer.FileSystem.FileExists(m_LocalUpgradeFileList) Then
            Dim aryPath() As String = IniClass.GetIniAllSection(m_LocalUpgradeFileList).Split(vbNullChar)
            For Each ssection As String In aryPath
                If ssection.Trim.Length > 0 Then
                    strLocalPath = IniClass.GetIniSectionKey(ssection, "Path", m_LocalUpgradeFileList)
                    strLocalHash = IniClass.GetIniSectionKey(ssection, "Hash", m_LocalUpgradeFileList)
                    strLocalZipHash = IniClass.GetIniSectionKey(ssection, "zipHash", m_LocalUpgradeFileList)
                    strPcUrl = IniClass.GetIniSectionKey(ssection, "PkgUrl", m_LocalUpgradeFileList)

                    ' Joins the program folder and the section, collapsing any doubled backslash
                    ' at the seam.
                    strSectionPath = Replace(Folder.AppFolder & ssection, "\\", "\")

                    strLocalZipPath = m_LocalUpdatePath & ssection.Replace("\", ".") & ".zip"

                    If My.Computer.FileSystem.FileExists(strLocalZipPath) Then
                        If pgbSingle.Value < pgbSingle.Maximum Then pgbSingle.Value += 1
                        ' Resets attributes such as read-only so extraction can overwrite the
                        ' file. Any failure is ignored.
                        If IO.File.Exists(strSectionPath) Then
                            Try
                                Dim fi As New System.IO.FileInfo(strSectionPath)
                                fi.Attributes = IO.FileAttributes.Normal
                            Catch ex As Exception

                            End Try
                        End If
                        ' Settings.ini is never overwritten. Its zip is extracted to the temp
                        ' folder, and only Upgrade/URL is copied into the local file, which keeps
                        ' every other local setting.
                        If strSectionPath.ToLower.Trim.EndsWith("settings.ini") Then
                            unzip(strLocalZipPath, Folder.TempFolder)
                            IniClass.SetIniSectionKey("Upgrade", "URL", IniClass.GetIniSectionKey("Upgrade", "URL", Folder.TempFolder & "settings.ini"), strSectionPath)
                        Else
                            ' Extracts into the target's folder, so the zip's entry names decide
                            ' the final file names and subfolders.
                            unzip(strLocalZipPath, IO.Path.GetDirectoryName(strSectionPath).TrimEnd("\"c) & "\")

                            ' Remembers the last history file applied, so it can be shown before
                            ' relaunch.
                            If strSectionPath.ToLower.Trim.EndsWith("history.rtf") OrElse _
                                strSectionPath.ToLower.Trim.EndsWith("history.txt") OrElse _
                                strSectionPath.ToLower.Trim.EndsWith("history.htm") OrElse _
                                    strSectionPath.ToLower.Trim.EndsWith("history.html") Then
                                strHistoryFileName = strSectionPath
                            End If

                            ' Replacing the updater or either listed DLL makes LastUpgrade be
                            ' written as "0". Any positive descriptor LastDate then exceeds it, so
                            ' the next network check downloads again.
                            If IO.Path.GetFileName(strSectionPath).ToLower.Trim = "autoupgrade.exe" OrElse _
                                IO.Path.GetFileName(strSectionPath).ToLower.Trim = "privizo.dll" OrElse _
                                IO.Path.GetFileName(strSectionPath).ToLower.Trim = "privizo64.dll" Then
                                blnNeedReboot = True
                            End If
                        End If

                        ' The zip is removed only when the target exists after extraction.
                        ' Otherwise it stays staged for the next run.
                        If My.Computer.FileSystem.FileExists(strSectionPath) Then My.Computer.FileSystem.DeleteFile(strLocalZipPath)
                    End If
                End If
            Next
        End If

        '状态改为可以关闭了
        mblnCanClose = True

        ' With the list gone, CheckLocalUpdate on the next start fails its section checks and only
        ' offers an update if the updater or DLL zip is still staged.
        If My.Computer.FileSystem.FileExists(m_LocalUpgradeFileList) Then My.Computer.FileSystem.DeleteFile(m_LocalUpgradeFileList)

        ' Stores the descriptor's LastDate, which CheckNetUpdate compares numerically on later
        ' runs.
        If My.Computer.FileSystem.FileExists(m_LocalUpgradeUrl) Then
            Dim LatestDate As String = IniClass.GetIniSectionKey("Update", "LastDate", m_LocalUpgradeUrl)

            IniClass.SetIniSectionKey("Upgrade", "LastUpgrade", IIf(blnNeedReboot, "0", LatestDate), m_IniFile)
        End If

        ' Adds a per-user logon entry that starts the main application with "/start".
        If My.Computer.FileSystem.FileExists(InAppFolder("iphone pc suite.exe")) Then
            Dim rkRun As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Run")

            rkRun.SetValue("iPhone PC Suite", InAppFolder("iPhone PC Suite.exe") & " /start")
        End If

        ' Marks the launcher and the main application to run elevated only when the OS full name
        ' contains "vista" after its first character.
        If My.Computer.FileSystem.FileExists(m_Launcher) AndAlso My.Computer.Info.OSFullName.ToLower.IndexOf("vista") > 0 Then
            Me.SetRunAsAdmin(m_Launcher)
        End If

        If My.Computer.FileSystem.FileExists(Me.GetMainApp) AndAlso My.Computer.Info.OSFullName.ToLower.IndexOf("vista") > 0 Then
            Me.SetRunAsAdmin(Me.GetMainApp)
        End If

        If My.Computer.FileSystem.FileExists(Folder.AppFolder & "PkgInstaller.exe") Then Process.Start(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PkgInstaller.exe"), "/register")

        ' Hidden first, so only the history dialog is visible.
        Me.Hide()

        If strHistoryFileName.Length > 0 AndAlso My.Computer.FileSystem.FileExists(strHistoryFileName) Then
            Dim frmHistory As New HistoryForm
            frmHistory.LoadHistory(strHistoryFileName)
            frmHistory.ShowDialog()
        End If

        ' Runs after extraction, so a launcher that was just installed is already on disk when
        ' shortcuts are retargeted.
        ClearUpgrade()

        ' The launcher is preferred; the main application is started only when no launcher exists.
        If My.Computer.FileSystem.FileExists(m_Launcher) Then
            Process.Start(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, IO.Path.GetFileName(m_Launcher)))
        ElseIf My.Computer.FileSystem.FileExists(Me.GetMainApp) Then
            Process.Start(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, IO.Path.GetFileName(Me.GetMainApp)))
        End If

        ' Succeeds because mblnCanClose was set True after extraction.
        Me.Close()
    End Sub

    ''' <summary>
    ''' When the legacy executable exists, retargets matching shortcuts on the all-users desktop
    ''' (top level only) and in all-users Start Menu programs (recursively) to Launcher.exe. Which
    ''' suffixes match depends on which main application GetMainApp finds. The legacy file is then
    ''' deleted if Launcher.exe exists, or renamed to it. Any exception, such as a missing registry
    ''' value or denied access, ends the whole step silently.
    ''' </summary>
    Private Sub ClearUpgrade()
        Try
            Dim PcSuite As String = Folder.AppFolder & "91Mobile.exe"
            Dim Launcher As String = Folder.AppFolder & "Launcher.exe"
            Dim localdesktop As String = ""
            Dim commonPrograms As String = ""

            ' The shell folder key is opened for writing, though only two values are read from it.
            Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", True)
            localdesktop = reg.GetValue("Common Desktop")
            commonPrograms = reg.GetValue("Common Programs")

            If My.Computer.FileSystem.FileExists(PcSuite) Then
                If Me.GetMainApp.ToLower.EndsWith("iphone pc suite.exe") Then
                    For Each shortcutpath As String In My.Computer.FileSystem.GetFiles(localdesktop, FileIO.SearchOption.SearchTopLevelOnly, "*.lnk")
                        If shortcutpath.ToLower.EndsWith("for iphone.lnk") Then
                            ' Loads the existing shortcut, points it at the launcher path and
                            ' saves it in place.
                            Dim s As New WshShortcut

                            s.Create(shortcutpath)
                            s.TargetPath = Launcher
                            s.Save()
                        End If
                    Next

                    For Each shortcutpath As String In My.Computer.FileSystem.GetFiles(commonPrograms, FileIO.SearchOption.SearchAllSubDirectories, "*.lnk")
                        If shortcutpath.ToLower.EndsWith("for iphone.lnk") Then
                            Dim s As New WshShortcut

                            s.Create(shortcutpath)
                            s.TargetPath = Launcher
                            s.Save()
                        End If
                    Next
                ElseIf Me.GetMainApp.ToLower.EndsWith("panda pc suite.exe") Then
                    ' The other main application uses two different shortcut suffixes; the
                    ' retargeting is the same as above.
                    For Each shortcutpath As String In My.Computer.FileSystem.GetFiles(localdesktop, FileIO.SearchOption.SearchTopLevelOnly, "*.lnk")
                        If shortcutpath.ToLower.EndsWith("for wm.lnk") OrElse shortcutpath.ToLower.EndsWith("for mobile&symbian.lnk") Then
                            Dim s As New WshShortcut

                            s.Create(shortcutpath)
                            s.TargetPath = Launcher
                            s.Save()
                        End If
                    Next

                    For Each shortcutpath As String In My.Computer.FileSystem.GetFiles(commonPrograms, FileIO.SearchOption.SearchAllSubDirectories, "*.lnk")
                        If shortcutpath.ToLower.EndsWith("for wm.lnk") OrElse shortcutpath.ToLower.EndsWith("for mobile&symbian.lnk") Then
                            Dim s As New WshShortcut

                            s.Create(shortcutpath)
                            s.TargetPath = Launcher
                            s.Save()
                        End If
                    Next
                End If

                ' Renaming covers installs where the launcher has not yet been placed, so a
                ' launcher file exists afterwards in both branches.
                If System.IO.File.Exists(Launcher) Then
                    My.Computer.FileSystem.DeleteFile(PcSuite)
                Else
                    My.Computer.FileSystem.RenameFile(PcSuite, "Launcher.exe")
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Tries the staged files first. Only if no offer results is the network checked, and
    ''' CheckNetUpdate itself ends by running CheckLocalUpdate again. When neither yields an offer,
    ''' the gate is opened and the form closes.
    ''' </summary>
    Private Sub CheckUpdate()
        pnl_Update.Visible = False

        pnl_Download.Visible = True

        lblSingleProgress.Text = Language.GetString("Message.CheckPack")

        ' Lets the label repaint before the checks block the UI thread.
        Application.DoEvents()

        If Not Me.CheckLocalUpdate() Then
            If Not Me.CheckNetUpdate() Then
                '状态改为可以关闭了
                mblnCanClose = True
                Me.Close()
            End If
        End If

        lblSingleProgress.Text = ""
    End Sub

    ''' <summary>
    ''' Returns True and shows the offer panel only when the staged set passes the checks and at
    ''' least one zip is staged. The first failing section stops the loop, and a False result
    ''' deletes the list so it is fetched fresh next time.
    ''' </summary>
    Private Function CheckLocalUpdate() As Boolean
        Dim blnCheckSuccess As Boolean = True

        If My.Computer.FileSystem.FileExists(m_LocalUpgradeFileList) Then
            Dim aryPath() As String = IniClass.GetIniAllSection(m_LocalUpgradeFileList).Split(vbNullChar)
            Dim Current As Integer = 0
            For Each ssection As String In aryPath
                Current += 1
                lblSingleProgress.Text = String.Format(Language.GetString("Message.Checking"), ssection)
                ' Balloon percentage is Current over the split array length. For example, 3 of 12
                ' entries shows "25%".
                NotifyIcon1.ShowBalloonTip(1500, "", Language.GetString("Message.CheckUpgrade") & Format(Current / aryPath.Length, "0%"), ToolTipIcon.Info)
                My.Application.DoEvents()
                If ssection.Trim.Length > 0 Then
                    Dim strLocalPath As String = IniClass.GetIniSectionKey(ssection, "Path", m_LocalUpgradeFileList)
                    Dim strLocalHash As String = IniClass.GetIniSectionKey(ssection, "Hash", m_LocalUpgradeFileList)
                    Dim strLocalZipHash As String = IniClass.GetIniSectionKey(ssection, "zipHash", m_LocalUpgradeFileList)
                    Dim strPcUrl As String = IniClass.GetIniSectionKey(ssection, "PkgUrl", m_LocalUpgradeFileList)

                    Dim strSectionPath As String = Replace(Folder.AppFolder & ssection, "\\", "\")

                    Dim strLocalZipPath As String = m_LocalUpdatePath & ssection.Replace("\", ".") & ".zip"

                    ' The updater's own entry is not checked here; its staged zip is handled after
                    ' the loop.
                    If Not strSectionPath.ToLower.EndsWith("autoupgrade.exe") Then
                        ' A section fails if neither the file nor its zip exists (tolerated in
                        ' lite mode), if the installed file differs from Hash and no zip is
                        ' staged, or if a staged zip differs from zipHash.
                        If Not My.Computer.FileSystem.FileExists(strSectionPath) AndAlso Not My.Computer.FileSystem.FileExists(strLocalZipPath) AndAlso Not Me.m_blnLiteVersion Then
                            blnCheckSuccess = False
                            Exit For
                        ElseIf My.Computer.FileSystem.FileExists(strSectionPath) AndAlso Me.GetHash(strSectionPath) <> strLocalHash AndAlso Not My.Computer.FileSystem.FileExists(strLocalZipPath) Then
                            blnCheckSuccess = False
                            Exit For
                        ElseIf My.Computer.FileSystem.FileExists(strLocalZipPath) AndAlso Me.GetHash(strLocalZipPath) <> strLocalZipHash Then
                            blnCheckSuccess = False
                            Exit For
                        End If
                    End If
                End If
            Next
        Else
            blnCheckSuccess = False
        End If

        Dim intFileCount As Integer = My.Computer.FileSystem.GetFiles(m_LocalUpdatePath, FileIO.SearchOption.SearchTopLevelOnly, "*.zip").Count

        ' A staged updater or DLL zip forces success, even when the list is missing or a section
        ' failed.
        If My.Computer.FileSystem.FileExists(Me.m_LocalUpdatePath & "Updater.AutoUpgrade.exe.zip") OrElse _
            My.Computer.FileSystem.FileExists(Me.m_LocalUpdatePath & "PriviZo.dll.zip") Then
            blnCheckSuccess = True
        End If

        ' A lone staged Settings.ini.zip is not offered. With one zip of that name the result
        ' becomes False and the list is deleted.
        If blnCheckSuccess AndAlso intFileCount = 1 AndAlso _
            My.Computer.FileSystem.FileExists(Me.m_LocalUpdatePath & "Settings.ini.zip") Then
            blnCheckSuccess = False
        End If

        If blnCheckSuccess AndAlso intFileCount > 0 Then
            pnl_Update.Visible = True

            Dim strVer As String = ""

            If My.Computer.FileSystem.FileExists(GetMainApp) Then
                ' Shows a three-field version, or a "not installed" text when GetMainApp finds no
                ' file.
                strVer = GetVersion(GetMainApp, 3)
            End If

            lbl_LocalUpdate.Text = String.Format(Language.GetString("Message.UpdateFiles"), intFileCount)

            NotifyIcon1.ShowBalloonTip(1500, "", lbl_LocalUpdate.Text, ToolTipIcon.Info)

            lbl_LocalUpdate.Text &= vbCrLf & vbCrLf
            If strVer.Length > 0 Then
                lbl_LocalUpdate.Text &= Language.GetString("Message.CurrentVersion") & strVer
            Else
                lbl_LocalUpdate.Text &= Language.GetString("Message.NoSetupPcSuite")
            End If

            btn_UpdateNow.Visible = True
            btn_CodesUpdateNow.Visible = False

            Me.WindowState = FormWindowState.Normal

            Me.Visible = True

            Me.Show()

            ' While the offer is shown, closing the window only minimizes it to the tray.
            mblnCanClose = False

            Return True
        Else
            If My.Computer.FileSystem.FileExists(m_LocalUpgradeFileList) Then
                Try
                    My.Computer.FileSystem.DeleteFile(m_LocalUpgradeFileList)
                Catch ex As Exception

                End Try
            End If

            Return False
        End If
    End Function

    ''' <summary>
    ''' Downloads the update descriptor and decides whether an upgrade is due. It then fetches the
    ''' file list, the updater package and each other package, and finally returns
    ''' CheckLocalUpdate's verdict on what was staged. It returns False without network, without a
    ''' descriptor, or when no upgrade is due.
    ''' </summary>
    Private Function CheckNetUpdate() As Boolean
        Dim blnNeedUpgrade As Boolean = False

        If My.Computer.Network.IsAvailable Then
            lblSingleProgress.Text = Language.GetString("Message.SearchService")

            Dim blnNeedDowload As Boolean = False

            PingUrl(m_UpgradeUrl)
            ' The one-argument overload returns a local path, which the next line checks for
            ' existence.
            m_LocalUpgradeUrl = httpClass.DownLoadFile(m_UpgradeUrl)

            If My.Computer.FileSystem.FileExists(m_LocalUpgradeUrl) Then
                Dim strVersion As String = IniClass.GetIniSectionKey("Update", "Version", m_LocalUpgradeUrl)
                Dim LatestDate As String = IniClass.GetIniSectionKey("Update", "LastDate", m_LocalUpgradeUrl)
                Dim strPakUrl As String = IniClass.GetIniSectionKey("Update", "PkgUrl", m_LocalUpgradeUrl)
                ' Starts True, so when no main application is installed any descriptor with a
                ' PkgUrl leads to a download.
                Dim blnForceUpgrade As Boolean = True

                m_PcSuite = GetMainApp()

                If My.Computer.FileSystem.FileExists(GetMainApp) Then
                    Dim Ver1() As String = GetVersion(GetMainApp, 4).Split(".")
                    Dim ver2() As String = strVersion.Split(".")
                    Dim verCount As Integer = 0

                    blnForceUpgrade = False

                    If Ver1.Length > 0 AndAlso ver2.Length > 0 Then
                        verCount = IIf(Ver1.Length > ver2.Length, ver2.Length, Ver1.Length)
                        For i As Short = 0 To verCount - 1
                            If Val(Ver1(i)) < Val(ver2(i)) Then
                                blnForceUpgrade = True
                                Exit For
                            ElseIf Val(Ver1(i)) > Val(ver2(i)) Then
                                blnForceUpgrade = False
                                Exit For
                            End If
                        Next
                    End If

                    Dim strLastUpgradeDate As String = IniClass.GetIniSectionKey("Upgrade", "LastUpgrade", m_IniFile)

                    ' This overrides the loop. A descriptor version equal to or newer than the
                    ' installed three-field version, with LastDate numerically above the stored
                    ' LastUpgrade, gives True; an older descriptor gives False. The "0" prefix
                    ' turns empty strings into 0. For example, descriptor "3.0" against installed
                    ' "3.0.1" compares equal over two fields and takes the date test.
                    If CompareVersion(strVersion, GetVersion(GetMainApp, 3)) >= 0 AndAlso CLng("0" & LatestDate) > CLng("0" & strLastUpgradeDate) Then
                        blnForceUpgrade = True
                    ElseIf CompareVersion(strVersion, GetVersion(GetMainApp, 3)) < 0 Then
                        blnForceUpgrade = False
                    End If

                End If

                If strPakUrl.Length > 0 AndAlso blnForceUpgrade Then

                    NotifyIcon1.ShowBalloonTip(1500, "", Language.GetString("Message.NewestVersion") & strVersion, ToolTipIcon.Info)

                    lblSingleProgress.Text = Language.GetString("Message.DownloadList")

                    NotifyIcon1.ShowBalloonTip(1500, "", Language.GetString("Message.DownloadList"), ToolTipIcon.Info)

                    My.Application.DoEvents()

                    If Not My.Computer.FileSystem.DirectoryExists(m_LocalUpdatePath) Then
                        My.Computer.FileSystem.CreateDirectory(m_LocalUpdatePath)
                    End If

                    ' The downloaded list replaces any local copy before the packages are checked
                    ' against it.
                    If httpClass.DownLoadFile(strPakUrl, m_LocalUpgradeFileList) Then
                        ' The updater is fetched first. The rest runs only if the call succeeds
                        ' and no updater zip is staged, meaning the running updater already
                        ' matches. Otherwise CheckLocalUpdate below sees that zip and offers it
                        ' alone.
                        Dim blnSuccessed As Boolean = Me.DownLoadPkg("Updater\AutoUpgrade.exe", False) And Not My.Computer.FileSystem.FileExists(Me.m_LocalUpdatePath & "Updater.AutoUpgrade.exe.zip")

                        If blnSuccessed Then
                            Dim aryPath() As String = IniClass.GetIniAllSection(m_LocalUpgradeFileList).Split(vbNullChar)
                            Dim Current As Integer = 0
                            Dim IPhonePcSuite As String = Folder.AppFolder & "iPhone Pc Suite.exe"
                            Dim blnNeedRegister As Boolean = False

                            ' A 1.x install gets every package regardless of hashes, because
                            ' btn_UpdateNow clears the existing files before extracting.
                            If My.Computer.FileSystem.FileExists(IPhonePcSuite) AndAlso GetVersion(IPhonePcSuite, 4).StartsWith("1.") Then
                                blnNeedRegister = True
                            End If

                            For Each section As String In aryPath
                                Current += 1
                                lblSingleProgress.Text = String.Format(Language.GetString("Message.DownloadFiles") & Format(Current / aryPath.Length, "0%"), section)
                                NotifyIcon1.ShowBalloonTip(1500, "", lblSingleProgress.Text, ToolTipIcon.Info)
                                My.Application.DoEvents()
                                If section.Trim.Length > 0 Then
                                    Dim blnAllowUpgrade As Boolean = True

                                    ' In lite mode, a section under one of those folders is
                                    ' skipped unless its file is already installed.
                                    If Me.m_blnLiteVersion AndAlso Me.aryNotMustUpgradeDirs.Length > 0 Then
                                        For Each dirs As String In Me.aryNotMustUpgradeDirs
                                            dirs &= "\"
                                            If section.StartsWith(dirs) Then
                                                Dim strFilePath As String = Folder.AppFolder & section
                                                If Not My.Computer.FileSystem.FileExists(strFilePath) Then
                                                    blnAllowUpgrade = False
                                                End If
                                            End If
                                        Next
                                    End If
                                    If Not blnAllowUpgrade OrElse mblnClosing Then Continue For

                                    Dim Counts As Integer = 0
                                    ' DownLoadPkg is evaluated before the counter, so a package
                                    ' that keeps failing is attempted up to 12 times (Counts 0
                                    ' through 11). A close in progress stops the retries.
                                    Do While Not Me.DownLoadPkg(section, blnNeedRegister) AndAlso Counts <= 10 AndAlso Not mblnClosing
                                        Counts += 1
                                        Application.DoEvents()
                                    Loop
                                End If
                            Next
                        End If
                    End If

                    ' Whatever was downloaded, the offer depends on CheckLocalUpdate, which may
                    ' also delete the list if a hash is off.
                    blnNeedUpgrade = Me.CheckLocalUpdate
                End If

            End If
        End If

        Return blnNeedUpgrade
    End Function

    ''' <summary>
    ''' Returns True when the section needs nothing, or when a fresh download's zip matches zipHash.
    ''' It returns False for a blank section name or a failed download.
    ''' </summary>
    Private Function DownLoadPkg(ByVal sectionName As String, ByVal alwaysNeedDown As Boolean) As Boolean
        Dim blnResult As Boolean = False
        Dim strLocalPath As String
        Dim strLocalHash As String
        Dim strLocalZipHash As String
        Dim strPcUrl As String
        Dim strSectionPath As String
        Dim strLocalZipPath As String
        Dim blnDowanload As Boolean

        If sectionName.Trim.Length > 0 Then

            strLocalPath = IniClass.GetIniSectionKey(sectionName, "Path", m_LocalUpgradeFileList)
            strLocalHash = IniClass.GetIniSectionKey(sectionName, "Hash", m_LocalUpgradeFileList)
            strLocalZipHash = IniClass.GetIniSectionKey(sectionName, "zipHash", m_LocalUpgradeFileList)
            strPcUrl = IniClass.GetIniSectionKey(sectionName, "PkgUrl", m_LocalUpgradeFileList)

            strSectionPath = Replace(Folder.AppFolder & sectionName, "\\", "\")

            strLocalZipPath = m_LocalUpdatePath & sectionName.Replace("\", ".") & ".zip"

            ' The updater entry is compared with the running executable in the program root, not
            ' with a copy under Updater.
            If sectionName.ToLower = "updater\autoupgrade.exe" Then strSectionPath = Folder.AppFolder & "AutoUpgrade.exe"

            blnDowanload = True

            ' Skips the download when the installed file matches Hash or a staged zip matches
            ' zipHash. A staged zip that does not match is deleted first. With alwaysNeedDown
            ' True, both checks are bypassed.
            If Not alwaysNeedDown Then
                If My.Computer.FileSystem.FileExists(strSectionPath) AndAlso Me.GetHash(strSectionPath) = strLocalHash Then
                    blnDowanload = False
                End If

                If My.Computer.FileSystem.FileExists(strLocalZipPath) AndAlso blnDowanload Then
                    If Me.GetHash(strLocalZipPath) = strLocalZipHash Then
                        blnDowanload = False
                    Else
                        Try
                            My.Computer.FileSystem.DeleteFile(strLocalZipPath)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If

            If blnDowanload Then
                Dim strFileName As String = IO.Path.GetFileName(strLocalZipPath)
                ' Downloads to a ".tmp" name, so a partial file never carries the zip name that
                ' CheckLocalUpdate looks for. The progress bar is passed in for the transfer.
                Dim strTempFile As String = strLocalZipPath & ".tmp"

                If httpClass.DownLoadFile(strPcUrl, strTempFile, pgbSingle, False) AndAlso Not mblnClosing Then
                    ' Removes any older zip first, because renaming onto an existing name fails.
                    If My.Computer.FileSystem.FileExists(m_LocalUpdatePath & strFileName) Then
                        My.Computer.FileSystem.DeleteFile(m_LocalUpdatePath & strFileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    End If

                    Try
                        My.Computer.FileSystem.RenameFile(strTempFile, strFileName)
                    Catch ex As Exception
                        '文件使用中无法改变文件名
                    End Try

                    ' The result is the hash of the renamed zip compared with zipHash from the
                    ' list.
                    blnResult = Me.GetHash(strLocalZipPath) = strLocalZipHash
                Else
                    blnResult = False
                End If
            Else
                blnResult = True '文件都是最新的，无需下载
            End If
        End If

        Return blnResult
    End Function

    ''' <summary>
    ''' Lookup order: two known executable names in the program folder, the MainApp setting relative
    ''' to the folder, MainApp as given, and finally the first known name even if it is absent.
    ''' </summary>
    Private Function GetMainApp() As String
        Dim PcSuite As String

        PcSuite = InAppFolder("iphone pc suite.exe")

        If Not My.Computer.FileSystem.FileExists(PcSuite) Then
            PcSuite = InAppFolder("panda pc suite.exe")

            If Not My.Computer.FileSystem.FileExists(PcSuite) Then
                PcSuite = Folder.AppFolder & IniClass.GetIniSectionKey("Upgrade", "MainApp", m_IniFile).Trim
                If PcSuite.Length = 0 OrElse Not My.Computer.FileSystem.FileExists(PcSuite) Then
                    PcSuite = IniClass.GetIniSectionKey("Upgrade", "MainApp", m_IniFile).Trim
                    If Not My.Computer.FileSystem.FileExists(PcSuite) Then
                        PcSuite = InAppFolder("iphone pc suite.exe")
                    End If
                End If
            End If
        End If

        Return PcSuite
    End Function

    ''' <summary>
    ''' The file of this name in the program folder, whatever the case of its name; the name as
    ''' given where none is there.
    ''' </summary>
    Private Function InAppFolder(ByVal name As String) As String
        For Each file As String In IO.Directory.GetFiles(Folder.AppFolder)
            If String.Compare(IO.Path.GetFileName(file), name, True) = 0 Then Return Folder.AppFolder & IO.Path.GetFileName(file)
        Next
        Return Folder.AppFolder & name
    End Function

    ''' <summary>
    ''' True if any argument equals cmd after trimming, ignoring case.
    ''' </summary>
    Private Function CheckCmd(ByVal cmd As String) As Boolean
        Dim bln As Boolean = False

        For Each i As String In My.Application.CommandLineArgs
            If i.Trim.ToLower = cmd.Trim.ToLower Then
                bln = True
            End If
        Next

        Return bln
    End Function

    Private Function GetVersion(ByVal file As String, Optional ByVal fieldcount As Integer = 3) As String
        Dim str As String = ""

        If My.Computer.FileSystem.FileExists(file) Then
            Dim fields() As String = FileVersionInfo.GetVersionInfo(file).FileVersion.Split(".")
            str = String.Join(".", fields, 0, Math.Min(fieldcount, fields.Length))
        End If

        Return str
    End Function

    ''' <summary>
    ''' Compares two versions field by field as numbers, over the fields both have.
    ''' </summary>
    Private Function CompareVersion(ByVal version1 As String, ByVal version2 As String) As Integer
        Dim fields1() As String = version1.Split(".")
        Dim fields2() As String = version2.Split(".")

        For i As Integer = 0 To Math.Min(fields1.Length, fields2.Length) - 1
            ' Returns -1, 0 or 1. Extra fields are ignored, so "2.0" against "2.0.5" gives 0, and
            ' Val turns non-numeric fields into 0.
            If Val(fields1(i)) <> Val(fields2(i)) Then Return Math.Sign(Val(fields1(i)) - Val(fields2(i)))
        Next

        Return 0
    End Function

    ''' <summary>
    ''' Returns the elapsed seconds measured with Timer, or 9999 if the request throws anything
    ''' other than the WebException handled inside.
    ''' </summary>
    Private Function PingUrl(ByVal url As String) As Integer
        Dim NeedTime As Integer = 9999

        Try
            Dim StartTime As Double = Timer

            UrlExistsUsingHttpWebRequest(url)
            NeedTime = Val(Timer - StartTime)
        Catch ex As Exception
            NeedTime = 9999
        End Try

        Return NeedTime
    End Function

    ''' <summary>
    ''' Sends a HEAD request that follows redirects and has a one-second timeout. It returns True
    ''' only for status 200; other statuses that raise WebException give False.
    ''' </summary>
    Private Function UrlExistsUsingHttpWebRequest(ByVal url As String) As Boolean
        Dim returnValue As Boolean = False
        Try
            Dim uwebrequest As HttpWebRequest = HttpWebRequest.Create(url)
            uwebrequest.Method = "HEAD"
            uwebrequest.AllowAutoRedirect = True
            uwebrequest.Timeout = 1000
            Dim uwebresponce As HttpWebResponse = uwebrequest.GetResponse

            returnValue = uwebresponce.StatusCode = HttpStatusCode.OK
            uwebresponce.Close()
        Catch ex As WebException
            returnValue = False
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' MD5 of the whole file as Base64, 24 characters for the 16-byte digest. This is the form
    ''' compared with Hash and zipHash. It throws if the file cannot be opened.
    ''' </summary>
    Public Function GetHash(ByVal filePath As String) As String
        Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read)

            '使用FileStrem计算MD5散列值    

            Dim md5Provider As New MD5CryptoServiceProvider

            Dim bt As Byte() = md5Provider.ComputeHash(fs)

            '这里用convert将计算好的hash转为string，一般为Base64编码

            Return Convert.ToBase64String(bt)
        End Using
    End Function

#Region "Unzip My File"
    ''' <summary>
    ''' Reads entries sequentially into unzipTo. Directory-only entries (empty file name) are
    ''' skipped. An entry whose resolved path falls outside the base folder is also skipped. Each
    ''' file is streamed in 2 KB chunks, and an exception on one entry ends only that entry.
    ''' </summary>
    Private Sub unzip(ByVal zipfile As String, ByVal unzipTo As String)
        Dim s As New ZipInputStream(File.OpenRead(zipfile))
        Dim entry As ZipEntry
        ' Normalizes the target to a full path ending in a separator, so the prefix test below
        ' matches whole folder names.
        Dim baseFolder As String = Path.GetFullPath(If(String.IsNullOrEmpty(unzipTo), ".", unzipTo))
        If Not baseFolder.EndsWith(Path.DirectorySeparatorChar) Then baseFolder &= Path.DirectorySeparatorChar
        While True
            entry = s.GetNextEntry()
            If Not entry Is Nothing Then

                ' GetDirectoryName of "C:\App\Dlls\" is "C:\App\Dlls", and the next lines restore
                ' the trailing backslash.
                Dim directoryName As String = Path.GetDirectoryName(unzipTo)
                Dim fileName As String = Path.GetFileName(entry.Name)
                If directoryName = Nothing Then
                    directoryName = unzipTo
                End If
                directoryName = directoryName & IIf(directoryName.EndsWith("\"), "", "\")

                '这里显示正在解压的文件
                lblSingleProgress.Text = Language.GetString("Label.Upgrade") & fileName
                Application.DoEvents()

                If (fileName <> String.Empty) Then
                    Try
                        ' Entry names use forward slashes, which are converted before resolving.
                        ' The prefix comparison ignores case.
                        Dim targetFile As String = Path.GetFullPath(Path.Combine(baseFolder, entry.Name.Replace("/", "\")))
                        If Not targetFile.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase) Then
                            Continue While
                        End If

                        ' Builds the entry's folder. For example, "C:\App\Dlls\" plus "sub/x.dll"
                        ' gives "C:\App\Dlls\sub\x.dll", which is cut at the last backslash to
                        ' "C:\App\Dlls\sub\". That folder is created if missing.
                        directoryName &= entry.Name
                        directoryName = directoryName.Replace("/", "\")
                        directoryName = Strings.Left(directoryName, InStrRev(directoryName, "\"))
                        If Not My.Computer.FileSystem.DirectoryExists(directoryName) Then
                            My.Computer.FileSystem.CreateDirectory(directoryName)
                        End If

                        Dim bytLen As Integer
                        Dim bytes(2047) As Byte


                        ' File.Create overwrites any existing file at the target.
                        Dim sw As FileStream = File.Create(targetFile)
                        bytLen = 2048
                        While True
                            bytLen = s.Read(bytes, 0, bytes.Length)
                            If bytLen > 0 Then
                                sw.Write(bytes, 0, bytLen)
                            Else
                                Exit While
                            End If
                        End While
                        sw.Close()
                    Catch ex As Exception

                    End Try

                End If
            End If
            ' GetNextEntry returns Nothing after the last entry, which ends the loop.
            If entry Is Nothing Then
                Exit While
            End If
        End While

        lblSingleProgress.Text = ""
        Application.DoEvents()
        s.Close()

    End Sub
#End Region

    ''' <summary>
    ''' Writes the executable path as a value name under the per-user AppCompatFlags Layers key,
    ''' with data "RUNASADMIN", which Windows reads to request elevation. A missing key or denied
    ''' access is ignored.
    ''' </summary>
    Private Sub SetRunAsAdmin(ByVal appPath As String)
        If My.Computer.FileSystem.FileExists(appPath) Then
            Try
                Dim regMain As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows NT\CurrentVersion\AppCompatFlags\Layers", True)
                regMain.SetValue(appPath, "RUNASADMIN")
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Minimizing routes through MainForm_Resize, so the offer waits in the tray.
    ''' </summary>
    Private Sub btn_UpdateLater_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_UpdateLater.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Opens the gate and closes directly, so the window closes rather than minimizing to the tray.
    ''' </summary>
    Private Sub pnl_Update_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnl_Update.DoubleClick
        mblnCanClose = True
        Me.Close()
    End Sub
End Class
