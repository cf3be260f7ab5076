' Fills a player object with names, roster position and batting and pitching figures from a parsed
' game feed held as a Json.NET JObject. ReadBatterInfo takes a side ("home" or "away") and a
' numeric player key, builds JSONPath strings from them, and copies each token it finds into a
' matching clsPlayer field as text. Name lookups use the game-wide player list under gameData. The
' other lookups use that side's box score entry under liveData, split into per-game figures
' (stats) and season figures (seasonStats). A field whose token is absent keeps the value the
' caller's object already held, so the caller decides the defaults.
Imports System.Management
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json.Serialization

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies one player's data from _JObject into tP by running a fixed series of SelectToken
    ''' lookups, each in its own Try block, and storing each hit with ToString. The order is names
    ''' first, then the roster description built from them, then box-score identity and position,
    ''' then season batting, game batting, game pitching and season pitching. tP is filled in place,
    ''' so it must already be a live clsPlayer. A Nothing tP fails with an exception that no Try
    ''' here catches, at the first assignment that runs and at the latest at the RosterDescription
    ''' line. Nothing is returned to say which fields were found.
    ''' </summary>
    Private Sub ReadBatterInfo(ByRef _JObject As JObject, ByVal sHomeOrAway As String, _
                            ByVal sPlayerID As String, ByRef tP As clsPlayer)
        ' The side is used in the paths below as it is checked: trimmed and lower case.
        sHomeOrAway = sHomeOrAway.Trim.ToLower
        ' Both conditions must hold or the method does nothing and tP is left exactly as passed
        ' in. A side such as " Away " passes after trimming and lowering. IsNumeric checks that
        ' the key can be read as a number, but the raw sPlayerID text is what goes into every
        ' path. So a key written with spaces or a sign is pasted into the path as it stands.
        If ((sHomeOrAway.Trim.ToLower = "home") Or (sHomeOrAway.Trim.ToLower = "away")) AndAlso IsNumeric(sPlayerID) Then

            ' jv is reused by every lookup. When SelectToken finds nothing it sets jv to Nothing,
            ' so the following check skips that field. When SelectToken throws, jv keeps the
            ' previous lookup's token, and only bErr keeps that old value from being stored.
            Dim jv As JToken = Nothing
            ' bErr is shared by all lookups below and is never set back to False. Once any
            ' SelectToken call throws, every later assignment in this call is skipped, even for
            ' paths that would have resolved. The RosterDescription line is the exception because
            ' it does not test bErr.
            Dim bErr As Boolean = False
            Try
                ' With sPlayerID "123" this path is "$.gameData.players.ID123.fullName". With
                ' Json.NET's default settings SelectToken returns Nothing for a path that matches
                ' nothing, so a missing key does not raise. It throws on a malformed path or one
                ' that matches several tokens. If _JObject itself is Nothing, the call raises
                ' here, inside the Try.
                jv = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".fullName")
            Catch ex As Exception
                ' The exception is discarded. Its only effect is the flag, which gates this field
                ' and every field after it.
                bErr = True
            End Try
            ' A field is written only when no lookup so far has thrown and this lookup found a
            ' token. A JSON null is still a token, so it passes the Nothing test and is stored as
            ' its text form.
            If bErr = False And jv IsNot Nothing Then
                ' ToString on a plain value token gives its text without JSON quotes, so every
                ' field on tP receives a string whatever the JSON type. A number such as 27 is
                ' stored as "27".
                tP.fullName = jv.ToString
            End If

            Try
                ' The game-wide useName goes into firstName, not a field named after it.
                ' RosterDescription below reads firstName.
                jv = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".useName")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.firstName = jv.ToString
            End If

            Try
                ' useLastName fills lastName, the other half of the roster description.
                jv = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".useLastName")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.lastName = jv.ToString
            End If

            ' Built after the three name lookups, from whatever tP now holds, including values
            ' left from before the call when a lookup missed. bErr is not checked here. For key
            ' "123", last name L and first name F, the result is "[123]L,F".
            tP.RosterDescription = "[" & sPlayerID & "]" & tP.lastName.ToString & "," & tP.firstName.ToString

            Try
                ' From here on the side is part of every path. For side "home" and key "123" this
                ' reads "$.liveData.boxscore.teams.home.players.ID123.person.id". Asking for the
                ' wrong side finds no entry, and these fields stay as they were.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".person.id")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                ' Player_ID comes from the box score entry's own id, not from sPlayerID. So it is
                ' set only if that side's box score lists the player.
                tP.Player_ID = jv.ToString
            End If

            Try
                ' The jersey number is kept as text, so any leading zeros or other characters in
                ' the feed survive unchanged.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".jerseyNumber")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.jerseyNumber = jv.ToString
            End If

            Try
                ' Position is read as three separate keys: code here, then name and abbreviation.
                ' A partial position object fills only the keys it has.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".position.code")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.position_code = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".position.name")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.position_name = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".position.abbreviation")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.position_abbreviation = jv.ToString
            End If

            Try
                ' Season batting block, from seasonStats.batting, stored in the seastats_batting_*
                ' fields. It reads runs, doubles, triples, homeRuns, strikeOuts, hits, atBats,
                ' avg, obp, slg, ops, stolenBases, stolenBasePercentage and rbi. baseOnBalls and
                ' leftOnBase are not read for the season.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.runs")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_runs = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.doubles")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_doubles = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.triples")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_triples = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.homeRuns")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_homeRuns = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.strikeOuts")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_strikeOuts = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.hits")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_hits = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.atBats")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_atBats = jv.ToString
            End If

            Try
                ' Rate figures such as avg, obp, slg and ops are copied as the feed's text, with
                ' no parsing or rounding. Any arithmetic on them has to convert the stored string
                ' first.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.avg")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_avg = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.obp")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_obp = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.slg")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_slg = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.ops")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_ops = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.stolenBases")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_stolenBases = jv.ToString
            End If

            Try
                ' stolenBasePercentage is read only from seasonStats here. The game batting block
                ' below has no percentage field.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.stolenBasePercentage")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_stolenBasePercentage = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.rbi")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_batting_rbi = jv.ToString
            End If

            Try
                ' Game batting block, from stats.batting, stored in the stats_batting_* fields. It
                ' mirrors part of the season block and adds baseOnBalls and leftOnBase. It reads
                ' no avg, obp, slg, ops or percentage values.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.runs")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_batting_runs = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.doubles")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_batting_doubles = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.triples")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_batting_triples = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.homeRuns")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_batting_homeRuns = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.strikeOuts")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_batting_strikeOuts = jv.ToString
            End If

            Try
                ' baseOnBalls is read for game batting only. The season batting block above has no
                ' matching lookup.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.baseOnBalls")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_batting_baseOnBalls = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.hits")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_batting_hits = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.atBats")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_batting_atBats = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.stolenBases")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_batting_stolenBases = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.rbi")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_batting_rbi = jv.ToString
            End If

            Try
                ' leftOnBase exists only in this game batting block and is its last lookup before
                ' the pitching figures start.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.leftOnBase")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_batting_leftOnBase = jv.ToString
            End If

            Try
                ' Game pitching block, from stats.pitching, stored in the stats_pitching_* fields.
                ' These lookups run for every player that passes the guard, batter or not. Where
                ' the box score has no pitching figures, SelectToken finds nothing and these
                ' fields keep their prior values.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.strikeOuts")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_pitching_strikeOuts = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.baseOnBalls")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_pitching_baseOnBalls = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.hits")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_pitching_hits = jv.ToString
            End If

            Try
                ' numberOfPitches and pitchesThrown are separate keys with separate fields. Both
                ' are read, and neither is derived from the other.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.numberOfPitches")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_pitching_numberOfPitches = jv.ToString
            End If

            Try
                ' inningsPitched is stored as the feed's text, so any fractional-inning notation
                ' in the feed is kept exactly as written.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.inningsPitched")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_pitching_inningsPitched = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.battersFaced")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_pitching_battersFaced = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.pitchesThrown")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_pitching_pitchesThrown = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.balls")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_pitching_balls = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.strikes")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_pitching_strikes = jv.ToString
            End If

            Try
                ' strikePercentage is taken from the feed, not computed from the balls and strikes
                ' just read. The stored values can therefore be compared but are never
                ' recalculated here.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.strikePercentage")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.stats_pitching_strikePercentage = jv.ToString
            End If

            Try
                ' Season pitching block, from seasonStats.pitching, stored in the
                ' seastats_pitching_* fields. It is the longest group and the only one with
                ' gamesStarted, wins, losses, saves, saveOpportunities, holds, gamesPitched,
                ' completeGames and shutouts.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.gamesStarted")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_gamesStarted = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.strikeOuts")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_strikeOuts = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.baseOnBalls")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_baseOnBalls = jv.ToString
            End If

            Try
                ' era, like whip and winPercentage further down, is copied as text with no numeric
                ' check. A value the feed sends as a string stays exactly as sent.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.era")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_era = jv.ToString
            End If

            Try
                ' The season numberOfPitches and pitchesThrown, like the game ones, are two
                ' independent lookups.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.numberOfPitches")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_numberOfPitches = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.inningsPitched")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_inningsPitched = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.wins")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_wins = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.losses")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_losses = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.saves")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_saves = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.saveOpportunities")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_saveOpportunities = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.holds")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_holds = jv.ToString
            End If

            Try
                ' whip is stored as the feed gives it. Nothing here derives it from the walks,
                ' hits or innings read in this block.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.whip")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_whip = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.battersFaced")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_battersFaced = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.gamesPitched")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_gamesPitched = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.completeGames")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_completeGames = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.shutouts")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_shutouts = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.pitchesThrown")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_pitchesThrown = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.balls")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_balls = jv.ToString
            End If

            Try
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.strikes")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_strikes = jv.ToString
            End If

            Try
                ' Last lookup. After it the method returns with no flag or count, so a caller
                ' cannot tell from the result whether bErr stopped the later fields. To check that
                ' a value arrived, compare the field against what it held before the call.
                jv = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.winPercentage")
            Catch ex As Exception
                bErr = True
            End Try
            If bErr = False And jv IsNot Nothing Then
                tP.seastats_pitching_winPercentage = jv.ToString
            End If

        End If
    End Sub
End Class
