' Copies one pitcher's identity and pitching statistics from a parsed game-feed JSON document into
' a clsPlayer object supplied by the caller. ReadPitcherInfo builds JSONPath strings from the team
' side and the player id, looks each value up with SelectToken, and writes the token's text into
' the matching string field of the player. Identity comes from two branches of the document:
' person id, jersey number and position from liveData.boxscore, and names from gameData.players.
' Statistics are read in two passes over the same player node, first its seasonStats block and
' then its stats block, and each field is kept from only one pass unless it appears in both. Every
' value is stored as text, and a missing token usually becomes an empty string.
Imports Newtonsoft.Json.Linq

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does its work only when the object is present and both strings are non-blank after trimming;
    ''' otherwise it just logs and returns, leaving tP untouched. Because And evaluates every
    ''' operand, both strings are trimmed even when the object is Nothing, so neither may be
    ''' Nothing. The side must be home or away in any letter case. sPlayerID is the bare number that
    ''' follows the "ID" prefix, so "123" addresses the key "ID123".
    ''' </summary>
    Private Sub ReadPitcherInfo(ByRef _JObject As JObject, sHomeOrAway As String, sPlayerID As String, ByRef tP As clsPlayer)

        'Error Handling
        Dim bIsErrorThrown As Boolean = False

        'Log
        AddMessageToLog("SelectCurrentPitcherInfo", False)

        'Do Work
        If _JObject Is Nothing = False And sHomeOrAway.Trim <> "" And sPlayerID.Trim <> "" Then
            ' One token variable is reused for every lookup, and each SelectToken replaces it, so
            ' a value must be checked right after its own lookup. After a lookup that throws, JTok
            ' still holds the previous token, and only the error flag stops that stale token from
            ' being used.
            Dim JTok As JToken = Nothing

            ' Lower-casing matters for two reasons. JSONPath property names match
            ' case-sensitively, so "Home" would find nothing under teams. Every later branch also
            ' compares the side against the literal "home".
            sHomeOrAway = sHomeOrAway.ToLower()

            'Find Person Info
            JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".person.id")
            ' For example, side "Away" and id "123" build
            ' "$.liveData.boxscore.teams.away.players.ID123.person.id". When no token matches,
            ' SelectToken returns Nothing instead of throwing, so the Else branch records an empty
            ' id.
            If JTok Is Nothing = False Then
                ' ToString on a value token gives its plain text, so a numeric id is stored as its
                ' digits, without quotes.
                tP.Player_ID = JTok.ToString
            Else
                ' Blanking here matters because tP may be reused between calls; without it, the
                ' previous player's id would survive a lookup that finds nothing.
                tP.Player_ID = ""
            End If

            'fullName
            Try
                ' Names come from gameData.players, keyed the same way by "ID" plus the number but
                ' outside the team's boxscore, so they are found whichever side was passed. Any
                ' exception from SelectToken here only sets the flag and is not rethrown.
                JTok = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".fullName")
            Catch ex As Exception
                ' The exception is swallowed so that a failed name lookup cannot stop the
                ' statistics from being read further down.
                bIsErrorThrown = True
            End Try
            ' The flag is not cleared anywhere in the method, so once any of the three name
            ' lookups throws, this assignment and every later name assignment are skipped.
            If bIsErrorThrown = False And JTok Is Nothing = False Then
                ' Unlike the boxscore fields, a missing or skipped name is not blanked, so tP
                ' keeps whatever name it held before the call.
                tP.fullName = JTok.ToString
            End If

            'firstName
            Try
                ' The first name is taken from the useName key, not split out of fullName, so the
                ' two fields come from independent lookups and need not agree.
                JTok = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".useName")
            Catch ex As Exception
                bIsErrorThrown = True
            End Try
            ' The same shared flag is tested here, so a throw on the fullName lookup also
            ' suppresses this field even if useName itself would have resolved.
            If bIsErrorThrown = False And JTok Is Nothing = False Then
                tP.firstName = JTok.ToString
            End If

            'lastName
            Try
                ' useLastName feeds lastName. The three name lookups run in a fixed order, which
                ' matters because a failure in an earlier one silences the later ones through the
                ' shared flag.
                JTok = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".useLastName")
            Catch ex As Exception
                bIsErrorThrown = True
            End Try
            If bIsErrorThrown = False And JTok Is Nothing = False Then
                tP.lastName = JTok.ToString
            End If

            'jerseyNumber
            JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".jerseyNumber")
            ' The jersey number, like the position fields below, comes from the team's boxscore
            ' entry without a Try block. A missing key leaves an empty string rather than the
            ' previous value.
            If JTok Is Nothing = False Then
                ' The number is kept as text, so a value such as "07" would keep its leading zero.
                tP.jerseyNumber = JTok.ToString
            Else
                tP.jerseyNumber = ""
            End If

            'position.code
            JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".position.code")
            ' Position is read as three sibling keys under the player's position object. Each key
            ' is blanked on its own, so a partial position object yields a mix of values and empty
            ' strings.
            If JTok Is Nothing = False Then
                tP.position_code = JTok.ToString
            Else
                tP.position_code = ""
            End If

            'position.name
            JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".position.name")
            ' The name and the abbreviation are stored exactly as the feed gives them. Nothing
            ' checks that they agree with the code read just above.
            If JTok Is Nothing = False Then
                tP.position_name = JTok.ToString
            Else
                tP.position_name = ""
            End If

            'position.abbreviation
            JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".position.abbreviation")
            ' This is the last identity field. From here on, every lookup targets the seasonStats
            ' or stats block of the same player node.
            If JTok Is Nothing = False Then
                tP.position_abbreviation = JTok.ToString
            Else
                tP.position_abbreviation = ""
            End If


            'Find Stats do it twice for seasonStats then stats
            Dim sstats As String = ""

            ' iPass only selects which pass is running; it is not used in any path.
            Dim iPass As Integer = 0

            'seasonStats
            For iPass = 1 To 2
                ' Pass 1 reads the player's seasonStats block and pass 2 reads its stats block.
                ' The paths differ only in that segment, for example
                ' "...ID123.seasonStats.pitching.era" versus "...ID123.stats.pitching.era". Every
                ' statistic is looked up in both passes, and the nested If decides which pass may
                ' write it.
                If iPass = 1 Then
                    sstats = "seasonStats"
                Else
                    ' The loop runs only for 1 and 2, so this branch is always the second pass,
                    ' over the stats block.
                    sstats = "stats"
                End If

                'stats.pitching.

                'gamesStarted
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.gamesStarted")
                'pitcher only field
                If sHomeOrAway = "home" Then
                    ' For every statistic below, the home and away branches assign identical
                    ' fields, so the side only changes which team's node the path reaches.
                    ' gamesStarted is kept from the seasonStats pass only; the token fetched in
                    ' the stats pass is discarded.
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_gamesStarted = JTok.ToString
                        Else
                            tP.seastats_pitching_gamesStarted = ""
                        End If
                    End If
                Else
                    ' The away branch repeats the home logic exactly, so a change to one must be
                    ' copied to the other to keep both sides consistent.
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_gamesStarted = JTok.ToString
                        Else
                            tP.seastats_pitching_gamesStarted = ""
                        End If
                    End If
                End If

                'strikeOuts
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.strikeOuts")
                ' strikeOuts exists in both blocks, so pass 1 fills the seastats_ field and pass 2
                ' fills the separate stats_ field. Neither pass overwrites the other's value.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_strikeOuts = JTok.ToString
                        Else
                            tP.seastats_pitching_strikeOuts = ""
                        End If
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_strikeOuts = JTok.ToString
                        Else
                            tP.stats_pitching_strikeOuts = ""
                        End If
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_strikeOuts = JTok.ToString
                        Else
                            tP.seastats_pitching_strikeOuts = ""
                        End If
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_strikeOuts = JTok.ToString
                        Else
                            tP.stats_pitching_strikeOuts = ""
                        End If
                    End If
                End If

                'baseOnBalls
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.baseOnBalls")
                ' baseOnBalls follows the same two-field pattern as strikeOuts, one field per
                ' pass.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_baseOnBalls = JTok.ToString
                        Else
                            tP.seastats_pitching_baseOnBalls = ""
                        End If
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_baseOnBalls = JTok.ToString
                        Else
                            tP.stats_pitching_baseOnBalls = ""
                        End If
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_baseOnBalls = JTok.ToString
                        Else
                            tP.seastats_pitching_baseOnBalls = ""
                        End If
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_baseOnBalls = JTok.ToString
                        Else
                            tP.stats_pitching_baseOnBalls = ""
                        End If
                    End If
                End If

                'hits
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.hits")
                ' hits is kept only from the stats pass. The seasonStats token is looked up and
                ' ignored, so a season hits total never reaches tP.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_hits = JTok.ToString
                        Else
                            tP.stats_pitching_hits = ""
                        End If
                    End If
                Else
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_hits = JTok.ToString
                        Else
                            tP.stats_pitching_hits = ""
                        End If
                    End If
                End If

                'numberOfPitches
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.numberOfPitches")
                ' numberOfPitches, like hits, is stored only from the stats block and is left
                ' unchanged during pass 1.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_numberOfPitches = JTok.ToString
                        Else
                            tP.stats_pitching_numberOfPitches = ""
                        End If
                    End If
                Else
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_numberOfPitches = JTok.ToString
                        Else
                            tP.stats_pitching_numberOfPitches = ""
                        End If
                    End If
                End If

                'era
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.era")
                ' era is kept only from seasonStats, and the stats pass leaves the field as pass 1
                ' set it. The token is copied as text, so whatever string the feed holds is stored
                ' without parsing.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_era = JTok.ToString
                        Else
                            tP.seastats_pitching_era = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_era = JTok.ToString
                        Else
                            tP.seastats_pitching_era = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                End If

                'inningsPitched
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.inningsPitched")
                ' inningsPitched is written by both passes into separate fields. The text is kept
                ' as it stands, so an entry like "5.2" stays "5.2" and is never converted to a
                ' number.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_inningsPitched = JTok.ToString
                        Else
                            tP.seastats_pitching_inningsPitched = ""
                        End If
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_inningsPitched = JTok.ToString
                        Else
                            tP.stats_pitching_inningsPitched = ""
                        End If
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_inningsPitched = JTok.ToString
                        Else
                            tP.seastats_pitching_inningsPitched = ""
                        End If
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_inningsPitched = JTok.ToString
                        Else
                            tP.stats_pitching_inningsPitched = ""
                        End If
                    End If
                End If

                'wins
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.wins")
                ' wins, losses, saves, saveOpportunities and holds all follow the seasonStats-only
                ' pattern. Pass 1 writes the field, blanking it when the key is missing, and pass
                ' 2 leaves it alone.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_wins = JTok.ToString
                        Else
                            tP.seastats_pitching_wins = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_wins = JTok.ToString
                        Else
                            tP.seastats_pitching_wins = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                End If

                'losses
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.losses")
                ' Each of these season-only fields is assigned exactly once per call, during pass
                ' 1.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_losses = JTok.ToString
                        Else
                            tP.seastats_pitching_losses = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_losses = JTok.ToString
                        Else
                            tP.seastats_pitching_losses = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                End If

                'saves
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.saves")
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_saves = JTok.ToString
                        Else
                            tP.seastats_pitching_saves = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_saves = JTok.ToString
                        Else
                            tP.seastats_pitching_saves = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                End If

                'saveOpportunities
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.saveOpportunities")
                ' Each key is read on its own, so a feed that holds saves but not
                ' saveOpportunities gives a value for one field and an empty string for the other.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_saveOpportunities = JTok.ToString
                        Else
                            tP.seastats_pitching_saveOpportunities = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_saveOpportunities = JTok.ToString
                        Else
                            tP.seastats_pitching_saveOpportunities = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                End If

                'holds
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.holds")
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_holds = JTok.ToString
                        Else
                            tP.seastats_pitching_holds = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_holds = JTok.ToString
                        Else
                            tP.seastats_pitching_holds = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                End If

                'battersFaced
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.battersFaced")
                ' battersFaced is stored only from the stats block, the same way as hits.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_battersFaced = JTok.ToString
                        Else
                            tP.stats_pitching_battersFaced = ""
                        End If
                    End If
                Else
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_battersFaced = JTok.ToString
                        Else
                            tP.stats_pitching_battersFaced = ""
                        End If
                    End If
                End If

                'whip
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.whip")
                ' whip is taken from seasonStats only and kept as the feed's text. It is not
                ' derived from the hits, walks and innings read in this method.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_whip = JTok.ToString
                        Else
                            tP.seastats_pitching_whip = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_whip = JTok.ToString
                        Else
                            tP.seastats_pitching_whip = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                End If

                'gamesPitched
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.gamesPitched")
                ' gamesPitched is season-only. It is read independently of gamesStarted, so the
                ' two need not be consistent.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_gamesPitched = JTok.ToString
                        Else
                            tP.seastats_pitching_gamesPitched = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_gamesPitched = JTok.ToString
                        Else
                            tP.seastats_pitching_gamesPitched = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                End If

                'completeGames
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.completeGames")
                ' completeGames is season-only, like gamesPitched.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_completeGames = JTok.ToString
                        Else
                            tP.seastats_pitching_completeGames = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_completeGames = JTok.ToString
                        Else
                            tP.seastats_pitching_completeGames = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                End If

                'shutouts
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.shutouts")
                ' shutouts is season-only, like completeGames.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_shutouts = JTok.ToString
                        Else
                            tP.seastats_pitching_shutouts = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_shutouts = JTok.ToString
                        Else
                            tP.seastats_pitching_shutouts = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                End If

                'pitchesThrown
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.pitchesThrown")
                ' pitchesThrown is stats-only and is read from its own key, separately from
                ' numberOfPitches, so the two fields are filled independently even if they hold
                ' the same count.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_pitchesThrown = JTok.ToString
                        Else
                            tP.stats_pitching_pitchesThrown = ""
                        End If
                    End If
                Else
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_pitchesThrown = JTok.ToString
                        Else
                            tP.stats_pitching_pitchesThrown = ""
                        End If
                    End If
                End If

                'balls
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.balls")
                ' balls and strikes below are stats-only. Each is blanked on its own when missing.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_balls = JTok.ToString
                        Else
                            tP.stats_pitching_balls = ""
                        End If
                    End If
                Else
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_balls = JTok.ToString
                        Else
                            tP.stats_pitching_balls = ""
                        End If
                    End If
                End If

                'strikes
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.strikes")
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_strikes = JTok.ToString
                        Else
                            tP.stats_pitching_strikes = ""
                        End If
                    End If
                Else
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_strikes = JTok.ToString
                        Else
                            tP.stats_pitching_strikes = ""
                        End If
                    End If
                End If

                'strikePercentage
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.strikePercentage")
                ' strikePercentage is stats-only and stored as the feed's text. It is not computed
                ' from the strikes and pitchesThrown values read above.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_strikePercentage = JTok.ToString
                        Else
                            tP.stats_pitching_strikePercentage = ""
                        End If
                    End If
                Else
                    If sstats = "seasonStats" Then
                        'do nothing
                    ElseIf sstats = "stats" Then
                        If JTok Is Nothing = False Then
                            tP.stats_pitching_strikePercentage = JTok.ToString
                        Else
                            tP.stats_pitching_strikePercentage = ""
                        End If
                    End If
                End If

                'winPercentage
                JTok = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & "." & sstats & ".pitching.winPercentage")
                ' winPercentage is season-only and is the last statistic. When pass 2 ends, each
                ' statistic field of tP has been assigned exactly once, either a value or an empty
                ' string.
                If sHomeOrAway = "home" Then
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_winPercentage = JTok.ToString
                        Else
                            tP.seastats_pitching_winPercentage = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                Else
                    If sstats = "seasonStats" Then
                        If JTok Is Nothing = False Then
                            tP.seastats_pitching_winPercentage = JTok.ToString
                        Else
                            tP.seastats_pitching_winPercentage = ""
                        End If
                    ElseIf sstats = "stats" Then
                        'do nothing
                    End If
                End If

            Next
        End If

    End Sub


End Class
