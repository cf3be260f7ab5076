Imports MLBAPI_Translator

Public Class WindowTests

    <Fact>
    Public Sub ClearLogEmptiesItAndCopyPutsTheSelectedLineOnTheClipboard()
        OnUiThread(
            Sub()
                NewProfile()
                Dim oMain = StartMain()
                ' Index 1 needs the startup log to already hold at least two lines.
                oMain.lbx_Logs.SelectedIndex = 1
                oMain.btnCopyLogMSG.PerformClick()
                Assert.Equal(CStr(oMain.lbx_Logs.Items(1)), Clipboard.GetText())
                oMain.btnClearLog.PerformClick()
                Assert.Empty(oMain.lbx_Logs.Items)
            End Sub)
    End Sub

    <Fact>
    Public Sub OpenOutputDirectoryHandsTheExportFolderToTheDesktopShell()
        ' A unique folder gets a shell script named xdg-open that appends its first argument to a
        ' file named opened; putting the folder first on PATH makes the program's shell call run
        ' it.
        Dim sBin As String = Path.Combine(Path.GetTempPath(), "mlbapi-shell-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sBin)
        File.WriteAllText(Path.Combine(sBin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & sBin & "/opened""" & vbLf)
        ' WriteAllText creates a file without execute permission, so chmod is needed before the
        ' script can run.
        Diagnostics.Process.Start("chmod", "+x " & Path.Combine(sBin, "xdg-open")).WaitForExit()
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", sBin & ":" & sPath)
        Try
            OnUiThread(
                Sub()
                    NewProfile()
                    Dim oMain = StartMain()
                    Dim sExport As String = oMain.mySettings.ExportFolder
                    ' The first click, on a folder that does not exist, must open nothing: the
                    ' opened file has to end up holding exactly one line, the real folder with
                    ' backslashes turned into slashes.
                    oMain.mySettings.ExportFolder = sExport & "missing\"
                    oMain.btnOpenOutputDir.PerformClick()
                    oMain.mySettings.ExportFolder = sExport
                    oMain.btnOpenOutputDir.PerformClick()
                    ' The script runs in a separate process, so WaitFor polls until its file
                    ' appears.
                    Assert.True(WaitFor(Function() File.Exists(Path.Combine(sBin, "opened"))))
                    Assert.Equal({sExport.Replace("\", "/")}, File.ReadAllLines(Path.Combine(sBin, "opened")))
                End Sub)
        Finally
            ' PATH is process-wide, so it is restored even when an assertion fails.
            Environment.SetEnvironmentVariable("PATH", sPath)
        End Try
    End Sub

    <Fact>
    Public Sub HelpShowsTheLeagueCodesAndUsePastDateEnablesTheDatePicker()
        OnUiThread(
            Sub()
                NewProfile()
                Dim oMain = StartMain()
                ' Answered runs the action, presses the named button on the message box it raises
                ' and returns that box; its title and text are joined so one string can be
                ' checked.
                Dim oBox = Answered(Sub() oMain.btnLeagueCodeHelp.PerformClick(), "OK")
                Dim sHelp As String = oBox.Text & ": " & MessageText(oBox)
                Assert.StartsWith("League IDs: 1 - ", sHelp)
                Assert.Contains("11 - AAA" & vbCrLf & "12 - AA" & vbCrLf, sHelp)
                Assert.EndsWith("23 - Atlantic League", sHelp)

                oMain.chkUsePastGame.Checked = True
                Assert.True(oMain.dtpPastGame.Enabled)
                oMain.chkUsePastGame.Checked = False
                Assert.False(oMain.dtpPastGame.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub MinimizingHidesTheWindowInTheTrayAndClickingTheIconRestoresIt()
        OnUiThread(
            Sub()
                NewProfile()
                Dim oMain = StartMain()
                oMain.WindowState = FormWindowState.Minimized
                Assert.True(WaitFor(Function() Not oMain.Visible))
                Assert.True(oMain.niTrayIcon.Visible)
                ' NotifyIcon has no public way to raise a click, so Invoke calls its OnClick
                ' method by name.
                Invoke(oMain.niTrayIcon, "OnClick", EventArgs.Empty)
                Assert.True(WaitFor(Function() oMain.Visible AndAlso oMain.WindowState = FormWindowState.Normal))
            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingAsksAndSavesTheSettingsEitherWay()
        OnUiThread(
            Sub()
                NewProfile()
                Dim oMain = StartMain()
                ' Deleting the settings file first means its reappearance proves that the close
                ' attempt saved it.
                File.Delete(SettingsFile())
                Dim closeAnswering = Function(sButton As String) MessageText(Answered(Sub() oMain.Close(), sButton))
                Assert.StartsWith("Are you sure you want to close?", closeAnswering("No"))
                ' DoEvents lets the cancelled close finish before the form is checked as still
                ' alive and shown.
                Application.DoEvents()
                Assert.False(oMain.IsDisposed)
                Assert.True(oMain.Visible)
                Assert.True(File.Exists(SettingsFile()))

                File.Delete(SettingsFile())
                ' The file is deleted again so this answer's save is checked on its own.
                Assert.StartsWith("Are you sure you want to close?", closeAnswering("Yes"))
                Assert.True(WaitFor(Function() Not oMain.Visible))
                Assert.True(File.Exists(SettingsFile()))
            End Sub)
    End Sub

    <Fact>
    Public Sub HeadshotsOlderThanSevenDaysGoToTheTrash()
        OnUiThread(
            Sub()
                Dim sExport As String = NewProfile()
                Dim oMain = StartMain()
                ' Ages of 7.5 and 6.5 days fall on either side of the seven-day limit; old.jpgx is
                ' old but kept, so only the exact .jpg extension is removed.
                For Each sName As String In {"old.jpg", "recent.jpg", "old.jpgx"}
                    File.WriteAllText(sExport & sName, sName)
                    File.SetLastWriteTime(sExport & sName, Now.AddDays(If(sName.StartsWith("old"), -7.5, -6.5)))
                Next
                oMain.btnSaveSettings.PerformClick()

                Assert.Equal({"old.jpgx", "recent.jpg"}, Directory.GetFiles(sExport).Select(Function(s) Path.GetFileName(s)).Where(Function(s) s.Contains(".jp")).OrderBy(Function(s) s))
                ' The trash lives under XDG_DATA_HOME: files holds the moved content and info
                ' holds a .trashinfo with the original path and deletion date, of which only the
                ' day is checked because the time varies.
                Dim sTrash As String = Path.Combine(Environment.GetEnvironmentVariable("XDG_DATA_HOME"), "Trash")
                Assert.Equal("old.jpg", File.ReadAllText(Path.Combine(sTrash, "files", "old.jpg")))
                Dim sInfo As String() = File.ReadAllLines(Path.Combine(sTrash, "info", "old.jpg.trashinfo"))
                Assert.Equal({"[Trash Info]", "Path=" & sExport & "old.jpg"}, sInfo.Take(2))
                Assert.StartsWith("DeletionDate=" & Now.ToString("yyyy-MM-dd"), sInfo(2))
            End Sub)
    End Sub

End Class
