' Downloads game JSON from a stats web API, keeps local copies on disk, and parses the JSON into
' the shared ExportCLS object. For out-of-town games, ExtractOTSGamePks picks at most one gamePk
' from a list of games, GetOTSGameGUMBO_JSON fetches a feed from a given URL, and ParseOTS_JSON
' hands the parsed object to ExtractOTSGameValues, which appends one clsGameStatus to
' ExportCLS.OutOfTownGames. For the main game, GetBoxscoreJSON builds the live-feed URL from the
' settings and a gamePk, and ParseBoxScoreJSON runs the extract and read helpers in a fixed order
' before setting the recent and current batter and pitcher. Network and parse failures are logged
' through AddMessageToLog and become a False result or a skipped step rather than an exception.
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports System.Math
Imports System.Threading

Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Fetches the body at sURL with a GET and returns True only when the status is OK and the body
    ''' has non-blank text. Only then is sOTSJSON overwritten, so on any failure the caller's string
    ''' keeps its old value.
    ''' </summary>
    Private Function GetOTSGameGUMBO_JSON(sURL As String, ByRef sOTSJSON As String) As Boolean

        AddMessageToLog("Loading OTS JSON from " & sURL, False)

        Try
            ' ServicePointManager.SecurityProtocol is process-wide, so this assignment forces TLS
            ' 1.2 for every later HTTP connection in the program, not just this request.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' With Option Strict off, the WebRequest result is converted implicitly. A malformed
            ' URL, or one whose scheme does not yield an HttpWebRequest, throws here and lands in
            ' the outer Catch.
            Dim Req As HttpWebRequest = WebRequest.Create(sURL)
            Req.Method = "GET"
            ' Timeout bounds the wait for the response and ReadWriteTimeout each read of the body,
            ' both at 5000 ms, so a stalled server makes GetResponse or ReadToEnd throw instead of
            ' blocking indefinitely.
            Req.Timeout = 5000
            Req.ReadWriteTimeout = 5000

            Try
                ' GetResponse throws a WebException for error statuses such as 404 or 500, so
                ' those, like timeouts and name-resolution failures, end in the inner Catch and
                ' never reach the StatusCode test below.
                Dim respS As HttpWebResponse = Req.GetResponse()

                Dim DataStream As Stream
                Dim content As String = ""

                If respS.StatusCode = HttpStatusCode.OK Then
                    ' Read the data from the request.
                    DataStream = respS.GetResponseStream()

                    Dim reader As New StreamReader(DataStream)
                    ' Read the content.
                    content = reader.ReadToEnd()

                    ' Cleanup the streams and the response.
                    reader.Close()
                    reader.Dispose()

                    DataStream.Close()
                Else
                    ' Reached only for status codes that GetResponse does not throw on, such as a
                    ' 2xx other than 200. The body is not read, and the function returns False.
                    AddMessageToLog("StatusCode : " & respS.StatusCode.ToString, True)
                    content = ""
                End If

                DataStream = Nothing
                respS.Close()
                respS = Nothing
                Req = Nothing

                ' A body of only spaces or line breaks counts as no data: for example "  " trims
                ' to "" and returns False without touching sOTSJSON.
                If content.Trim <> "" Then
                    sOTSJSON = content
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    AddMessageToLog(ex.Message, True)
                End If
                Return False
            End Try

        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                AddMessageToLog(ex.Message, True)
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Parses sJSON and passes the object to ExtractOTSGameValues. Nothing, an empty string or text
    ''' that fails to parse ends the method silently, with no log entry for the parse error and
    ''' nothing added to OutOfTownGames.
    ''' </summary>
    Private Sub ParseOTS_JSON(sJSON As String)

        AddMessageToLog("ParseBoxScoreJSON", False)

        Dim bParseError As Boolean

        If String.IsNullOrEmpty(sJSON) = False Then
            ' The new JObject is only a placeholder that JObject.Parse replaces. Parse throws when
            ' the root is not an object, so a JSON array such as "[1,2]" sets bParseError and is
            ' skipped.
            Dim BoxScoreJSON As New JObject
            Try
                BoxScoreJSON = JObject.Parse(sJSON)

            Catch ex As Exception
                bParseError = True
            End Try

            If bParseError = False Then
                If BoxScoreJSON IsNot Nothing Then
                    ExtractOTSGameValues(BoxScoreJSON)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds one clsGameStatus from fixed JSONPath lookups, storing each value as its token text,
    ''' so runs of 3 become "3". An absent path makes SelectToken return Nothing and leaves that
    ''' field as the clsGameStatus constructor set it. bError is shared by every lookup and never
    ''' cleared. Once one SelectToken throws, later plain fields are skipped, the runner, batter and
    ''' pitcher blocks fall into their Else branches and are blanked, and the status is not appended
    ''' at the end.
    ''' </summary>
    Private Sub ExtractOTSGameValues(ByRef _JObject As JObject)

        AddMessageToLog("Extract OTS Values", False)

        Dim _JToken As JToken = Nothing
        Dim bError As Boolean = False

        Dim gameStatus As New clsGameStatus

        Try
            _JToken = _JObject.SelectToken("$.gameData.status.abstractGameState")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.abstractGameState = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.gameData.status.detailedState")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.detailedState = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.gameData.teams.home.shortName")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.homeName = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.gameData.teams.away.shortName")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.guestName = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.currentInning")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.currentInning = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.inningState")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.inningState = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.currentInningOrdinal")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.currentInningOrdinal = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.isTopInning")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            ' ToString on a boolean token gives "True" or "False", which is the form isTopInning
            ' receives here.
            gameStatus.isTopInning = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.home.runs")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Home_Runs = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.away.runs")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Guest_Runs = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.home.hits")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Home_Hits = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.away.hits")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Guest_Hits = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.home.errors")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Home_Errors = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.away.errors")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Guest_Errors = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.home.leftOnBase")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Home_LOB = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.away.leftOnBase")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Guest_LOB = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.balls")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Balls = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.strikes")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Strikes = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.outs")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Outs = _JToken.ToString
        End If

        Try
            ' Whether the runner path resolves decides occupancy. A postOnFirst object with a
            ' fullName marks first base occupied, while a missing path makes SelectToken return
            ' Nothing, marks the base empty and clears the name.
            _JToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.postOnFirst.fullName")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Bases_1st_Occupied = True
            ' An empty name still counts as occupied, but Bases_1st_LastName then keeps its
            ' earlier value. SplitFullNameIntoFirstLast takes sLast as its second argument and
            ' sFirst as its third, so argument order matters when editing these calls.
            If _JToken.ToString <> "" Then
                Dim sName As String = _JToken.ToString
                Dim sFirst As String = ""
                Dim sLast As String = ""

                SplitFullNameIntoFirstLast(sName, sLast, sFirst)
                gameStatus.Bases_1st_LastName = sLast
            End If
        Else
            gameStatus.Bases_1st_Occupied = False
            gameStatus.Bases_1st_LastName = ""
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.postOnSecond.fullName")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Bases_2nd_Occupied = True
            If _JToken.ToString <> "" Then
                Dim sName As String = _JToken.ToString
                Dim sFirst As String = ""
                Dim sLast As String = ""

                SplitFullNameIntoFirstLast(sName, sLast, sFirst)
                gameStatus.Bases_2nd_LastName = sLast
            End If
        Else
            gameStatus.Bases_2nd_Occupied = False
            gameStatus.Bases_2nd_LastName = ""
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.postOnThird.fullName")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            gameStatus.Bases_3rd_Occupied = True
            If _JToken.ToString <> "" Then
                Dim sName As String = _JToken.ToString
                Dim sFirst As String = ""
                Dim sLast As String = ""

                SplitFullNameIntoFirstLast(sName, sLast, sFirst)
                gameStatus.Bases_3rd_LastName = sLast
            End If
        Else
            gameStatus.Bases_3rd_Occupied = False
            gameStatus.Bases_3rd_LastName = ""
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.batter.fullName")
        Catch ex As Exception
            bError = True
        End Try
        ' Unlike the runner blocks, an empty batter name leaves all three batter fields untouched,
        ' while a missing path blanks them. BatterFullName stores sName as it stands after the
        ' split call.
        If bError = False And _JToken IsNot Nothing Then
            If _JToken.ToString <> "" Then
                Dim sName As String = _JToken.ToString
                Dim sFirst As String = ""
                Dim sLast As String = ""

                SplitFullNameIntoFirstLast(sName, sLast, sFirst)
                gameStatus.BatterFullName = sName
                gameStatus.BatterFirsttName = sFirst
                gameStatus.BatterLastName = sLast
            End If
        Else
            gameStatus.BatterFullName = ""
            gameStatus.BatterFirsttName = ""
            gameStatus.BatterLastName = ""
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.pitcher.fullName")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then
            If _JToken.ToString <> "" Then
                Dim sName As String = _JToken.ToString
                Dim sFirst As String = ""
                Dim sLast As String = ""

                SplitFullNameIntoFirstLast(sName, sLast, sFirst)
                gameStatus.PitcherFullName = sName
                gameStatus.PitcherFirsttName = sFirst
                gameStatus.PitcherLastName = sLast
            End If
        Else
            gameStatus.PitcherFullName = ""
            gameStatus.PitcherFirsttName = ""
            gameStatus.PitcherLastName = ""
        End If

        ' The status is appended only if no lookup threw and ExportCLS exists; otherwise it is
        ' discarded. The list is not cleared here, so each successful call adds one more entry.
        If bError = False And ExportCLS IsNot Nothing Then
            ExportCLS.OutOfTownGames.Add(gameStatus)
        End If

    End Sub

    ''' <summary>
    ''' Chooses at most one gamePk from the games listed under dates[0] and appends it to pkList,
    ''' which must already exist. When totalGames is 1, the first game is taken whatever its state.
    ''' Otherwise games are walked in index order, and the first whose abstractGameState is neither
    ''' "final" nor "null" wins. If none qualifies and the game at the last index is final, that
    ''' game is taken. For example, states Final, Live, Preview choose index 1, and Final, Final
    ''' choose index 1 too.
    ''' </summary>
    Private Sub ExtractOTSGamePks(ByRef _JObject As JObject, ByRef pkList As List(Of String))

        AddMessageToLog("Extract OTS GamePk List", False)

        Dim _JToken As JToken = Nothing
        Dim bError As Boolean = False

        Dim iGames As Integer = 0

        Try
            _JToken = _JObject.SelectToken("$.totalGames")
        Catch ex As Exception
            bError = True
        End Try
        If bError = False And _JToken IsNot Nothing Then

            ' IsNumeric accepts text that CInt cannot always fit: "1e10" overflows, so iGames
            ' becomes -1 and bError stops the scan, while "2.5" rounds to 2 by banker's rounding.
            ' Non-numeric text leaves iGames at 0, so the loop below runs from 0 to -1 and adds
            ' nothing.
            If IsNumeric(_JToken.ToString) = True Then
                Try
                    iGames = CInt(_JToken.ToString)
                Catch ex As Exception
                    iGames = -1
                    bError = True
                End Try
            End If

            If bError = False And iGames >= 0 Then

                If iGames = 1 Then
                    Try
                        _JToken = _JObject.SelectToken("$.dates[0].games[0].gamePk")
                    Catch ex As Exception
                        bError = True
                    End Try
                    ' An empty gamePk is also rejected here. When the test fails, the method falls
                    ' through and returns with pkList unchanged.
                    If bError = False AndAlso _JToken IsNot Nothing AndAlso _JToken.ToString <> "" Then
                        pkList.Add(_JToken.ToString)

                        Return
                    End If
                Else
                    Dim i As Integer = 0
                    ' Any Exit For ends the scan with nothing added. Otherwise the loop ends
                    ' through a Return right after one gamePk is added.
                    For i = 0 To iGames - 1 Step 1
                        Try
                            _JToken = _JObject.SelectToken("$.dates[0].games[" & i.ToString & "].status.abstractGameState")
                        Catch ex As Exception
                            bError = True
                            Exit For
                        End Try
                        ' A game without a state, or past the end of the listed games, is passed
                        ' over like a "null" state.
                        If bError = False And _JToken IsNot Nothing Then
                            If _JToken.ToString.ToLower <> "null" Then
                                ' The comparisons are lower-cased, so "Final" and "FINAL" both
                                ' count as final. Any other state text, such as "Live", selects
                                ' this game.
                                If _JToken.ToString.ToLower <> "final" Then
                                    Try
                                        _JToken = _JObject.SelectToken("$.dates[0].games[" & i.ToString & "].gamePk")
                                    Catch ex As Exception
                                        bError = True
                                        Exit For
                                    End Try
                                    ' If this game has no gamePk, the scan stops instead of trying
                                    ' the next game.
                                    If bError = False And _JToken IsNot Nothing Then
                                        pkList.Add(_JToken.ToString)

                                        Return
                                    Else
                                        Exit For
                                    End If
                                ElseIf _JToken.ToString.ToLower = "final" Then
                                    ' A final game is chosen only at the last index, which makes
                                    ' it the fallback when every earlier game was final or had no
                                    ' state.
                                    If i = iGames - 1 Then
                                        Try
                                            _JToken = _JObject.SelectToken("$.dates[0].games[" & i.ToString & "].gamePk")
                                        Catch ex As Exception
                                            bError = True
                                            Exit For
                                        End Try
                                        If bError = False And _JToken IsNot Nothing Then
                                            pkList.Add(_JToken.ToString)
                                            Return
                                        Else
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Replaces the file at LocalOTSCopyPath with JSON. A failed delete is only logged, and
    ''' File.WriteAllText then overwrites the file anyway. An exception from the write itself is not
    ''' caught here and reaches the caller.
    ''' </summary>
    Private Sub WriteLocalCopyOf_OTSJSON(JSON As String)

        If File.Exists(LocalOTSCopyPath) = True Then
            AddMessageToLog("Local JSON file exists. Attempting delete..", False)
            Try
                File.Delete(LocalOTSCopyPath)
                AddMessageToLog("Local JSON File Delete Complete.", False)
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    AddMessageToLog(ex.Message, True)
                End If
            End Try

        End If

        File.WriteAllText(LocalOTSCopyPath, JSON)
        JSON = Nothing

        AddMessageToLog("Local JSON file written", False)

    End Sub

    ''' <summary>
    ''' Sets API_URL, declared outside this method, so it keeps the last URL after the call. The URL
    ''' is mySettings.StatsAPI_URL followed by "/api/v1.1/game/", gamePk and "/feed/live", so gamePk
    ''' "12345" ends the URL with "/game/12345/feed/live". The fetch and its result rules match
    ''' GetOTSGameGUMBO_JSON: it returns True and sets sJSON only for a 200 response with a
    ''' non-blank body.
    ''' </summary>
    Private Function GetBoxscoreJSON(ByRef sJSON As String, gamePk As String) As Boolean
        '	http://statsapi.mlb.com/api/v1.1/game/413923/feed/live


        API_URL = mySettings.StatsAPI_URL & "/api/v1.1/game/" & gamePk & "/feed/live"


        AddMessageToLog("Loading Boxscore JSON from " & API_URL, False)

        Try
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim Req As HttpWebRequest = WebRequest.Create(API_URL)
            Req.Method = "GET"
            Req.Timeout = 5000
            Req.ReadWriteTimeout = 5000

            Try
                Dim respS As HttpWebResponse = Req.GetResponse()

                Dim DataStream As Stream
                Dim content As String = ""

                If respS.StatusCode = HttpStatusCode.OK Then
                    ' Read the data from the request.
                    DataStream = respS.GetResponseStream()

                    Dim reader As New StreamReader(DataStream)
                    ' Read the content.
                    content = reader.ReadToEnd()

                    ' Cleanup the streams and the response.
                    reader.Close()
                    reader.Dispose()

                    DataStream.Close()
                Else
                    AddMessageToLog("StatusCode : " & respS.StatusCode.ToString, True)
                    content = ""
                End If

                DataStream = Nothing
                respS.Close()
                respS = Nothing
                Req = Nothing

                If content.Trim <> "" Then
                    sJSON = content
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    AddMessageToLog(ex.Message, True)
                End If
                Return False
            End Try

        Catch ex As Exception
            If ex.Message IsNot Nothing Then
                AddMessageToLog(ex.Message, True)
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' With bKeepHistory, the path gets the current minute and second appended without padding: at
    ''' 14:05:07 the suffix is "57", and at 14:15:30 it is "1530". The same suffix comes back every
    ''' hour, and an existing file of that name is deleted and rewritten, as the single file is when
    ''' bKeepHistory is False.
    ''' </summary>
    Private Sub WriteLocalCopyOfJSON(JSON As String, Optional bKeepHistory As Boolean = False)

        Dim sPath As String = ""

        If bKeepHistory = True Then
            sPath = LocalBoxScoreCopyPath & Now.Minute.ToString & Now.Second.ToString
        Else
            sPath = LocalBoxScoreCopyPath
        End If

        If File.Exists(sPath) = True Then
            AddMessageToLog("Local JSON file exists. Attempting delete..", False)
            Try
                File.Delete(sPath)
                AddMessageToLog("Local JSON File Delete Complete.", False)
            Catch ex As Exception
                If ex.Message IsNot Nothing Then
                    AddMessageToLog(ex.Message, True)
                End If
            End Try

        End If

        File.WriteAllText(sPath, JSON)
        JSON = Nothing

        AddMessageToLog("Local JSON file written", False)

    End Sub

    ''' <summary>
    ''' Parses the live feed and runs the helpers in a fixed order. Game values come first. Team
    ''' info and batting order follow for each side, called once with True and once with False. Then
    ''' come batter, pitcher, bench and bullpen IDs and rosters for "home" and "away". Only after
    ''' those are the current batter, pitcher and defending team located and the recent and current
    ''' players updated. Input that is empty or fails to parse leaves ExportCLS untouched.
    ''' </summary>
    Private Sub ParseBoxScoreJSON(sJSON As String)

        AddMessageToLog("ParseBoxScoreJSON", False)

        Dim bParseError As Boolean

        If String.IsNullOrEmpty(sJSON) = False Then
            Dim BoxScoreJSON As JObject = Nothing
            Try
                BoxScoreJSON = JObject.Parse(sJSON)

            Catch ex As Exception
                bParseError = True
            End Try

            If bParseError = False Then
                If BoxScoreJSON IsNot Nothing Then
                    ExtractGameValues(BoxScoreJSON)

                    ExtractTeamInfo(BoxScoreJSON, True)
                    ExtractBattingOrder(BoxScoreJSON, True)
                    ExtractTeamInfo(BoxScoreJSON, False)
                    ExtractBattingOrder(BoxScoreJSON, False)

                    ReadBatterIDs(BoxScoreJSON, "home")
                    ReadBatterIDs(BoxScoreJSON, "away")

                    ReadPitcherIDs(BoxScoreJSON, "home")
                    ReadPitcherIDs(BoxScoreJSON, "away")

                    ReadBenchIDs(BoxScoreJSON, "home")
                    ReadBenchIDs(BoxScoreJSON, "away")

                    ReadBullPenIDs(BoxScoreJSON, "home")
                    ReadBullPenIDs(BoxScoreJSON, "away")

                    BuildRosterAndStats(BoxScoreJSON, "home")
                    BuildRosterAndStats(BoxScoreJSON, "away")

                    Dim sBatterID As String = ""
                    Dim sPitcherID As String = ""
                    Dim sDefenseTeamID As String = ""
                    Dim sOffenseTeamID As String = ""

                    ' The four ID strings are filled by reference and start empty. Any ID the
                    ' helper leaves unset stays "", so the comparisons below then match only a
                    ' team whose API_ID is blank too.
                    LocateCurrentBatterPitcherTeamIDAtBat(BoxScoreJSON, sBatterID, sPitcherID, sDefenseTeamID, sOffenseTeamID)

                    ' Only the side whose API_ID matches sDefenseTeamID is updated, comparing
                    ' without case or surrounding spaces. If neither matches, both teams keep
                    ' their earlier RecentPitcher and RecentBatter.
                    Dim pitcher As New clsPlayer

                    '---------------------------------------------------------------------
                    '	SET RECENT PLAYER INFORMATION
                    '---------------------------------------------------------------------
                    If ExportCLS.HomeTeam.API_ID.Trim.ToLower = sDefenseTeamID.Trim.ToLower Then
                        ' The home side is defending here, so the pitcher is looked up among the
                        ' "home" players by the trimmed, lower-cased pitcher ID and stored as
                        ' HomeTeam.RecentPitcher.
                        ReadPitcherInfo(BoxScoreJSON, "home", sPitcherID.Trim.ToLower, pitcher)
                        If pitcher IsNot Nothing Then
                            ExportCLS.HomeTeam.RecentPitcher = pitcher
                        End If
                    ElseIf ExportCLS.GuestTeam.API_ID.Trim.ToLower = sDefenseTeamID.Trim.ToLower Then
                        ReadPitcherInfo(BoxScoreJSON, "away", sPitcherID.Trim.ToLower, pitcher)
                        If pitcher IsNot Nothing Then
                            ExportCLS.GuestTeam.RecentPitcher = pitcher
                        End If
                    End If

                    Dim batter As New clsPlayer
                    ' The batter is always taken from the side opposite the defending team: with
                    ' home defending, it is read from "away" and saved as GuestTeam.RecentBatter.
                    ' ReadBatterAtBats takes no side and fills the same player object after
                    ' ReadBatterInfo.
                    If ExportCLS.HomeTeam.API_ID.Trim.ToLower = sDefenseTeamID.Trim.ToLower Then
                        ReadBatterInfo(BoxScoreJSON, "away", sBatterID.Trim.ToLower, batter)
                        ReadBatterAtBats(BoxScoreJSON, sBatterID.Trim.ToLower, batter)

                        If batter IsNot Nothing Then
                            ExportCLS.GuestTeam.RecentBatter = batter
                        End If

                    ElseIf ExportCLS.GuestTeam.API_ID.Trim.ToLower = sDefenseTeamID.Trim.ToLower Then
                        ReadBatterInfo(BoxScoreJSON, "home", sBatterID.Trim.ToLower, batter)
                        ReadBatterAtBats(BoxScoreJSON, sBatterID.Trim.ToLower, batter)

                        If batter IsNot Nothing Then
                            ExportCLS.HomeTeam.RecentBatter = batter
                        End If

                    End If

                    AddMessageToLog("Home Pitcher = " & ExportCLS.HomeTeam.RecentPitcher.fullName, False)
                    AddMessageToLog("Home Batter = " & ExportCLS.HomeTeam.RecentBatter.fullName, False)
                    AddMessageToLog("Guest Pitcher = " & ExportCLS.GuestTeam.RecentPitcher.fullName, False)
                    AddMessageToLog("Guest Batter = " & ExportCLS.GuestTeam.RecentBatter.fullName, False)
                    '---------------------------------------------------------------------

                    'find out who's team is at bat

                    Dim sTeam As String = ""
                    Dim sOppositeTeam As String = ""

                    ' FindTeamAtBat writes the side at bat into sTeam. Only "home" or "away", in
                    ' any case and with surrounding spaces, set HomeAtBat and the opposite side.
                    ' Any other non-blank text leaves HomeAtBat as it was and sOppositeTeam empty,
                    ' so the current pitcher below is reset while the current batter is still
                    ' looked up under that text.
                    FindTeamAtBat(BoxScoreJSON, sTeam)

                    If sTeam.Trim <> "" Then

                        If sTeam.Trim.ToLower = "away" Then
                            'home team is NOT at bat
                            ExportCLS.HomeAtBat = False
                            sOppositeTeam = "home"
                        ElseIf sTeam.Trim.ToLower = "home" Then
                            'home team is at bat
                            ExportCLS.HomeAtBat = True
                            sOppositeTeam = "away"

                        End If
                    Else
                        ' A blank side resets everything: HomeAtBat becomes False and both sides
                        ' are empty, so the current batter and pitcher below become blank players.
                        sTeam = ""
                        sOppositeTeam = ""
                        ExportCLS.HomeAtBat = False
                    End If


                    'current batter that is at bat
                    If sBatterID.Trim <> "" And sTeam.Trim <> "" Then
                        ' CurrentBatter is replaced on every parse. When both the batter ID and
                        ' the side are known, it is a new player filled from sTeam's side;
                        ' otherwise it is an empty clsPlayer, so nothing from the previous batter
                        ' carries over.
                        Dim currentBatter As New clsPlayer
                        ReadBatterInfo(BoxScoreJSON, sTeam, sBatterID.Trim.ToLower, currentBatter)

                        ReadBatterAtBats(BoxScoreJSON, sBatterID.Trim.ToLower, currentBatter)


                        ExportCLS.CurrentBatter = currentBatter
                    Else
                        ExportCLS.CurrentBatter = New clsPlayer
                    End If

                    'current pitcher
                    If sPitcherID.Trim <> "" And sOppositeTeam.Trim <> "" Then
                        Dim currentPitcher As New clsPlayer
                        ' The pitcher comes from the fielding side, the opposite of sTeam: with
                        ' "home" at bat, it is read from "away".
                        ReadPitcherInfo(BoxScoreJSON, sOppositeTeam, sPitcherID.Trim.ToLower, currentPitcher)
                        ExportCLS.CurrentPitcher = currentPitcher
                    Else
                        If ExportCLS IsNot Nothing Then
                            ExportCLS.CurrentPitcher = New clsPlayer
                        End If
                    End If
                End If
            End If
        End If

    End Sub

End Class
