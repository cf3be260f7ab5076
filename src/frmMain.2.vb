' Runs a Windows form that polls the MLB stats API on a timer and turns what it reads into files
' in an export folder. On load it reads the settings, settles the export folder, checks for a
' licence file and writes a blank export, and only then starts the timer. Each tick takes the
' boxscore JSON from GetBoxscoreJSON and rebuilds ExportCLS only when that text differs from the
' last one read. It then asks the schedule endpoint about up to four out-of-town team slots and
' loads the live feed of each game listed. ExportCLS is the shared state: the tick replaces it,
' clears its out-of-town list before the schedule pass, and the export calls run after any change.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Threading
Imports System.Management
Imports System.Xml
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic.ApplicationServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Game model written out by ExportGameXML; the tick swaps in a new instance whenever the
    ''' boxscore JSON changes, so other code should not hold on to an old reference.
    ''' </summary>
    Public ExportCLS As clsGame = New clsGame
    Public mySettings As clsSettings = New clsSettings

    ''' <summary>
    ''' Both ID lists are emptied at the start of every boxscore change, so they only ever describe
    ''' the JSON most recently parsed.
    ''' </summary>
    Private lHomePlayerIDs As List(Of String) = New List(Of String)
    Private lGuestPlayerIDs As List(Of String) = New List(Of String)

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Form Handlers"

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Check user is happy to close 
        If Not e Is Nothing Then
            ' A CloseReason of 0 is CloseReason.None; only a reason whose name contains "user"
            ' (UserClosing) gets the prompt, so closes from Windows shutdown or Task Manager go
            ' through without asking.
            If e.CloseReason <> 0 Then
                If e.CloseReason.ToString.ToLower.Contains("user") Then
                    ' confirm if the user wnts to close 
                    Dim r As DialogResult = MessageBox.Show("Are you sure you want to close? App should be running to read stats.",
                                            "Confirm Close",
                                            MessageBoxButtons.YesNo)

                    ' Cancel the Closing event. 
                    If r = DialogResult.Cancel Or r = DialogResult.No Then
                        e.Cancel = True
                    End If
                End If
            End If
        End If

        ' Settings are saved on every close attempt, including one the user has just cancelled.
        SaveSettingsXML()
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "MLBAM API Translator" & " (v" & Application.ProductVersion.ToString & ")"

        AddMessageToLog(" Application Start ", False)
        AddMessageToLog("Reading Settings..", False)
        ' Settings must be read before the folder check below, because ExportFolder comes from
        ' them.
        ReadSettingsXML()

        If mySettings.ExportFolder.Trim = "" Then
            ' DefineExportFolder writes back through ByRef, so a cancelled dialog leaves the
            ' folder blank and the next check stops the load.
            DefineExportFolder(mySettings.ExportFolder)
        End If

        If mySettings.ExportFolder.Trim = "" Then
            AddMessageToLog("NO EXPORT FOLDER SELECTED. PROGRAM CANNOT CONTINUE", True)
            ' Leaving here means the timer is never enabled, so nothing is polled or written for
            ' the rest of the session.
            Exit Sub
        End If

        AddMessageToLog("Note: Content will be written to..", False)
        AddMessageToLog(mySettings.ExportFolder, False)
        'ensure name of GUMBO boxscore
        LocalBoxScoreCopyPath = mySettings.ExportFolder & "GUMBO.json"

        'Name of the RSS file we make
        LocalOTSCopyPath = mySettings.ExportFolder & "ots.json"

        ''setup past game date
        dtpPastGame.Format = DateTimePickerFormat.Custom
        ' The quoted slashes are literal, so the picker shows slashes whatever date separator the
        ' machine's culture uses.
        dtpPastGame.CustomFormat = "MM'/'dd'/'yyyy"

        'Check file 
        If Not isLicensed() Then
            ' As with a missing folder, returning here keeps the timer off.
            AddMessageToLog(" !!! PRODUCT IS NOT LICENSED !!! ", False)
            Exit Sub
        End If

        CleanOldHeadshots()
        Thread.Sleep(500) ' A short wait for ObraVia startup as a slow machine will miss the first game

        ' Writes an export from the freshly created empty clsGame so the output file exists before
        ' the first tick fills it.
        ExportGameXML() 'blank xml

        Thread.Sleep(500)

        'start timer
        tmrReadStats.Enabled = True

    End Sub


    ''' <summary>
    ''' Prefers an existing tmpStatCrew folder under local application data without asking, and
    ''' falls back to a folder dialog. The result always ends in a backslash so callers can append a
    ''' file name directly, e.g. choosing C:\Exports gives C:\Exports\ and the boxscore copy becomes
    ''' C:\Exports\GUMBO.json.
    ''' </summary>
    Private Sub DefineExportFolder(ByRef sPath As String)
        'check tmp out path
        Dim sTempPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData).ToString & "\ObraVia\tmpStatCrew\"
        If System.IO.Directory.Exists(sTempPath) Then
            sPath = sTempPath
            Exit Sub
        End If

        'otherwise check their doc folder
        Dim resultFolderBrowserDialog As DialogResult = Me.FolderBrowserDialog1.ShowDialog(Me)

        If resultFolderBrowserDialog = DialogResult.OK Or resultFolderBrowserDialog = DialogResult.Yes Then
            sPath = FolderBrowserDialog1.SelectedPath

            If sPath.EndsWith("\") Then
                ' ok.
            Else
                sPath = sPath & "\"
            End If

        Else
            ' A cancelled or closed dialog clears the path, which frmMain_Load treats as fatal.
            sPath = ""
        End If

    End Sub

    ''' <summary>
    ''' Returns True at once when the Launchpad file exists under local application data, and
    ''' returns False when mbcfg32.dll is missing from the executable's folder.
    ''' </summary>
    Private Function isLicensed() As Boolean
        Dim bRET As Boolean

        'Only check UMI if looks to be running of UMI server, might be remote box
        If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\lpcfg32.dll") Then
            Return True
        Else
            Dim sPath As String = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
            If sPath.EndsWith("\") Then
                'fine
            Else
                sPath = sPath & "\"
            End If
            sPath = sPath & "mbcfg32.dll"
            If Not IO.File.Exists(sPath) Then Return False
        End If

        Return bRET
    End Function

    Private Sub niTrayIcon_BalloonTipClicked(sender As Object, e As System.EventArgs) Handles niTrayIcon.BalloonTipClicked

        ' Clicking the balloon hides the tray icon and brings the window back in its normal state.
        niTrayIcon.Visible = False

        Me.WindowState = FormWindowState.Normal
        Me.Visible = True

    End Sub

    Private Sub niTrayIcon_Click(sender As Object, e As System.EventArgs) Handles niTrayIcon.Click

    End Sub



    Private Sub frmMain_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged


    End Sub
#End Region

#Region "Timer"

    Private Sub tmrReadStats_Tick(sender As Object, e As EventArgs) Handles tmrReadStats.Tick
        ' The timer stays off for the whole tick because the web calls and DoEvents can take
        ' longer than the interval. DoEvents pumps messages and could otherwise start a second
        ' Tick inside this one. The timer is switched back on at the end, even when a step throws.
        tmrReadStats.Enabled = False
        Try

        Dim bChangeToXML As Boolean = False

        ' The boxscore is fetched only when game pk, sport ID and team ID are all filled in; the
        ' out-of-town pass below runs either way.
        If txtGamePk.Text <> "" And txtSportID.Text <> "" And txtTeamID.Text <> "" Then
            Dim sTmpJSON As String = ""
            If GetBoxscoreJSON(sTmpJSON) Then
                Application.DoEvents()
                If Not String.IsNullOrEmpty(sTmpJSON) Then

                    ' Comparison ignores case, so a response that differs from sLastJSONRead only
                    ' in letter case counts as unchanged and nothing is re-parsed or re-exported.
                    If Not sTmpJSON.ToLower = sLastJSONRead.ToLower Then
                        AddMessageToLog(" Change Detected - Parse JSON", False)
                        'New JSON detected
                        lHomePlayerIDs.Clear()
                        lGuestPlayerIDs.Clear()

                        If Not ExportCLS Is Nothing Then

                            Dim lastExport As clsGame = New clsGame
                            lastExport = ExportCLS

                            ' A new clsGame is built for every change, but each team's recent
                            ' batter and pitcher are carried over from the previous model so they
                            ' survive the rebuild.
                            ExportCLS = New clsGame

                            'copy latest batters
                            ExportCLS.HomeTeam.RecentBatter = lastExport.HomeTeam.RecentBatter
                            ExportCLS.HomeTeam.RecentPitcher = lastExport.HomeTeam.RecentPitcher

                            ExportCLS.GuestTeam.RecentBatter = lastExport.GuestTeam.RecentBatter
                            ExportCLS.GuestTeam.RecentPitcher = lastExport.GuestTeam.RecentPitcher
                        Else
                            ExportCLS = New clsGame
                        End If


                        If System.Diagnostics.Debugger.IsAttached Then
                            ' The second argument is True only when a debugger is attached.
                            WriteLocalCopyOfJSON(sTmpJSON, True)
                        Else
                            WriteLocalCopyOfJSON(sTmpJSON, False)
                        End If

                        ParseBoxScoreJSON(sTmpJSON)
                        bChangeToXML = True

                        ' Stored only after a successful parse call, so the next tick compares
                        ' against the JSON that produced the current ExportCLS.
                        sLastJSONRead = sTmpJSON

                    Else
                        AddMessageToLog("No change in JSON", False)
                    End If

                Else

                    AddMessageToLog("JSON was NULL", True)
                    'no json!?!

                End If

            Else
                AddMessageToLog("Webrequest Failed", True)
            End If
        End If

        'OTS go
        If Not ExportCLS Is Nothing Then
            ' Out-of-town games are cleared on every tick, not only on boxscore changes, so the
            ' list is rebuilt from scratch by the schedule pass below.
            ExportCLS.OutOfTownGames.Clear()
        End If
        For iOTSGameCounter As Integer = 1 To 4
            Dim sOTSURL As String = ""

            ' An unconfigured slot leaves sOTSURL empty, and GetOTSJSON returns False for a blank
            ' URL, so that slot is skipped without a request.
            Build_OTS_URL(sOTSURL, iOTSGameCounter)

            Dim sOTSJSON As String = ""
            If GetOTSJSON(sOTSJSON, sOTSURL) Then
                If Not sOTSJSON.Trim = "" Then

                    Select Case iOTSGameCounter
                        Case 1
                            GetSchedGamePk(sOTSJSON)
                            ' Any slot that returns a non-blank schedule sets the flag, so with at
                            ' least one working slot the export runs on every tick even when
                            ' nothing changed.
                            bChangeToXML = True
                        Case 2
                            GetSchedGamePk(sOTSJSON)
                            bChangeToXML = True
                        Case 3
                            GetSchedGamePk(sOTSJSON)
                            bChangeToXML = True
                        Case 4
                            GetSchedGamePk(sOTSJSON)
                            bChangeToXML = True
                    End Select

                End If
            End If 'otherwise, probalby out of date or no game on / etc.

            ' Lets the form repaint between the up to four sequential web calls, which run on the
            ' UI thread.
            Application.DoEvents()
        Next

        'Write XML
        If bChangeToXML Then
            ExportGameXML()
            Export_CurrentBatter()
        End If

        Finally
        ' Runs even after an exception in the Try block, so one failed step never leaves polling
        ' switched off.
        tmrReadStats.Enabled = True ' return now

        If tmrReadStats.Enabled Then
            lblTimerState.Text = "Running"
        Else
            lblTimerState.Text = "Stopped"
        End If
        End Try
    End Sub

#End Region

#Region "OTS Schedule / Game feed"

    ''' <summary>
    ''' Builds a schedule query for one of the four out-of-town slots, using the past-game picker
    ''' date when that box is ticked and today otherwise. E.g. slot 1 with league 1 and team 147
    ''' gives
    ''' ...schedule/?season=&lt;year&gt;&amp;date=&lt;MM/dd/yyyy&gt;&amp;sportId=1&amp;teamId=147&amp;hydrate=linescore(matchup).
    ''' </summary>
    Private Sub Build_OTS_URL(ByRef URL As String, ByRef iOTSGameSlot As Integer)
        'building schedule URL
        Dim sBaseURL As String = ""

        Dim sSeason As String = Now.Year.ToString
        Dim sDate As String

        'CHECK DATES
        If chkUsePastGame.Checked Then
            ' Season is taken from the picker's year so a past game is looked up in its own season
            ' rather than the current one.
            sDate = dtpPastGame.Value.ToString("MM'/'dd'/'yyyy")
            sSeason = dtpPastGame.Value.ToString("yyyy")

            sBaseURL = "https://statsapi.mlb.com/api/v1/schedule/?season=" & sSeason & "&date=" & sDate

        Else

            sDate = Now.Date.ToString("MM'/'dd'/'yyyy")

            'USE TODAYS DATE
            sBaseURL = "https://statsapi.mlb.com/api/v1/schedule/?season=" & sSeason & "&date=" & sDate

        End If

        Dim sSuffix As String = "&hydrate=linescore(matchup)"


        Dim bGameFound As Boolean = False
        Select Case iOTSGameSlot
            Case 1
                If txtOTS_League_ID_1.Text <> "" And txtOTS_Team_ID_1.Text <> "" Then
                    ' IsNumeric is tested on the untrimmed text, but the trimmed text is what goes
                    ' into the URL.
                    If IsNumeric(txtOTS_League_ID_1.Text) And IsNumeric(txtOTS_Team_ID_1.Text) Then

                        sBaseURL = sBaseURL & "&sportId=" & txtOTS_League_ID_1.Text.Trim
                        sBaseURL = sBaseURL & "&teamId=" & txtOTS_Team_ID_1.Text.Trim
                        bGameFound = True

                    End If
                End If
            Case 2
                If txtOTS_League_ID_2.Text <> "" And txtOTS_Team_ID_2.Text <> "" Then
                    If IsNumeric(txtOTS_League_ID_2.Text) And IsNumeric(txtOTS_Team_ID_2.Text) Then

                        sBaseURL = sBaseURL & "&sportId=" & txtOTS_League_ID_2.Text.Trim
                        sBaseURL = sBaseURL & "&teamId=" & txtOTS_Team_ID_2.Text.Trim
                        bGameFound = True

                    End If
                End If
            Case 3
                If txtOTS_League_ID_3.Text <> "" And txtOTS_Team_ID_3.Text <> "" Then
                    If IsNumeric(txtOTS_League_ID_3.Text) And IsNumeric(txtOTS_Team_ID_3.Text) Then

                        sBaseURL = sBaseURL & "&sportId=" & txtOTS_League_ID_3.Text.Trim
                        sBaseURL = sBaseURL & "&teamId=" & txtOTS_Team_ID_3.Text.Trim
                        bGameFound = True

                    End If
                End If
            Case 4
                If txtOTS_League_ID_4.Text <> "" And txtOTS_Team_ID_4.Text <> "" Then
                    If IsNumeric(txtOTS_League_ID_4.Text) And IsNumeric(txtOTS_Team_ID_4.Text) Then

                        sBaseURL = sBaseURL & "&sportId=" & txtOTS_League_ID_4.Text.Trim
                        sBaseURL = sBaseURL & "&teamId=" & txtOTS_Team_ID_4.Text.Trim
                        bGameFound = True

                    End If
                End If
        End Select

        ' URL is assigned only when the slot is usable; otherwise the caller's value (empty in the
        ' tick) is left as it was.
        If bGameFound Then
            sBaseURL = sBaseURL & sSuffix
            URL = sBaseURL
        End If
    End Sub
    Private Function GetOTSJSON(ByRef sJSON As String, ByVal sURL As String) As Boolean
        If sURL.Trim = "" Then Return False

        AddMessageToLog("Loading OTS JSON from " & sURL, False)

        Try

            ' Sets the protocol for the whole process, so every later request, including the
            ' boxscore fetch, uses TLS 1.2.
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12 'Need to force TSL 1.2 - sometimes causes error
            Dim loHTTPReq As HttpWebRequest = CType(WebRequest.Create(sURL), HttpWebRequest)
            loHTTPReq.Method = "GET"

            Try
                Dim loHTTPResp As HttpWebResponse = CType(loHTTPReq.GetResponse(), HttpWebResponse)
                Dim loRespStream As Stream
                Dim loSR As StreamReader
                Dim lcHTML As String = ""
                ' HttpWebRequest throws a WebException for 4xx and 5xx replies, so this Else only
                ' sees other non-OK statuses such as 204 and treats them as no data.
                If loHTTPResp.StatusCode = HttpStatusCode.OK Then
                    loRespStream = loHTTPResp.GetResponseStream()
                    loSR = New StreamReader(loRespStream)
                    lcHTML = loSR.ReadToEnd()
                    loSR.Close()
                    loSR.Dispose()
                    loRespStream.Close()
                Else
                    AddMessageToLog("StatusCode : " & loHTTPResp.StatusCode.ToString, True)
                    lcHTML = ""
                End If

                loRespStream = Nothing
                loHTTPResp.Close()
                loHTTPResp = Nothing
                loHTTPReq = Nothing

                ' True only for a non-blank body; on any other result sJSON is left untouched, so
                ' the caller must initialise it.
                If lcHTML.Trim <> "" Then
                    sJSON = lcHTML
                    Return True
                Else
                    Return False
                End If

            Catch ehWeb As Exception

                ' Request failures are logged and reported as False, so the tick simply tries
                ' again on its next run.
                If Not ehWeb.Message Is Nothing Then
                    AddMessageToLog(ehWeb.Message, True)
                End If
                ' if exception = 500 internal = can still try again
                Return False
            End Try

        Catch ex As Exception

            If Not ex.Message Is Nothing Then
                AddMessageToLog(ex.Message, True)
            End If

            Return False
        End Try
    End Function

    '''Get Schedule JSON
    Private Sub GetSchedGamePk(ByVal sSched_JSON As String)
        AddMessageToLog("GetSchedGamePk", False)

        ' A schedule that fails to parse is dropped silently, with no log entry, and no game feeds
        ' are fetched for that slot.
        If Not String.IsNullOrEmpty(sSched_JSON) Then
            Dim sched_Obj As JObject = Nothing

            Dim bHadErrors As Boolean
            Try
                sched_Obj = JObject.Parse(sSched_JSON)
            Catch ex As Exception
                bHadErrors = True
            End Try

            If bHadErrors = False Then
                If Not sched_Obj Is Nothing Then

                    Dim listGamePk As New List(Of String)
                    ExtractOTSGamePks(sched_Obj, listGamePk)

                    'Now check each game#!
                    If Not listGamePk Is Nothing AndAlso listGamePk.Count > 0 Then
                        Dim sTmpGamePk As String = ""
                        For Each sTmpGamePk In listGamePk.ToList
                            ' Each game pk gathered by ExtractOTSGamePks is trimmed and lowercased
                            ' into a live feed URL, and the feeds are fetched one after another
                            ' inside the same tick.
                            Dim sURL As String = "http://statsapi.mlb.com/api/v1.1/game/" & sTmpGamePk.Trim.ToLower & "/feed/live"

                            Dim sGameJSON As String = ""
                            ' A feed that fails or comes back blank skips only that game; the
                            ' remaining pks in the list are still tried.
                            If GetOTSGameGUMBO_JSON(sURL, sGameJSON) Then

                                If Not String.IsNullOrEmpty(sGameJSON) Then
                                    Me.ParseOTS_JSON(sGameJSON)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same request, status and cleanup handling as GetOTSJSON, but for a single game's live feed;
    ''' True only when a non-blank body was read into sOTSJSON.
    ''' </summary>
    Private Function GetOTSGameGUMBO_JSON(ByVal sURL As String, ByRef sOTSJSON As String) As Boolean

        AddMessageToLog("Loading OTS JSON from " & sURL, False)

        Try

            ' Set again here because this method can be reached without going through GetOTSJSON
            ' first.
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12 'Need to force TSL 1.2 - sometimes causes error
            Dim loHTTPReq As HttpWebRequest = CType(WebRequest.Create(sURL), HttpWebRequest)
            loHTTPReq.Method = "GET"

            Try
                Dim loHTTPResp As HttpWebResponse = CType(loHTTPReq.GetResponse(), HttpWebResponse)
                Dim loRespStream As Stream
                Dim loSR As StreamReader
                Dim lcHTML As String = ""
                If loHTTPResp.StatusCode = HttpStatusCode.OK Then

                    loRespStream = loHTTPResp.GetResponseStream()
                    loSR = New StreamReader(loRespStream)
                    lcHTML = loSR.ReadToEnd()
                    loSR.Close()
                    loSR.Dispose()
                    loRespStream.Close()
                Else
                    AddMessageToLog("StatusCode : " & loHTTPResp.StatusCode.ToString, True)
                    lcHTML = ""

                End If

                loRespStream = Nothing
                loHTTPResp.Close()
                loHTTPResp = Nothing
                loHTTPReq = Nothing

                If lcHTML.Trim <> "" Then
                    sOTSJSON = lcHTML
                    Return True
                Else
                    Return False
                End If

            Catch ehWeb As Exception
                If Not ehWeb.Message Is Nothing Then
                    AddMessageToLog(ehWeb.Message, True)
                End If

                Return False
            End Try

        Catch ex As Exception
            If Not ex.Message Is Nothing Then
                AddMessageToLog(ex.Message, True)
            End If
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Parses one live-feed document and passes it to ExtractOTSGameValues; malformed JSON is
    ''' skipped without a log entry.
    ''' </summary>
    Private Sub ParseOTS_JSON(ByVal sJSON As String)
        AddMessageToLog("ParseBoxScoreJSON", False)

        If Not String.IsNullOrEmpty(sJSON) Then
            'Here we need to create our object from the json:

            Dim boxscore_GUMBO_OBj As New JObject
            ' Starts as False, so the extraction runs only when JObject.Parse did not throw.
            Dim bHadErrors As Boolean
            Try
                boxscore_GUMBO_OBj = JObject.Parse(sJSON)
            Catch ex As Exception
                bHadErrors = True
            End Try

            If bHadErrors = False Then
                If Not boxscore_GUMBO_OBj Is Nothing Then

                    ExtractOTSGameValues(boxscore_GUMBO_OBj)

                End If
            End If
        End If
    End Sub

#End Region

End Class
