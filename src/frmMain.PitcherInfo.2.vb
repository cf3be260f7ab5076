' Copies one pitcher's identity, position and pitching statistics out of a parsed game-feed JSON
' document into a clsPlayer record, using Json.NET path queries. Identity and position come from
' two areas: name fields from the game-wide players list, and ID, jersey and position from the
' chosen team's box score. Statistics then come from the same box-score entry in two passes, first
' the "seasonStats" branch and then the "stats" branch, and each pitching field is written to
' either a seastats_ or a stats_ property on the record. Every value is stored as the token's
' text, and a missing path usually stores an empty string.
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json.Linq

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills tP in place from _JObject for one player on one side of the game, and returns nothing.
    ''' sHomeOrAway selects the box-score team node and is expected to be "home" or "away" in any
    ''' letter case. sPlayerID is the numeric part that follows "ID" in the players keys. Neither
    ''' argument is trimmed before it goes into a path, so surrounding spaces in sPlayerID produce a
    ''' key that matches nothing and leave the affected fields empty. If the guard below fails, tP
    ''' is left exactly as the caller passed it.
    ''' </summary>
    Private Sub ReadPitcherInfo(ByRef _JObject As Newtonsoft.Json.Linq.JObject, _
                                ByVal sHomeOrAway As String, _
                                ByVal sPlayerID As String, _
                                ByRef tP As clsPlayer)
        ' One token variable is reused for every lookup, and each assignment replaces the previous
        ' result before it is read. A stale value therefore reaches tP only where a lookup throws
        ' and the token is left unchanged.
        Dim tToken As Newtonsoft.Json.Linq.JToken
        ' Set by any of the three guarded name lookups and never cleared afterwards. After the
        ' first failure, every later name field is skipped as well, even if its own lookup would
        ' have succeeded.
        Dim bHasError As Boolean = False

        'SelectCurrentPitcherInfo
        AddMessageToLog("SelectCurrentPitcherInfo", False)

        ' Work happens only when a document is supplied and both the side and the player ID are
        ' non-blank after trimming. The log call above runs first, so the message is written even
        ' when nothing is read.
        If _JObject IsNot Nothing And sHomeOrAway.Trim <> "" And sPlayerID.Trim <> "" Then
            tToken = Nothing
            ' The side is lower-cased here because it is used both as the JSON path segment and in
            ' the later comparisons with "home". For example, "Away" becomes "away", which matches
            ' the lower-case teams key, and the comparisons then take the away branch.
            sHomeOrAway = sHomeOrAway.ToLower

            '$.liveData.boxscore.teams.away.players.ID467692.stats.pitching.gamesStarted

            'basic Info
            tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".person.id")
            ' When the box-score entry or its person.id is absent, SelectToken returns Nothing,
            ' and Player_ID is then cleared rather than keeping any value it had before.
            If tToken IsNot Nothing Then
                tP.Player_ID = tToken.ToString
            Else
                tP.Player_ID = ""
            End If

            '$.gameData.players.ID467915.fullName
            '$.gameData.players.ID467915.firstName
            '$.gameData.players.ID467915.lastName
            '$.liveData.boxscore.teams.away.players.ID467692.jerseyNumber
            '$.liveData.boxscore.teams.away.players.ID467692.position.code
            '$.liveData.boxscore.teams.away.players.ID467692.position.name
            '$.liveData.boxscore.teams.away.players.ID467692.position.abbreviation

            'stuff that changes constantly
            Try
                ' Name fields are read from the game-wide gameData.players list rather than from
                ' the team box score, so these three lookups do not depend on sHomeOrAway.
                tToken = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".fullName")

            Catch ex As System.Exception

                ' The exception is swallowed. Only the flag records that the lookup failed, and
                ' the matching field is left as it was.
                bHasError = True

            End Try

            If Not bHasError Then

                ' Unlike the box-score fields, a missing name token does not clear the property:
                ' fullName keeps whatever tP already held.
                If tToken IsNot Nothing Then tP.fullName = tToken.ToString

            End If

            Try
                ' The "useName" value is the one stored in firstName; the plain first-name key
                ' shown in the comments above is not queried.
                tToken = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".useName")

            Catch ex As System.Exception

                bHasError = True

            End Try

            If Not bHasError Then

                ' Reached only if none of the earlier guarded lookups threw. A missing token
                ' leaves firstName unchanged.
                If tToken IsNot Nothing Then tP.firstName = tToken.ToString

            End If

            Try
                ' lastName is filled from "useLastName", under the same sticky error flag and the
                ' same keep-old-value-when-missing rule as the two name fields before it.
                tToken = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".useLastName")

            Catch ex As System.Exception

                bHasError = True

            End Try

            If Not bHasError Then

                ' Skipped whenever any of the three guarded name lookups has failed, because the
                ' flag is shared by all of them.
                If tToken IsNot Nothing Then tP.lastName = tToken.ToString

            End If

            ' From here on, lookups are not wrapped in Try, so an exception from SelectToken would
            ' propagate to the caller. Each of these fields falls back to an empty string when its
            ' token is missing.
            tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".jerseyNumber")
            If tToken IsNot Nothing Then
                tP.jerseyNumber = tToken.ToString()
            Else
                tP.jerseyNumber = ""

            End If

            ' The position code, name and abbreviation are read as three independent lookups. A
            ' partial position object can therefore give some filled and some empty fields.
            tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".position.code")
            If tToken IsNot Nothing Then
                tP.position_code = tToken.ToString()
            Else
                tP.position_code = ""
            End If

            tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".position.name")
            If tToken IsNot Nothing Then
                tP.position_name = tToken.ToString()
            Else
                tP.position_name = ""

            End If

            tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".position.abbreviation")
            If tToken IsNot Nothing Then
                tP.position_abbreviation = tToken.ToString()
            Else
                tP.position_abbreviation = ""

            End If


            ' whichStats holds the path segment that chooses between the box-score "seasonStats"
            ' and "stats" branches for the current pass. Its value also decides which property
            ' set, seastats_ or stats_, a lookup is allowed to write.
            Dim whichStats As String = ""
            ' Two passes always run in this order: i = 1 reads seasonStats and i = 2 reads stats.
            ' Every field lookup is performed in both passes, but each assignment is guarded by
            ' the pass name, so a field the current pass does not own is queried and then
            ' discarded.
            For i As Integer = 1 To 2

                If i = 1 Then
                    ''seasonStats first...
                    whichStats = "seasonStats"
                Else
                    ''regular stats next...
                    whichStats = "stats"
                End If

                'stats
                '$.liveData.boxscore.teams.away.players.ID467692.stats.pitching.earnedRuns
                'seasonStats

                'stats.pitching.gamesStarted	???		Integer		Pitching	Different than Games Started, which count groundouts, flyouts, etc. Pitching Games Started only count when a pitcher has started the game in the starting role (very first inning for either team). 
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.gamesStarted")
                ' The home and away arms below are identical. The side affects only the path
                ' segment, so both teams write the same tP properties. gamesStarted has an empty
                ' stats arm, which makes it a season-only field.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            ' For the seasonStats pass the full path is, for example,
                            ' teams.home.players.ID<id>.seasonStats.pitching.gamesStarted. A
                            ' missing key, or a missing seasonStats or pitching object, stores an
                            ' empty string.
                            tP.seastats_pitching_gamesStarted = tToken.ToString
                        Else
                            tP.seastats_pitching_gamesStarted = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_gamesStarted = tToken.ToString
                        Else
                            tP.seastats_pitching_gamesStarted = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                End If

                'stats.pitching.strikeOuts			SO	Integer		Pitching	Strikeout
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.strikeOuts")
                ' strikeOuts is one of the three fields read in both passes. Pass 1 writes
                ' seastats_pitching_strikeOuts and pass 2 writes stats_pitching_strikeOuts, so the
                ' two properties can disagree and are expected to.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            ' ToString on a JValue yields its bare value. A numeric 7 is stored as
                            ' "7", and a string token is stored without surrounding quotes.
                            tP.seastats_pitching_strikeOuts = tToken.ToString
                        Else
                            tP.seastats_pitching_strikeOuts = ""
                        End If
                    ElseIf whichStats = "stats" Then
                        If tToken IsNot Nothing Then
                            tP.stats_pitching_strikeOuts = tToken.ToString
                        Else
                            tP.stats_pitching_strikeOuts = ""
                        End If
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_strikeOuts = tToken.ToString
                        Else
                            tP.seastats_pitching_strikeOuts = ""
                        End If
                    ElseIf whichStats = "stats" Then
                        If tToken IsNot Nothing Then
                            tP.stats_pitching_strikeOuts = tToken.ToString
                        Else
                            tP.stats_pitching_strikeOuts = ""
                        End If
                    End If
                End If

                'stats.pitching.baseOnBalls			BB	Integer		Batting	Walk (Base on Balls)
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.baseOnBalls")
                ' baseOnBalls follows the same two-pass pattern as strikeOuts, with one property
                ' per branch and each one cleared independently when its own branch lacks the key.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_baseOnBalls = tToken.ToString
                        Else
                            tP.seastats_pitching_baseOnBalls = ""
                        End If
                    ElseIf whichStats = "stats" Then
                        If tToken IsNot Nothing Then
                            tP.stats_pitching_baseOnBalls = tToken.ToString
                        Else
                            tP.stats_pitching_baseOnBalls = ""
                        End If
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_baseOnBalls = tToken.ToString
                        Else
                            tP.seastats_pitching_baseOnBalls = ""
                        End If
                    ElseIf whichStats = "stats" Then
                        If tToken IsNot Nothing Then
                            tP.stats_pitching_baseOnBalls = tToken.ToString
                        Else
                            tP.stats_pitching_baseOnBalls = ""
                        End If
                    End If
                End If

                'stats.pitching.hits					H	Integer		Pitching		
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.hits")
                ' hits is stats-only. The outer inequality test and the inner equality test both
                ' pass only on the second loop pass. During pass 1 the seasonStats lookup result
                ' is thrown away and no property is touched.
                If sHomeOrAway = "home" Then
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_hits = tToken.ToString
                            Else
                                tP.stats_pitching_hits = ""
                            End If
                        End If
                    End If
                Else
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_hits = tToken.ToString
                            Else
                                tP.stats_pitching_hits = ""
                            End If
                        End If
                    End If
                End If

                'stats.pitching.numberOfPitches		???	Integer		Pitching	Pitches the pitcher has thrown.
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.numberOfPitches")
                ' numberOfPitches is also stats-only. pitchesThrown further down is a separate key
                ' written to a separate property, and either can be empty while the other is
                ' filled.
                If sHomeOrAway = "home" Then
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_numberOfPitches = tToken.ToString
                            Else
                                tP.stats_pitching_numberOfPitches = ""
                            End If
                        End If
                    End If
                Else
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_numberOfPitches = tToken.ToString
                            Else
                                tP.stats_pitching_numberOfPitches = ""
                            End If
                        End If
                    End If
                End If

                '"stats": {
                '    "pitching": {},
                'stats.pitching.era				ERA		Decimal		Pitching		
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.era")
                ' era is season-only. For side "Away" and ID 467692, pass 1 queries
                ' $.liveData.boxscore.teams.away.players.ID467692.seasonStats.pitching.era, and
                ' the text of that token, such as "3.45" if the feed holds a string, becomes
                ' seastats_pitching_era. Pass 2 builds the same path with "stats" and ignores the
                ' result.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_era = tToken.ToString
                        Else
                            tP.seastats_pitching_era = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_era = tToken.ToString
                        Else
                            tP.seastats_pitching_era = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                End If

                'stats.pitching.inningsPitched	IP	Integer		Pitching
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.inningsPitched")
                ' inningsPitched is the third field kept from both branches. The token's text is
                ' copied as-is, so any fractional notation the feed uses passes through unchanged.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_inningsPitched = tToken.ToString
                        Else
                            tP.seastats_pitching_inningsPitched = ""
                        End If
                    ElseIf whichStats = "stats" Then
                        If tToken IsNot Nothing Then
                            tP.stats_pitching_inningsPitched = tToken.ToString
                        Else
                            tP.stats_pitching_inningsPitched = ""
                        End If
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_inningsPitched = tToken.ToString
                        Else
                            tP.seastats_pitching_inningsPitched = ""
                        End If
                    ElseIf whichStats = "stats" Then
                        If tToken IsNot Nothing Then
                            tP.stats_pitching_inningsPitched = tToken.ToString
                        Else
                            tP.stats_pitching_inningsPitched = ""
                        End If
                    End If
                End If

                'stats.pitching.wins				W		Integer		Pitching
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.wins")
                ' wins, losses, saves, saveOpportunities and holds all follow the season-only
                ' pattern. Only pass 1 assigns them, and pass 2 leaves the values from pass 1 in
                ' place.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_wins = tToken.ToString
                        Else
                            tP.seastats_pitching_wins = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_wins = tToken.ToString
                        Else
                            tP.seastats_pitching_wins = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                End If

                'stats.pitching.losses				L		Integer		Pitching
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.losses")
                ' Because the stats arm is empty, a game-level losses value is never stored
                ' anywhere. Only the season figure reaches tP.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_losses = tToken.ToString
                        Else
                            tP.seastats_pitching_losses = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_losses = tToken.ToString
                        Else
                            tP.seastats_pitching_losses = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                End If

                'stats.pitching.saves				SV	???		Pitching
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.saves")
                ' saves, like the other season-only fields, is cleared to an empty string when the
                ' season branch lacks the key, even if the stats branch has it.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_saves = tToken.ToString
                        Else
                            tP.seastats_pitching_saves = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_saves = tToken.ToString
                        Else
                            tP.seastats_pitching_saves = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                End If

                'stats.pitching.saveOpportunities				SVO			https://securea.mlb.com/mlb/images/glossary/pitching/save_opportunities.html		Pitching
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.saveOpportunities")
                ' saveOpportunities is season-only. The lookup in the stats pass is built and
                ' executed, but its result is overwritten by the next lookup without being read.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_saveOpportunities = tToken.ToString
                        Else
                            tP.seastats_pitching_saveOpportunities = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_saveOpportunities = tToken.ToString
                        Else
                            tP.seastats_pitching_saveOpportunities = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                End If

                'stats.pitching.holds				HLD			https://securea.mlb.com/mlb/images/glossary/pitching/holds.html					Pitching
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.holds")
                ' holds is season-only, with the same clear-on-missing rule during pass 1.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_holds = tToken.ToString
                        Else
                            tP.seastats_pitching_holds = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_holds = tToken.ToString
                        Else
                            tP.seastats_pitching_holds = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                End If

                'stats.pitching.battersFaced		???		Integer		Pitching		Batters Faced by Pitcher. Lazy way to count opposing batters faced, as it only counts individual pitchers, not pitching staffs.
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.battersFaced")
                ' battersFaced is stats-only. It is assigned in pass 2 and cleared there if the
                ' game branch does not contain it.
                If sHomeOrAway = "home" Then
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_battersFaced = tToken.ToString
                            Else
                                tP.stats_pitching_battersFaced = ""
                            End If
                        End If
                    End If
                Else
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_battersFaced = tToken.ToString
                            Else
                                tP.stats_pitching_battersFaced = ""
                            End If
                        End If
                    End If
                End If

                'stats.pitching.whip				WHIP    Decimal		Pitching		Walks Plus Hits per Inning Pitched. A Walks Plus Hits Divided by Innings Pitched metric, it is used to evaluate the performance of a pitcher to put the ball in the strike zone, avoid walks, and not give up many hits. The Formula is (Bases on Balls + Hits) / Innings Pitched.
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.whip")
                ' whip is season-only. It is stored as text exactly as the feed supplies it and is
                ' not recomputed from walks, hits and innings here.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_whip = tToken.ToString
                        Else
                            tP.seastats_pitching_whip = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_whip = tToken.ToString
                        Else
                            tP.seastats_pitching_whip = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                End If

                'stats.pitching.gamesPitched				???		Integer		Pitching				
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.gamesPitched")
                ' gamesPitched, completeGames and shutouts are season-only fields, and each is
                ' assigned once, during pass 1.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_gamesPitched = tToken.ToString
                        Else
                            tP.seastats_pitching_gamesPitched = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_gamesPitched = tToken.ToString
                        Else
                            tP.seastats_pitching_gamesPitched = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                End If

                'stats.pitching.completeGames				???		Integer		Pitching				
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.completeGames")
                ' completeGames uses the same season-only pattern. Nothing in pass 2 can change
                ' the value written here.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_completeGames = tToken.ToString
                        Else
                            tP.seastats_pitching_completeGames = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_completeGames = tToken.ToString
                        Else
                            tP.seastats_pitching_completeGames = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                End If

                'stats.pitching.shutouts				???		Integer		Pitching				
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.shutouts")
                ' shutouts is season-only. Both side arms write seastats_pitching_shutouts.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_shutouts = tToken.ToString
                        Else
                            tP.seastats_pitching_shutouts = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_shutouts = tToken.ToString
                        Else
                            tP.seastats_pitching_shutouts = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                End If

                'stats.pitching.pitchesThrown		???			Integer		Pitching			
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.pitchesThrown")
                ' pitchesThrown is stats-only and independent of numberOfPitches above; each is
                ' filled from its own key.
                If sHomeOrAway = "home" Then
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_pitchesThrown = tToken.ToString
                            Else
                                tP.stats_pitching_pitchesThrown = ""
                            End If
                        End If
                    End If
                Else
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_pitchesThrown = tToken.ToString
                            Else
                                tP.stats_pitching_pitchesThrown = ""
                            End If
                        End If
                    End If
                End If

                'stats.pitching.balls				???			Integer		Pitching			
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.balls")
                ' balls and strikes are stats-only. They are written during pass 2 from the game
                ' branch and cleared when that branch lacks the key.
                If sHomeOrAway = "home" Then
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_balls = tToken.ToString
                            Else
                                tP.stats_pitching_balls = ""
                            End If
                        End If
                    End If
                Else
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_balls = tToken.ToString
                            Else
                                tP.stats_pitching_balls = ""
                            End If
                        End If
                    End If
                End If

                'stats.pitching.strikes				???			Integer		Pitching
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.strikes")
                ' strikes is written to stats_pitching_strikes only, under the same pass-2 rule as
                ' balls.
                If sHomeOrAway = "home" Then
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_strikes = tToken.ToString
                            Else
                                tP.stats_pitching_strikes = ""
                            End If
                        End If
                    End If
                Else
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_strikes = tToken.ToString
                            Else
                                tP.stats_pitching_strikes = ""
                            End If
                        End If
                    End If
                End If

                'stats.pitching.strikePercentage	???			Integer		Pitching
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.strikePercentage")
                ' strikePercentage is stats-only and is copied as the feed's text. It is not
                ' derived here from the balls and strikes values just read.
                If sHomeOrAway = "home" Then
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_strikePercentage = tToken.ToString
                            Else
                                tP.stats_pitching_strikePercentage = ""
                            End If
                        End If
                    End If
                Else
                    If whichStats <> "seasonStats" Then
                        If whichStats = "stats" Then
                            If tToken IsNot Nothing Then
                                tP.stats_pitching_strikePercentage = tToken.ToString
                            Else
                                tP.stats_pitching_strikePercentage = ""
                            End If
                        End If
                    End If
                End If

                '"seasonStats": {},
                'stats.pitching.winPercentage				WPCT			http://sabr.org/research/understanding-pitching-win-related-statistics		Pitching
                tToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & whichStats & ".pitching.winPercentage")
                ' winPercentage is the last season-only field. After this, pass 2 repeats every
                ' lookup with "stats", and the loop ends with tP holding both property sets.
                If sHomeOrAway = "home" Then
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_winPercentage = tToken.ToString
                        Else
                            tP.seastats_pitching_winPercentage = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                Else
                    If whichStats = "seasonStats" Then
                        If tToken IsNot Nothing Then
                            tP.seastats_pitching_winPercentage = tToken.ToString
                        Else
                            tP.seastats_pitching_winPercentage = ""
                        End If
                    ElseIf whichStats = "stats" Then
                    End If
                End If

            Next

        End If

    End Sub

End Class
