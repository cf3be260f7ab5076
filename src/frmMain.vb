' Main window of a polling tool that pulls live game data from a stats web API and writes it into
' a local export folder. On load it reads settings, resolves the export folder, checks for a
' licence marker file, fills the event abbreviation table, clears old headshots, writes a first
' export and starts a timer. Each timer tick copies the form's inputs into a TickWorkArgs snapshot
' and hands it to a BackgroundWorker. The worker fetches the boxscore feed and up to four
' out-of-town schedule feeds, rebuilds ExportCLS when the boxscore changed, and re-exports. The
' completion handler keeps the last boxscore JSON for the next comparison and re-enables the
' timer, so at most one fetch cycle runs at a time.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Game model that the export routines write out. The worker replaces it with a fresh instance
    ''' whenever the boxscore JSON changes, and carries over only the four recent batter and pitcher
    ''' values.
    ''' </summary>
    Public ExportCLS As New clsGame
    ''' <summary>
    ''' Settings loaded by ReadSettingsXML at start and saved on every close attempt; they supply
    ''' ExportFolder and StatsAPI_URL to the code below.
    ''' </summary>
    Public mySettings As New clsSettings

    ''' <summary>
    ''' Set in frmMain_Load to ExportFolder plus the file name; stays empty if loading stops early.
    ''' </summary>
    Private LocalBoxScoreCopyPath As String = ""
    Private LocalOTSCopyPath As String = ""
    Private API_URL As String = ""
    ''' <summary>
    ''' Number of out-of-town slots polled per cycle. The worker loop runs slots 1 through this
    ''' value, but TickWorkArgs carries only four league/team entries, so a larger value makes
    ''' Build_OTS_URL leave the URL empty for the extra slots.
    ''' </summary>
    Private iNumberOfOTSGamesSupported As Integer = 4
    ''' <summary>
    ''' Both lists are cleared on each detected boxscore change, before the new JSON is parsed.
    ''' </summary>
    Private lHomePlayerIDs As New List(Of String)
    Private lGuestPlayerIDs As New List(Of String)
    ''' <summary>
    ''' Started only from tmrReadStats_Tick, and only when it is not already busy.
    ''' </summary>
    Private WithEvents bgwReadStats As New System.ComponentModel.BackgroundWorker
    Public abbreviationsDictionary As New List(Of eventAbbreviation)
    ''' <summary>
    ''' Baseline for change detection: the worker compares each new boxscore JSON to it
    ''' case-insensitively. Only RunWorkerCompleted updates it, from the worker's result.
    ''' </summary>
    Private sLastJSONRead As String = ""
    Private iTimerCounter As Integer = 1
    Private sLastDownloadedBatterID As String = ""
    Private sLastDownloadedPitcherID As String = ""

    <System.Runtime.InteropServices.DllImport("kernel32.dll", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Unicode)>
    Private Shared Function MoveFileExW(lpExistingFileName As String, lpNewFileName As String, dwFlags As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' Win32 flag that lets MoveFileExW overwrite an existing destination file.
    ''' </summary>
    Private Const MOVEFILE_REPLACE_EXISTING As UInteger = &H1

    Private Shared ReadOnly rndPublishJitter As New Random()

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTeamID As System.Windows.Forms.Label
    Friend WithEvents txtTeamID As System.Windows.Forms.TextBox
    Friend WithEvents btnFindID As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtGamePk As System.Windows.Forms.TextBox
    Friend WithEvents BtnGetGamePk As System.Windows.Forms.Button
    Friend WithEvents gbox_Settings As System.Windows.Forms.GroupBox
    Friend WithEvents btnSaveSettings As System.Windows.Forms.Button
    Friend WithEvents gbox_logs As System.Windows.Forms.GroupBox
    Friend WithEvents lbx_Logs As System.Windows.Forms.ListBox
    Friend WithEvents tmrReadStats As System.Windows.Forms.Timer
    Friend WithEvents btnToggleTimer As System.Windows.Forms.Button
    Friend WithEvents btnClearLog As System.Windows.Forms.Button
    Friend WithEvents lblTimerState As System.Windows.Forms.Label
    Friend WithEvents btnLeagueCodeHelp As System.Windows.Forms.Button
    Friend WithEvents bgx_OTS As System.Windows.Forms.GroupBox
    Friend WithEvents lblOTS_Game_1 As System.Windows.Forms.Label
    Friend WithEvents txtOTS_Team_ID_1 As System.Windows.Forms.TextBox
    Friend WithEvents lblOTS_Team_ID As System.Windows.Forms.Label
    Friend WithEvents txtOTS_League_ID_1 As System.Windows.Forms.TextBox
    Friend WithEvents lblOTS_League_ID As System.Windows.Forms.Label
    Friend WithEvents lblOTS_Game_4 As System.Windows.Forms.Label
    Friend WithEvents txtOTS_Team_ID_4 As System.Windows.Forms.TextBox
    Friend WithEvents txtOTS_League_ID_4 As System.Windows.Forms.TextBox
    Friend WithEvents lblOTS_Game_3 As System.Windows.Forms.Label
    Friend WithEvents txtOTS_Team_ID_3 As System.Windows.Forms.TextBox
    Friend WithEvents txtOTS_League_ID_3 As System.Windows.Forms.TextBox
    Friend WithEvents lblOTS_Game_2 As System.Windows.Forms.Label
    Friend WithEvents txtOTS_Team_ID_2 As System.Windows.Forms.TextBox
    Friend WithEvents txtOTS_League_ID_2 As System.Windows.Forms.TextBox
    Friend WithEvents chkUsePastGame As System.Windows.Forms.CheckBox
    Friend WithEvents dtpPastGame As System.Windows.Forms.DateTimePicker
    Friend WithEvents niTrayIcon As NotifyIcon
    Friend WithEvents btnOpenOutputDir As Button
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents btnCopyLogMSG As Button

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The confirmation prompt appears only for close reasons whose name contains "user", such as
    ''' UserClosing. Shutdown or task-manager closes skip the prompt.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim sResponse As System.Windows.Forms.DialogResult

        If e IsNot Nothing Then
            If e.CloseReason <> CloseReason.None Then
                Dim sCloseReason As String = e.CloseReason.ToString()

                If sCloseReason.ToLower.Contains("user") Then
                    sResponse = MessageBox.Show("Are you sure you want to close? App should be running to read stats.", "Confirm Close", MessageBoxButtons.YesNo)

                    ' Only Yes and No buttons are shown, so No is the answer that cancels the
                    ' close; Yes lets it continue.
                    If sResponse = DialogResult.Cancel Or sResponse = DialogResult.No Then
                        e.Cancel = True
                    End If
                End If
            End If
        End If

        ' Runs on every pass through this handler, including when the user answered No and the
        ' form stays open.
        SaveSettingsXML()
    End Sub
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "MLBAM API Translator (v" & Application.ProductVersion & ")"

        Call AddMessageToLog(" Application Start ", False)
        Call AddMessageToLog("Reading Settings..", False)
        Call ReadSettingsXML()

        ' DefineExportFolder runs only when settings hold no folder. Because the argument is
        ' ByRef, the path it picks is written back into mySettings.ExportFolder.
        If (mySettings.ExportFolder.Trim() = "") Then
            Call DefineExportFolder(mySettings.ExportFolder)
        End If

        ' Leaving here happens before the timer is enabled, so no polling starts for the rest of
        ' this session.
        If (mySettings.ExportFolder.Trim() = "") Then
            AddMessageToLog("NO EXPORT FOLDER SELECTED. PROGRAM CANNOT CONTINUE", True)
            Exit Sub
        End If

        Call AddMessageToLog("Note: Content will be written to..", False)
        Call AddMessageToLog(mySettings.ExportFolder, False)

        ' Plain concatenation relies on ExportFolder ending with a backslash. DefineExportFolder
        ' ensures this for both paths it can return.
        LocalBoxScoreCopyPath = mySettings.ExportFolder & "GUMBO.json"
        LocalOTSCopyPath = mySettings.ExportFolder & "ots.json"

        'configure default datetimepicker parameters
        dtpPastGame.Format = DateTimePickerFormat.Custom
        ' Quoting the slashes makes them literal, so a date shows as 06/15/2024 whatever the
        ' culture's date separator is. Build_OTS_URL formats dates with the same pattern.
        dtpPastGame.CustomFormat = "MM'/'dd'/'yyyy"

        ' An unlicensed run logs the notice and skips everything below, including starting the
        ' timer.
        If Not isLicensed() Then
            AddMessageToLog(" !!! PRODUCT IS NOT LICENSED !!! ", False)
            Exit Sub
        End If

        ' Called only here, so the table is filled once per normal start.
        Call populateEventAbbreviations()

        'remove any headshots from a prior game as subsequent games 
        'may have a differenet batter/pitcher and there is possibility
        'that the new batters headshot matches a players headshot that 
        '"would have" been downloaded for the prior game.
        Call CleanOldHeadshots()

        'prep-work is complete, write stats to file
        Call ExportGameXML()

        'turn on the timer to start reading Boxscore
        tmrReadStats.Enabled = True

    End Sub

    ''' <summary>
    ''' Proposes a fixed folder under LocalApplicationData and keeps it if that directory already
    ''' exists. Otherwise the user picks one. The result either ends in a backslash or is empty when
    ''' the dialog is cancelled.
    ''' </summary>
    Private Sub DefineExportFolder(ByRef sPath As String)
        'How about a more stealth location?
        sPath = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        sPath &= "\ObraVia\tmpStatCrew\"

        If Not IO.Directory.Exists(sPath) Then
            Dim sResponse As DialogResult = FolderBrowserDialog1.ShowDialog(Me)

            If sResponse = DialogResult.OK Or sResponse = DialogResult.Yes Then
                sPath = Me.FolderBrowserDialog1.SelectedPath

                If Not sPath.EndsWith("\") Then
                    sPath &= "\"
                End If
            Else
                ' Cancelling the dialog leaves an empty path, which frmMain_Load treats as fatal.
                sPath = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True when either of two marker files exists: one under the LocalApplicationData
    ''' Launchpad folder, or one beside the executable. Only existence is checked, never content.
    ''' </summary>
    Private Function isLicensed() As Boolean
        Dim bLicensed As Boolean = False
        Dim bPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData).ToString & "\ObraVia\Launchpad\lpcfg32.dll"

        If IO.File.Exists(bPath) Then
            bLicensed = True
        Else
            Dim sPath As String = IO.Path.GetDirectoryName(Application.ExecutablePath)
            If Not sPath.EndsWith("\") Then
                sPath &= "\"
            End If
            sPath &= "mbcfg32.dll"

            If Not IO.File.Exists(sPath) Then
                bLicensed = False
            Else
                bLicensed = True
            End If
        End If

        Return bLicensed
    End Function
    ''' <summary>
    ''' Maps event type strings from the feed to short codes. Several spellings of one event map to
    ''' the same code, so both "strike_out" and "strikeout" give K, and "pop out" and "popout" give
    ''' PO.
    ''' </summary>
    Private Sub populateEventAbbreviations()

        abbreviationsDictionary.Add(New eventAbbreviation("batter_interference", "BI"))
        abbreviationsDictionary.Add(New eventAbbreviation("catcher_interf", "CI"))
        abbreviationsDictionary.Add(New eventAbbreviation("double", "2B"))
        abbreviationsDictionary.Add(New eventAbbreviation("double_play", "DP"))
        abbreviationsDictionary.Add(New eventAbbreviation("fan_interference", "INT"))
        abbreviationsDictionary.Add(New eventAbbreviation("field_error", "E"))
        abbreviationsDictionary.Add(New eventAbbreviation("field_out", "FLD"))
        abbreviationsDictionary.Add(New eventAbbreviation("bunt groundout", "GO"))
        abbreviationsDictionary.Add(New eventAbbreviation("buntgroundout", "GO"))
        abbreviationsDictionary.Add(New eventAbbreviation("flyout", "FO"))
        abbreviationsDictionary.Add(New eventAbbreviation("groundout", "GO"))
        abbreviationsDictionary.Add(New eventAbbreviation("lineout", "LO"))
        abbreviationsDictionary.Add(New eventAbbreviation("pop out", "PO"))
        abbreviationsDictionary.Add(New eventAbbreviation("popout", "PO"))
        abbreviationsDictionary.Add(New eventAbbreviation("fielders_choice", "FC"))
        abbreviationsDictionary.Add(New eventAbbreviation("fielders_choice_out", "FC"))
        abbreviationsDictionary.Add(New eventAbbreviation("force_out", "FRC"))
        abbreviationsDictionary.Add(New eventAbbreviation("grounded_into_double_play", "GDP"))
        abbreviationsDictionary.Add(New eventAbbreviation("hit_by_pitch", "HBP"))
        abbreviationsDictionary.Add(New eventAbbreviation("home_run", "HR"))
        abbreviationsDictionary.Add(New eventAbbreviation("intent_walk", "IBB"))
        abbreviationsDictionary.Add(New eventAbbreviation("os_ruling_pending_primary", "ORP"))
        abbreviationsDictionary.Add(New eventAbbreviation("sac_bunt", "SAC"))
        abbreviationsDictionary.Add(New eventAbbreviation("sac_bunt_double_play", "SCDP"))
        abbreviationsDictionary.Add(New eventAbbreviation("sac_fly", "SF"))
        abbreviationsDictionary.Add(New eventAbbreviation("sac_fly_double_play", "SFDP"))
        abbreviationsDictionary.Add(New eventAbbreviation("single", "1B"))
        abbreviationsDictionary.Add(New eventAbbreviation("strike_out", "K"))
        abbreviationsDictionary.Add(New eventAbbreviation("strikeout", "K"))
        abbreviationsDictionary.Add(New eventAbbreviation("strikeout_double_play", "KDP"))
        abbreviationsDictionary.Add(New eventAbbreviation("strikeout_triple_play", "KTP"))
        abbreviationsDictionary.Add(New eventAbbreviation("triple", "3B"))
        abbreviationsDictionary.Add(New eventAbbreviation("triple_play", "TP"))
        abbreviationsDictionary.Add(New eventAbbreviation("walk", "BB"))

    End Sub

    Private Sub niTrayIcon_BalloonTipClicked(sender As Object, e As EventArgs) Handles niTrayIcon.BalloonTipClicked
        Call RestoreFromTray()
    End Sub

    Private Sub niTrayIcon_Click(sender As Object, e As EventArgs) Handles niTrayIcon.Click
        Call RestoreFromTray()
    End Sub

    ''' <summary>
    ''' Minimizing hides the window and shows the tray icon. Clicking the icon or its balloon tip
    ''' brings the window back through RestoreFromTray.
    ''' </summary>
    Private Sub frmMain_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If Me.WindowState = FormWindowState.Minimized Then
            niTrayIcon.Visible = True
            Me.Hide()
        End If
    End Sub
    Private Sub RestoreFromTray()
        ' The form is hidden while in the tray, so it is shown before its state is restored. Showing
        ' a minimized form can raise SizeChanged, which would hide it again, so that handler waits.
        RemoveHandler Me.SizeChanged, AddressOf frmMain_SizeChanged
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Visible = True
        Me.Activate()
        ' Reattached only after the window is back to Normal, so the next minimize sends it to the
        ' tray again.
        AddHandler Me.SizeChanged, AddressOf frmMain_SizeChanged
    End Sub

    ''' <summary>
    ''' The timer stays off from here until the worker finishes, so the interval counts from the end
    ''' of one cycle to the start of the next.
    ''' </summary>
    Private Sub tmrReadStats_Tick(sender As Object, e As EventArgs) Handles tmrReadStats.Tick
        'Disable the timer so we dont re-enter
        tmrReadStats.Enabled = False

        ' Re-enabling the timer without starting work means the next tick simply retries; no cycle
        ' is queued.
        If bgwReadStats.IsBusy Then
            ' Worker is still running from the previous tick — skip this cycle entirely.
            tmrReadStats.Enabled = True
            Return
        End If

        ' Prepare args for background work (UI completes before we touch UI again)
        Dim args As New TickWorkArgs()
        ' All control values are read here on the UI thread, because the worker reads only this
        ' snapshot and never the controls.
        args.GamePk = txtGamePk.Text.Trim()
        args.SportID = txtSportID.Text.Trim()
        args.TeamID = txtTeamID.Text.Trim()
        ' Parallel arrays: OTS slot n uses element n-1 of each. Values are not trimmed here;
        ' Build_OTS_URL trims them.
        args.OTS_LeagueIDs = New String() {txtOTS_League_ID_1.Text, txtOTS_League_ID_2.Text, txtOTS_League_ID_3.Text, txtOTS_League_ID_4.Text}
        args.OTS_TeamIDs = New String() {txtOTS_Team_ID_1.Text, txtOTS_Team_ID_2.Text, txtOTS_Team_ID_3.Text, txtOTS_Team_ID_4.Text}
        args.UsePastGame = chkUsePastGame.Checked
        args.PastGameDate = dtpPastGame.Value
        ' The worker returns either this baseline or newer JSON, and RunWorkerCompleted stores
        ' that as the next baseline.
        args.LastJSONRead = sLastJSONRead
        args.IsDebuggerAttached = System.Diagnostics.Debugger.IsAttached

        ' Snapshot recentBatter/Pitcher from exportCLS so background thread works with copies
        ' and doesn't touch the UI-owned exportCLS object.
        If ExportCLS IsNot Nothing Then
            ' ExportCLS is created at field initialisation, so this branch is the usual one.
            args.HasExistingExport = True
            args.OldHomeRecentBatter = ExportCLS.HomeTeam.RecentBatter
            args.OldHomeRecentPitcher = ExportCLS.HomeTeam.RecentPitcher
            args.OldGuestRecentBatter = ExportCLS.GuestTeam.RecentBatter
            args.OldGuestRecentPitcher = ExportCLS.GuestTeam.RecentPitcher
        End If

        ' Run all network/parse/IO work on a background thread.
        ' bgwReadStats_RunWorkerCompleted will finish, flush logs, and re-enable the timer.
        lblTimerState.Text = "Working..."
        ' args arrives in bgwReadStats_DoWork as e.Argument.
        bgwReadStats.RunWorkerAsync(args)
    End Sub

    ''' <summary>
    ''' All three identifiers must be non-empty before the boxscore is fetched. Out-of-town slots
    ''' are still polled when they are empty.
    ''' </summary>
    Private Sub bgwReadStats_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgwReadStats.DoWork
        Dim args As TickWorkArgs = CType(e.Argument, TickWorkArgs)

        Dim bChangeDetected As Boolean = False
        ' Track whichever JSON we last read.
        Dim sJSONRead As String = args.LastJSONRead

        ' ------- Read Live Boxscore JSON -------
        If args.GamePk <> "" And args.SportID <> "" And args.TeamID <> "" Then
            Dim sCurrentJSON As String = ""

            ' GetBoxscoreJSON reports success as its return value and passes the JSON back through
            ' the ByRef argument.
            If Me.GetBoxscoreJSON(sCurrentJSON, args.GamePk) Then
                If Not String.IsNullOrEmpty(sCurrentJSON) Then

                    ' The baseline starts as an empty string, so the first successful fetch always
                    ' counts as a change. JSON that differs only in letter case counts as
                    ' unchanged.
                    If sCurrentJSON.ToLower() <> args.LastJSONRead.ToLower() Then
                        AddMessageToLog(" Change Detected - Parse JSON", False)
                        lHomePlayerIDs.Clear()
                        lGuestPlayerIDs.Clear()

                        If args.HasExistingExport Then
                            ' A fresh model keeps values from the previous parse from surviving
                            ' into this one. Only the recent batter and pitcher values are copied
                            ' back from the snapshot.
                            ExportCLS = New clsGame()
                            ' Restore recentBatter/Pitcher snapshotted before the RunWorkerAsync call.
                            ExportCLS.HomeTeam.RecentBatter = args.OldHomeRecentBatter
                            ExportCLS.HomeTeam.RecentPitcher = args.OldHomeRecentPitcher
                            ExportCLS.GuestTeam.RecentBatter = args.OldGuestRecentBatter
                            ExportCLS.GuestTeam.RecentPitcher = args.OldGuestRecentPitcher
                        Else
                            ExportCLS = New clsGame()
                        End If

                        ' The flag tells WriteLocalCopyOfJSON whether a debugger is attached; a
                        ' local copy is written in both branches.
                        If args.IsDebuggerAttached Then
                            Me.WriteLocalCopyOfJSON(sCurrentJSON, True)
                        Else
                            Me.WriteLocalCopyOfJSON(sCurrentJSON, False)
                        End If

                        ' Parsing happens after the model is replaced and the local copy is
                        ' written, so it fills the new ExportCLS.
                        Call Me.ParseBoxScoreJSON(sCurrentJSON)
                        bChangeDetected = True
                        sJSONRead = sCurrentJSON
                    Else
                        AddMessageToLog("No change in JSON", False)
                    End If
                Else
                    AddMessageToLog("JSON was NULL", True)
                End If
            Else
                AddMessageToLog("Webrequest Failed", True)
            End If

        End If

        ' ------- Read OTS (Out of Town Scoreboard) -------

        If ExportCLS IsNot Nothing Then ExportCLS.OutOfTownGames.Clear()

        ' Slots are 1-based here; Build_OTS_URL turns each into an array index.
        Dim iOTS_GameBox As Integer = 1

        Do While iOTS_GameBox <= iNumberOfOTSGamesSupported
            Dim sOTS_URL As String = ""
            ' For an unconfigured slot sOTS_URL stays empty, and GetOTSJSON then returns False
            ' without a request or a log entry.
            Me.Build_OTS_URL(sOTS_URL, iOTS_GameBox, args.OTS_LeagueIDs, args.OTS_TeamIDs, args.UsePastGame, args.PastGameDate)
            Dim sOTSJSON As String = ""

            If Me.GetOTSJSON(sOTSJSON, sOTS_URL) Then
                If sOTSJSON.Trim() <> "" Then
                    ' Double check that the "scheduled" livestat and boxscore threads match.
                    ' I've seen instances of JSON containing "warmup" that are unlisted.
                    ' Sometimes the Schedule JSON is updated "late", and the allotted OTS
                    ' boxes are used by competing games with the desired team while this
                    ' "hidden" livestat game is taking place. If a GamePK exists in the
                    ' schedule json that supersedes the "scheduled" GamePK, use that instead.

                    Me.GetSchedGamePk(sOTSJSON)
                    ' Set for any non-empty schedule response, changed or not. While any OTS slot
                    ' returns data, the export therefore runs on every cycle.
                    bChangeDetected = True
                End If
            End If

            iOTS_GameBox += 1
        Loop

        ' ExportGameXML runs before Export_CurrentBatter, and neither runs in a cycle where the
        ' boxscore was unchanged and no OTS slot returned data.
        If bChangeDetected Then
            ExportGameXML()
            Export_CurrentBatter()
        End If

        ' sJSONRead (not args.LastJSONRead) is the updated JSON, if BoxScore changed.
        e.Result = sJSONRead
    End Sub

    ''' <summary>
    ''' When the worker failed, the baseline is kept, so the next cycle compares against the old
    ''' JSON and reparses if the feed still differs.
    ''' </summary>
    Private Sub bgwReadStats_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwReadStats.RunWorkerCompleted
        Try
            If e.Error IsNot Nothing Then
                AddMessageToLog("Background worker error: " & e.Error.Message, True)
            ElseIf e.Result IsNot Nothing Then
                ' Result is read only when Error is Nothing, because reading Result after a worker
                ' exception throws.
                sLastJSONRead = CStr(e.Result)
            End If
        Catch ex As Exception
            ' AddMessageToLog is used here for intentional visibility of unexpected
            ' faults. The inner guard is a safety net in case the form is closing or
            ' disposed while the completion event fires — it suppresses a secondary
            ' exception that would otherwise propagate on an already-exceptional path.
            Try
                AddMessageToLog("RunWorkerCompleted error: " & ex.Message, True)
            Catch
            End Try
        Finally
            ' Guard against re-enabling the timer on a form that is closing or closed.
            If Not Me.IsDisposed AndAlso Not Me.Disposing Then
                ' Apart from the busy path in the tick handler, this is the only place the timer
                ' is turned back on.
                tmrReadStats.Enabled = True
                lblTimerState.Text = "Running"
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Example: slot 2, league " 11 ", team "42", past date 06/15/2024 gives StatsAPI_URL +
    ''' "/api/v1/schedule/?season=2024&amp;date=06/15/2024&amp;sportId=11&amp;teamId=42&amp;hydrate=linescore(matchup)".
    ''' </summary>
    Private Sub Build_OTS_URL(ByRef URL As String, ByRef iOTSGameSlot As Integer, ByVal otsLeagueIDs As String(), ByVal otsTeamIDs As String(), ByVal usePastGame As Boolean, ByVal pastGameDate As DateTime)
        Dim tmpURL As String = ""
        Dim sCurrentYear As String
        Dim sOTS_URL_Formatters As String
        Dim sDateStr As String
        Dim canBeLoaded As Boolean

        ' For live polling the season is the current year; the past-game branch replaces it with
        ' the picked date's year.
        sCurrentYear = Now.Year.ToString

        If usePastGame Then
            sDateStr = pastGameDate.ToString("MM'/'dd'/'yyyy")
            sCurrentYear = pastGameDate.ToString("yyyy")
            tmpURL = mySettings.StatsAPI_URL & "/api/v1/schedule/?season=" & sCurrentYear & "&date=" & sDateStr
        Else
            sDateStr = Now.Date.ToString("MM'/'dd'/'yyyy")
            tmpURL = mySettings.StatsAPI_URL & "/api/v1/schedule/?season=" & sCurrentYear & "&date=" & sDateStr
        End If

        ' Configured with hydration to ensure "linescore" and "matchup" data is loaded..
        sOTS_URL_Formatters = "&hydrate=linescore(matchup)"

        ' iOTSGame represents the position of the OTS Team_ID and League_ID entries
        ' in the parallel String arrays passed in (1-based, converted to 0-based here).
        canBeLoaded = False
        Dim index As Integer = iOTSGameSlot - 1
        ' The bounds check skips any slot beyond the array lengths instead of throwing.
        If index >= 0 AndAlso index < otsLeagueIDs.Length AndAlso index < otsTeamIDs.Length Then
            Dim leagueID As String = otsLeagueIDs(index).Trim()
            Dim teamID As String = otsTeamIDs(index).Trim()

            ' Both IDs must be non-empty and numeric; otherwise the slot is skipped.
            If leagueID <> "" And teamID <> "" And IsNumeric(leagueID) And IsNumeric(teamID) Then
                tmpURL &= "&sportId=" & leagueID
                tmpURL &= "&teamId=" & teamID

                canBeLoaded = True
            End If
        End If

        ' URL is assigned only for a loadable slot, so in every other case the caller's value is
        ' left as it was.
        If canBeLoaded = True Then
            tmpURL &= sOTS_URL_Formatters
            URL = tmpURL
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when a non-empty body was read, and then passes it back through sJSON. On
    ''' any failure sJSON keeps the caller's value.
    ''' </summary>
    Private Function GetOTSJSON(ByRef sJSON As String, ByVal sURL As String) As Boolean
        If sURL.Trim = "" Then
            Return False
        Else
            AddMessageToLog("Loading OTS JSON from " & sURL, False)
        End If

        Try
            ' Enforce TLS 1.2
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

            Dim wrGETURL As Net.HttpWebRequest
            wrGETURL = DirectCast(System.Net.WebRequest.Create(sURL), System.Net.HttpWebRequest)
            wrGETURL.Method = "GET"

            ' Enforce 5-second timeouts before any network call.
            ' Timeout governs connection establishment; ReadWriteTimeout governs data
            ' transfer after connection.
            wrGETURL.Timeout = 5000
            ' Both limits are 5000 ms, so one slot blocks the worker for at most a few seconds.
            wrGETURL.ReadWriteTimeout = 5000

            Try
                Dim myStream As Stream
                Dim objResp As Net.HttpWebResponse = DirectCast(wrGETURL.GetResponse(), Net.HttpWebResponse)
                Dim sResult As String = ""

                ' A non-OK status is logged and yields an empty result. Statuses that GetResponse
                ' raises as a WebException go to the catch below instead.
                If objResp.StatusCode = Net.HttpStatusCode.OK Then
                    myStream = objResp.GetResponseStream
                    Dim objReader As New System.IO.StreamReader(myStream)
                    sResult = objReader.ReadToEnd
                    objReader.Close()
                    objReader.Dispose()
                    myStream.Close()
                Else
                    AddMessageToLog("StatusCode : " & objResp.StatusCode.ToString, True)
                    sResult = ""
                End If
                myStream = Nothing
                objResp.Close()
                objResp = Nothing

                wrGETURL = Nothing

                ' A body of only whitespace counts as failure, just like an empty one.
                If sResult.Trim() <> "" Then
                    sJSON = sResult
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                ' The inner catch covers sending the request and reading the body.
                If ex.Message IsNot Nothing Then AddMessageToLog(ex.Message, True)
                Return False
            End Try
        Catch ex As Exception
            ' The outer catch covers setting the protocol and creating the request, for example
            ' from a malformed URL.
            If ex.Message IsNot Nothing Then AddMessageToLog(ex.Message, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads game pks from one schedule response, then fetches and parses the live feed of each
    ''' game.
    ''' </summary>
    Private Sub GetSchedGamePk(ByVal sSched_JSON As String)
        AddMessageToLog("GetSchedGamePk", False)

        If String.IsNullOrEmpty(sSched_JSON) Then Exit Sub

        Dim bError As Boolean
        Dim oSchedJson As JObject = Nothing

        ' A parse failure ends the method quietly; only the "GetSchedGamePk" entry appears in the
        ' log.
        Try
            oSchedJson = JObject.Parse(sSched_JSON)
        Catch ex As Exception
            bError = True
        End Try

        If Not bError Then
            If oSchedJson IsNot Nothing Then
                Dim lSchedGamePks As New List(Of String)
                Dim sPkStr As String = ""

                ' ExtractOTSGamePks fills the list from the parsed schedule; an empty list means
                ' no live feeds are fetched.
                Me.ExtractOTSGamePks(oSchedJson, lSchedGamePks)

                If lSchedGamePks IsNot Nothing Then
                    If lSchedGamePks.Count > 0 Then
                        ' Loops over a copy of the list, so changes to lSchedGamePks during the
                        ' loop do not affect it.
                        For Each sPkStr In lSchedGamePks.ToList()
                            ' Example: pk " 12345 " becomes StatsAPI_URL +
                            ' "/api/v1.1/game/12345/feed/live".
                            Dim sOTS_Live_URL As String = mySettings.StatsAPI_URL & "/api/v1.1/game/" & sPkStr.Trim.ToLower() & "/feed/live"
                            Dim sOTS_Box_JSON As String = ""

                            ' Argument order is URL first and JSON second, the reverse of
                            ' GetOTSJSON.
                            If Me.GetOTSGameGUMBO_JSON(sOTS_Live_URL, sOTS_Box_JSON) Then
                                If Not String.IsNullOrEmpty(sOTS_Box_JSON) Then
                                    ' Each game's live feed is parsed on its own, so one bad or
                                    ' empty response does not stop the others.
                                    Me.ParseOTS_JSON(sOTS_Box_JSON)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If

    End Sub

End Class
