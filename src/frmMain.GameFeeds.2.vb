' Reads live baseball data from the MLB stats API feeds into the form's export state and keeps
' local copies of the raw JSON. Out-of-town games go through ExtractOTSGamePks and
' ExtractOTSGameValues. ExtractOTSGamePks picks one game pk from a schedule object.
' ExtractOTSGameValues turns a game feed into a clsGameStatus and appends it to
' ExportCLS.OutOfTownGames. For the main game, GetBoxscoreJSON fetches the live feed for the pk
' typed in txtGamePk, and WriteLocalCopyOfJSON can save such text. ParseBoxScoreJSON takes feed
' text and fills team, roster, recent and current batter and pitcher data on ExportCLS, using
' ReadBatterAtBats for a batter's latest plays. ExportCLS, API_URL and the local file paths are
' form-level state shared by these methods.
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Web

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies game state, line score, count, base runners, batter and pitcher from one game feed
    ''' object into a new clsGameStatus, storing each value as its token text. Every read follows
    ''' the same pattern, and SelectToken returns Nothing for a missing path, which leaves that
    ''' field at its default. Any read that throws sets bError, and nothing clears it. After the
    ''' first failure all later plain fields are skipped, the base, batter and pitcher fields take
    ''' their clearing branches, and the status is not added at the end.
    ''' </summary>
    Private Sub ExtractOTSGameValues(ByRef _JObject As Newtonsoft.Json.Linq.JObject)
        '1) abstractGameState
        '2) detailedState
        '3) homeName
        '4) awayName
        '5) currentInning
        '6) inningState
        '7) currentInningOrdinal
        '8) isTopInning
        '9) homeRuns
        ' <> homeHits
        ' <> homeErrors
        ' <> homeLOB
        '10) awayRuns
        ' <> awayHits
        ' <> awayErrors
        ' <> awayLOB
        '11) outs
        '12) postOnFirstLast - bat1stOccupied - bat1stLastName
        '13) postOnSecondLast - bat2ndOccupied - bat2ndLastName
        '14) postOnThirdLast - bat3rdOccupied - bat3rdLastName
        '15) batterFullName - batterFirstName - batterLastName
        '16) pitcherFullName - pitcherFirstName - pitcherLastName
        AddMessageToLog("Extract OTS Values", False)

        ' grab values for first game
        Dim _JToken_GameCheck As Newtonsoft.Json.Linq.JToken = Nothing
        Dim bError As Boolean = False

        ' Filled field by field below and handed to ExportCLS only if no read threw.
        Dim _GameStatus As New clsGameStatus

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.gameData.status.abstractGameState")
        Catch ex As Exception
            bError = True
        End Try
        ' Both must hold: no read has thrown so far in this method, and the path exists in the
        ' feed.
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.abstractGameState = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.gameData.status.detailedState")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.detailedState = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.gameData.teams.home.shortName")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.homeName = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.gameData.teams.away.shortName")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.guestName = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.currentInning")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            ' Numbers and booleans are kept as the token's text; no conversion happens here.
            _GameStatus.currentInning = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.inningState")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.inningState = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.currentInningOrdinal")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.currentInningOrdinal = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.isTopInning")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.isTopInning = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.teams.home.runs")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.Home_Runs = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.teams.away.runs")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.Guest_Runs = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.teams.home.hits")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.Home_Hits = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.teams.away.hits")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.Guest_Hits = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.teams.home.errors")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.Home_Errors = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.teams.away.errors")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.Guest_Errors = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.teams.home.leftOnBase")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.Home_LOB = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.teams.away.leftOnBase")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.Guest_LOB = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.balls")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.Balls = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.strikes")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.Strikes = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.linescore.outs")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            _GameStatus.Outs = _JToken_GameCheck.ToString

        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.postOnFirst.fullName")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            ' A runner counts as on first whenever the name token exists, even if its text is
            ' empty. In that case Bases_1st_LastName keeps its default instead of being set.
            _GameStatus.Bases_1st_Occupied = True
            If (Not _JToken_GameCheck.ToString = "") Then
                Dim sFullName As String = _JToken_GameCheck.ToString
                Dim sFirstName As String = ""
                Dim sLastName As String = ""
                ' Arguments go last name before first name; only the last name is kept for a
                ' runner.
                SplitFullNameIntoFirstLast(sFullName, sLastName, sFirstName)
                _GameStatus.Bases_1st_LastName = sLastName
            End If

        Else
            ' Runs both when the token is missing and when any earlier read has failed, so an
            ' earlier error shows the base as empty.
            _GameStatus.Bases_1st_Occupied = False
            _GameStatus.Bases_1st_LastName = ""
        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.postOnSecond.fullName")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            ' Same rule as first base: the token's presence, not its text, marks the base
            ' occupied.
            _GameStatus.Bases_2nd_Occupied = True
            If (Not _JToken_GameCheck.ToString = "") Then
                Dim sFullName As String = _JToken_GameCheck.ToString
                Dim sFirstName As String = ""
                Dim sLastName As String = ""
                SplitFullNameIntoFirstLast(sFullName, sLastName, sFirstName)
                _GameStatus.Bases_2nd_LastName = sLastName
            End If

        Else
            _GameStatus.Bases_2nd_Occupied = False
            _GameStatus.Bases_2nd_LastName = ""
        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.postOnThird.fullName")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            ' Same rule as first and second base.
            _GameStatus.Bases_3rd_Occupied = True
            If (Not _JToken_GameCheck.ToString = "") Then
                Dim sFullName As String = _JToken_GameCheck.ToString
                Dim sFirstName As String = ""
                Dim sLastName As String = ""
                SplitFullNameIntoFirstLast(sFullName, sLastName, sFirstName)
                _GameStatus.Bases_3rd_LastName = sLastName
            End If

        Else
            _GameStatus.Bases_3rd_Occupied = False
            _GameStatus.Bases_3rd_LastName = ""
        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.batter.fullName")
        Catch ex As Exception
            bError = True
        End Try
        ' Unlike the bases, an empty batter name leaves all three name fields at their defaults.
        ' Only a missing token or an earlier failure clears them to empty strings.
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            If (Not _JToken_GameCheck.ToString = "") Then
                Dim sFullName As String = _JToken_GameCheck.ToString
                Dim sFirstName As String = ""
                Dim sLastName As String = ""
                SplitFullNameIntoFirstLast(sFullName, sLastName, sFirstName)
                ' The full name is stored as read; first and last come from the split.
                _GameStatus.BatterFullName = sFullName
                _GameStatus.BatterFirsttName = sFirstName
                _GameStatus.BatterLastName = sLastName
            End If

        Else
            _GameStatus.BatterFullName = ""
            _GameStatus.BatterFirsttName = ""
            _GameStatus.BatterLastName = ""
        End If

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.pitcher.fullName")
        Catch ex As Exception
            bError = True
        End Try
        ' Same handling as the batter block, including the clearing on a missing token or earlier
        ' failure.
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            If (Not _JToken_GameCheck.ToString = "") Then
                Dim sFullName As String = _JToken_GameCheck.ToString
                Dim sFirstName As String = ""
                Dim sLastName As String = ""
                SplitFullNameIntoFirstLast(sFullName, sLastName, sFirstName)
                _GameStatus.PitcherFullName = sFullName
                _GameStatus.PitcherFirsttName = sFirstName
                _GameStatus.PitcherLastName = sLastName
            End If

        Else
            _GameStatus.PitcherFullName = ""
            _GameStatus.PitcherFirsttName = ""
            _GameStatus.PitcherLastName = ""
        End If

        ' Only a run with no thrown read adds the status; missing tokens alone do not block it.
        If Not bError Then
            'add the class to our main class
            If Not ExportCLS Is Nothing Then
                ' Each call appends a new entry, so processing the same feed twice adds that game
                ' twice.
                ExportCLS.OutOfTownGames.Add(_GameStatus)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Picks at most one game pk from a schedule object and appends it to pkList, looking only at
    ''' the games under dates[0]. With one game its pk is taken whatever its state. With more, the
    ''' first game whose state is present, not "null" and not "final" wins. If none qualifies, the
    ''' last game's pk is taken only when that game is final.
    ''' </summary>
    Private Sub ExtractOTSGamePks(ByRef _JObject As Newtonsoft.Json.Linq.JObject, ByRef pkList As List(Of String))

        AddMessageToLog("Extract OTS GamePk List", False)

        ' grab values for first game
        Dim _JToken_GameCheck As Newtonsoft.Json.Linq.JToken = Nothing
        ' Shared by every read in this method; once set, the search stops without adding anything.
        Dim bError As Boolean = False

        ' let's do the newer pk logic
        ' 1) if we find an in-progress or scheduled game, use that as our pk
        ' 2) if we run out of games, i.e. 2 of 2 are final, then use that game's pk

        Dim totalGames As Integer = 0

        Try
            _JToken_GameCheck = _JObject.SelectToken("$.totalGames")
        Catch ex As Exception
            bError = True
        End Try
        If (Not bError And Not _JToken_GameCheck Is Nothing) Then
            ' A non-numeric count leaves totalGames at 0. That falls to the loop branch, which
            ' reads no games, so nothing is added.
            If IsNumeric(_JToken_GameCheck.ToString) Then
                Try
                    totalGames = CInt(_JToken_GameCheck.ToString)
                Catch ex As Exception
                    ' -1 routes to the early exit just below.
                    totalGames = -1
                    bError = True
                End Try
            End If

            If (bError Or totalGames < 0) Then
                Exit Sub
            ElseIf totalGames = 1 Then
                ' use only the 1st game - 0
                Dim _GameStatus As New clsGameStatus

                Try
                    _JToken_GameCheck = _JObject.SelectToken("$.dates[0].games[0].gamePk")
                Catch ex As Exception
                    bError = True
                End Try
                ' With a single game its state is not checked; the pk is added only when the token
                ' is present and its text is not empty.
                If (Not bError And Not _JToken_GameCheck Is Nothing And Not _JToken_GameCheck.ToString = "") Then
                    pkList.Add(_JToken_GameCheck.ToString)
                    Exit Sub
                End If
            Else
                ' go through the 2 loops, check status, grab pk when we know what we want
                For gCtr As Integer = 0 To totalGames - 1
                    Dim _GameStatus As New clsGameStatus

                    ' Example: three games with states Final, Live, Preview add the pk of games[1]
                    ' and stop. Final, Final, Final add the pk of games[2] once the loop reaches
                    ' the last index.
                    Try
                        _JToken_GameCheck = _JObject.SelectToken("$.dates[0].games[" & gCtr.ToString & "].status.abstractGameState")
                    Catch ex As Exception
                        bError = True
                    End Try
                    ' A throwing read ends the search with pkList unchanged.
                    If (bError) Then
                        Exit For
                    Else
                        ' State checks ignore case. A missing state, or one whose text is "null",
                        ' is passed over and the loop moves to the next game.
                        If _JToken_GameCheck IsNot Nothing AndAlso Not _JToken_GameCheck.ToString.ToLower = "null" Then
                            ' Any state other than final, such as live or preview, is taken at
                            ' once.
                            If Not _JToken_GameCheck.ToString.ToLower = "final" Then
                                ' if live, preview or some other - take ist
                                Try
                                    _JToken_GameCheck = _JObject.SelectToken("$.dates[0].games[" & gCtr.ToString & "].gamePk")
                                Catch ex As Exception
                                    bError = True
                                End Try
                                ' A missing pk for the chosen game ends the search rather than
                                ' moving on to later games.
                                If (Not bError And Not _JToken_GameCheck Is Nothing) Then
                                    pkList.Add(_JToken_GameCheck.ToString)
                                    Exit Sub
                                Else
                                    Exit For
                                End If
                            ElseIf _JToken_GameCheck.ToString.ToLower = "final" Then
                                ' if its the last game of the series pack it and get out
                                If gCtr = (totalGames - 1) Then
                                    ' Final games before the last index are skipped; only the last
                                    ' game's pk is taken when it is final.
                                    Try
                                        _JToken_GameCheck = _JObject.SelectToken("$.dates[0].games[" & gCtr.ToString & "].gamePk")
                                    Catch ex As Exception
                                        bError = True
                                    End Try
                                    If (Not bError And Not _JToken_GameCheck Is Nothing) Then
                                        pkList.Add(_JToken_GameCheck.ToString)
                                        Exit Sub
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

    End Sub
    ''' <summary>
    ''' Replaces the out-of-town copy at LocalOTSCopyPath with the given text. A failed delete is
    ''' only logged and the write is still tried. WriteAllText overwrites an existing file anyway,
    ''' and any exception it throws reaches the caller.
    ''' </summary>
    Private Sub WriteLocalCopyOf_OTSJSON(ByVal JSON As String)
        If System.IO.File.Exists(LocalOTSCopyPath) Then
            AddMessageToLog("Local JSON file exists. Attempting delete..", False)
            Try
                System.IO.File.Delete(LocalOTSCopyPath)
                AddMessageToLog("Local JSON File Delete Complete.", False)
            Catch ex As Exception
                If ex.Message IsNot Nothing Then AddMessageToLog(ex.Message, True)
            End Try
        End If
        System.IO.File.WriteAllText(LocalOTSCopyPath, JSON)
        ' Clears only this method's own reference; the caller's variable is untouched because the
        ' parameter is ByVal.
        JSON = Nothing
        AddMessageToLog("Local JSON file written", False)
    End Sub
    ''' <summary>
    ''' Downloads the live feed for the game pk typed in txtGamePk and returns it through sJSON.
    ''' Returns True only for a 200 response with a non-blank body. On any other outcome sJSON keeps
    ''' its old value and the reason is logged where one is available. The URL is also left in the
    ''' form field API_URL.
    ''' </summary>
    Private Function GetBoxscoreJSON(ByRef sJSON As String) As Boolean
        API_URL = "http://statsapi.mlb.com/api/v1.1/game/" & txtGamePk.Text.ToString & "/feed/live"
        AddMessageToLog("Loading Boxscore JSON from " & API_URL, False)
        Try
            ' Sets the protocol for the whole process, so it affects every later request made
            ' through ServicePointManager, not just this one.
            System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
            Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(API_URL)
            request.Method = "GET"
            Try
                Dim responseStream As System.IO.Stream
                Dim response As System.Net.WebResponse
                ' HttpWebRequest throws a WebException for error status codes, so those usually
                ' reach the inner Catch rather than the Else branch below.
                response = request.GetResponse()
                Dim FormattedJSONvalues As String = ""
                Dim webCode As System.Net.HttpStatusCode
                With CType(response, System.Net.HttpWebResponse)
                    webCode = .StatusCode
                    If webCode = System.Net.HttpStatusCode.OK Then
                        responseStream = .GetResponseStream
                        Dim reader As New System.IO.StreamReader(responseStream)
                        FormattedJSONvalues = reader.ReadToEnd
                        reader.Close()
                        reader.Dispose()
                        responseStream.Close()
                    Else
                        AddMessageToLog("StatusCode : " & .StatusCode.ToString, True)
                        FormattedJSONvalues = ""
                    End If
                End With
                responseStream = Nothing
                response.Close()
                response = Nothing
                request = Nothing

                ' A body of only whitespace counts as failure, the same as an empty one.
                If FormattedJSONvalues.Trim <> "" Then
                    sJSON = FormattedJSONvalues
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception 'Our HTTP request failed
                If ex.Message IsNot Nothing Then AddMessageToLog(ex.Message, True)
                Return False
            End Try
        Catch ex As Exception
            ' Catches failures before the request is sent, such as WebRequest.Create rejecting a
            ' URL built from bad text-box input.
            If ex.Message IsNot Nothing Then AddMessageToLog(ex.Message, True)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Saves feed text to LocalBoxScoreCopyPath. With bKeepHistory it saves to that path plus a
    ''' minute-and-second suffix, so saves in different seconds land in separate files.
    ''' </summary>
    Private Sub WriteLocalCopyOfJSON(ByVal JSON As String, Optional bKeepHistory As Boolean = False)
        Dim addHistoricTime As String = ""

        If bKeepHistory Then
            ' The digits are appended with no padding or separator, after any extension. Minute 5
            ' and second 7 give the path followed by "57". The same minute and second in a later
            ' hour produce the same name and replace that file.
            addHistoricTime = LocalBoxScoreCopyPath & Now.Minute.ToString & Now.Second.ToString
        Else
            addHistoricTime = LocalBoxScoreCopyPath
        End If

        ' Same delete-then-write sequence as the out-of-town copy; a failed delete is logged and
        ' the write is still attempted.
        If System.IO.File.Exists(addHistoricTime) Then
            AddMessageToLog("Local JSON file exists. Attempting delete..", False)
            Try
                System.IO.File.Delete(addHistoricTime)
                AddMessageToLog("Local JSON File Delete Complete.", False)
            Catch ex As Exception
                If ex.Message IsNot Nothing Then AddMessageToLog(ex.Message, True)
            End Try
        End If
        System.IO.File.WriteAllText(addHistoricTime, JSON)
        JSON = Nothing
        AddMessageToLog("Local JSON file written", False)
    End Sub
    ''' <summary>
    ''' Parses a live game feed and fills ExportCLS in a fixed order. It reads game values, then
    ''' team info and batting order for each flag value, the player id lists for both sides, and
    ''' then rosters and stats. Only after that are the recent and current players resolved. Empty
    ''' or unparsable text returns without changing anything.
    ''' </summary>
    Private Sub ParseBoxScoreJSON(ByVal sJSON As String)

        AddMessageToLog("ParseBoxScoreJSON", False)

        Dim bError As Boolean
        If Not String.IsNullOrEmpty(sJSON) Then
            Dim _JObject As Newtonsoft.Json.Linq.JObject = Nothing
            Try
                _JObject = Newtonsoft.Json.Linq.JObject.Parse(sJSON)
            Catch ex As Exception
                ' A parse failure is silent: nothing is logged and ExportCLS is left as it was.
                bError = True
            End Try
            If Not bError Then
                If Not _JObject Is Nothing Then
                    ExtractGameValues(_JObject)
                    ExtractTeamInfo(_JObject, True)
                    ExtractBattingOrder(_JObject, True)
                    ExtractTeamInfo(_JObject, False)
                    ExtractBattingOrder(_JObject, False)

                    ReadBatterIDs(_JObject, "home")
                    ReadBatterIDs(_JObject, "away")
                    ReadPitcherIDs(_JObject, "home")
                    ReadPitcherIDs(_JObject, "away")
                    ReadBenchIDs(_JObject, "home")
                    ReadBenchIDs(_JObject, "away")
                    ReadBullPenIDs(_JObject, "home")
                    ReadBullPenIDs(_JObject, "away")
                    ' put the player info in the appropriate team & player classes
                    BuildRosterAndStats(_JObject, "home")
                    BuildRosterAndStats(_JObject, "away")


                    '****************** Recent Batter & Recent Pitcher *******************
                    Dim cBatterID As String = ""
                    Dim cPitcherID As String = ""
                    Dim cTeamID As String = ""
                    Dim pTeamID As String = ""


                    ' Fills the batter id, pitcher id and team ids by reference. cTeamID decides
                    ' the sides below. When it equals the home team's API_ID, the pitcher is read
                    ' from home and the batter from away, and the reverse holds for the guest
                    ' team.
                    LocateCurrentBatterPitcherTeamIDAtBat(_JObject, cBatterID, cPitcherID, cTeamID, pTeamID)
                    ' need current batter & pitcher from current game
                    ' we have guest & home team box score offensive / defensive info, but want only "recent" on our batter
                    Dim recentPitcher As New clsPlayer
                    ' Ids are compared trimmed and lowercased. If cTeamID matches neither team,
                    ' the recent pitcher and batter on ExportCLS stay as they were.
                    If ExportCLS.HomeTeam.API_ID.Trim.ToLower = cTeamID.Trim.ToLower Then
                        ReadPitcherInfo(_JObject, "home", cPitcherID.Trim.ToLower, recentPitcher)
                        If Not recentPitcher Is Nothing Then ExportCLS.HomeTeam.RecentPitcher = recentPitcher
                    ElseIf ExportCLS.GuestTeam.API_ID.Trim.ToLower = cTeamID.Trim.ToLower Then
                        ReadPitcherInfo(_JObject, "away", cPitcherID.Trim.ToLower, recentPitcher)
                        If Not recentPitcher Is Nothing Then ExportCLS.GuestTeam.RecentPitcher = recentPitcher
                    End If


                    Dim recentBatter As New clsPlayer
                    If ExportCLS.HomeTeam.API_ID.Trim.ToLower = cTeamID.Trim.ToLower Then
                        ReadBatterInfo(_JObject, "away", cBatterID.Trim.ToLower, recentBatter)
                        ' At-bat results are found across the whole play list by batter id, not by
                        ' team side.
                        ReadBatterAtBats(_JObject, cBatterID.Trim.ToLower, recentBatter)
                        If Not recentBatter Is Nothing Then ExportCLS.GuestTeam.RecentBatter = recentBatter
                    ElseIf ExportCLS.GuestTeam.API_ID.Trim.ToLower = cTeamID.Trim.ToLower Then
                        ReadBatterInfo(_JObject, "home", cBatterID.Trim.ToLower, recentBatter)
                        ReadBatterAtBats(_JObject, cBatterID.Trim.ToLower, recentBatter)
                        If Not recentBatter Is Nothing Then ExportCLS.HomeTeam.RecentBatter = recentBatter
                    End If
                    AddMessageToLog("Home Pitcher = " & ExportCLS.HomeTeam.RecentPitcher.fullName, False)
                    AddMessageToLog("Home Batter = " & ExportCLS.HomeTeam.RecentBatter.fullName, False)
                    AddMessageToLog("Guest Pitcher = " & ExportCLS.GuestTeam.RecentPitcher.fullName, False)
                    AddMessageToLog("Guest Batter = " & ExportCLS.GuestTeam.RecentBatter.fullName, False)

                    ' get team at bat
                    Dim sHome As String = ""
                    Dim pitcherTeamKey As String = ""

                    ' sHome is home or away - not a t/f

                    FindTeamAtBat(_JObject, sHome)

                    ' FindTeamAtBat returns "home" or "away", and the pitcher side is always the
                    ' opposite one. Example: "away" sets HomeAtBat False and reads the current
                    ' pitcher from home. A blank value clears HomeAtBat. Any other nonblank text
                    ' leaves HomeAtBat unchanged and pitcherTeamKey empty, so the current pitcher
                    ' is reset below.
                    If sHome.Trim <> "" Then

                        If sHome.Trim.ToLower = "away" Then
                            ExportCLS.HomeAtBat = False
                            pitcherTeamKey = "home"
                        ElseIf sHome.Trim.ToLower = "home" Then
                            ExportCLS.HomeAtBat = True
                            pitcherTeamKey = "away"
                        End If
                    Else
                        sHome = ""
                        pitcherTeamKey = ""
                        ExportCLS.HomeAtBat = False
                    End If

                    ' for current batter - use batterteam + cBatterID
                    If cBatterID.Trim <> "" And sHome.Trim <> "" Then
                        ' Built in a fresh object and assigned only after both reads, so
                        ' ExportCLS.CurrentBatter keeps the previous player until the new one is
                        ' complete.
                        Dim currentBatter As New clsPlayer
                        ReadBatterInfo(_JObject, sHome, cBatterID.Trim.ToLower, currentBatter)
                        ReadBatterAtBats(_JObject, cBatterID.Trim.ToLower, currentBatter)
                        ' Lets the form process pending window messages, which can run other event
                        ' handlers before the new batter is stored.
                        System.Windows.Forms.Application.DoEvents()
                        ExportCLS.CurrentBatter = currentBatter
                    Else
                        If Not ExportCLS Is Nothing Then
                            ' Without a batter id or a batting side, the current batter is
                            ' replaced by an empty player rather than kept from the previous feed.
                            ExportCLS.CurrentBatter = New clsPlayer
                        Else
                            ExportCLS.CurrentBatter = New clsPlayer
                        End If
                    End If

                    ' for current pitcher - use pitcherteam (opposite of batterteam) + cPitcherID
                    If cPitcherID.Trim <> "" And pitcherTeamKey.Trim <> "" Then
                        Dim currentPitcher As New clsPlayer
                        ReadPitcherInfo(_JObject, pitcherTeamKey, cPitcherID.Trim.ToLower, currentPitcher)
                        System.Windows.Forms.Application.DoEvents()
                        ' Assigned after the read, as with the batter, so the previous pitcher
                        ' stays visible during DoEvents.
                        ExportCLS.CurrentPitcher = currentPitcher
                    Else
                        If Not ExportCLS Is Nothing Then
                            ' Without a pitcher id or a pitching side, the current pitcher is
                            ' reset to an empty player.
                            ExportCLS.CurrentPitcher = New clsPlayer
                        End If
                    End If

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds tP.AtBatResults from the plays in allPlays whose matchup batter id equals
    ''' sPlayerID. The id must be nonblank and numeric because it goes unquoted into the JSONPath
    ''' filter and is compared as a number. Otherwise the method returns and leaves the list as it
    ''' was.
    ''' </summary>
    Private Sub ReadBatterAtBats(ByRef _JObject As Newtonsoft.Json.Linq.JObject, sPlayerID As String, ByRef tP As clsPlayer)
        If sPlayerID <> "" And IsNumeric(sPlayerID) Then

            Dim bError As Boolean = False
            Dim _JTokens As IEnumerable(Of Newtonsoft.Json.Linq.JToken) = Nothing
            Try
                _JTokens = _JObject.SelectTokens("$.liveData.plays.allPlays[?(@.matchup.batter.id == " & sPlayerID.ToString.Trim & ")]")
            Catch ex As Exception
                bError = True
            End Try

            ' Cleared before the error check, so a failed query leaves the player with no results
            ' rather than stale ones.
            tP.AtBatResults.Clear()

            If Not bError Then

                If Not _JTokens Is Nothing Then
                    If _JTokens.Count > 0 Then

                        Dim k As Integer = 0
                        ' Count enumerates the matches, and k then indexes them from the end.
                        k = _JTokens.Count

                        ' Walks matches from the last backwards and keeps at most 4, newest first.
                        ' Plays that ReturnEventDetails rejects don't count, so the walk goes
                        ' further back. Example: with 6 matching plays and the 5th rejected, it
                        ' keeps 6, 4, 3, 2.
                        Do While k >= 1

                            If tP.AtBatResults.Count >= 4 Then Exit Do

                            Dim tAB As New clsAtBatResult

                            ' ReturnEventDetails receives the play's JSON text and fills tAB. Its
                            ' Boolean result decides whether the play counts toward the four kept.
                            If ReturnEventDetails(_JTokens.ElementAtOrDefault(k - 1).ToString, tAB) Then
                                tP.AtBatResults.Add(tAB)
                            End If
                            k -= 1
                        Loop
                    End If
                End If
            End If
        End If
    End Sub


End Class
