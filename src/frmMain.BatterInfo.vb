Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Fills tP in place for one player on one side of one game feed. A field is written only when
    ''' its path resolves, so every other field keeps the value it had before the call. A reused
    ''' player object can therefore carry values over from an earlier read. Each value is stored as
    ''' the token's text, not as a number.
    ''' </summary>
    Private Sub ReadBatterInfo(ByRef _JObject As JObject, ByVal sHomeOrAway As String, ByVal sPlayerID As String, ByRef tP As clsPlayer)

        ' The side is used in the paths below as it is checked: trimmed and lower case.
        sHomeOrAway = sHomeOrAway.Trim.ToLower
        ' Both the side and the id must pass these checks before anything is read. On any other
        ' input the sub returns without touching tP.
        If sHomeOrAway.Trim.ToLower = "home" Or sHomeOrAway.Trim.ToLower = "away" Then
            ' The id is joined after "ID" to form the feed's key, so an id of 123456 reads the
            ' node "ID123456".
            If IsNumeric(sPlayerID) Then
                'BASIC DATA
                Dim _JToken As JToken = Nothing
                ' Set when any lookup throws and never cleared afterwards. After the first failure
                ' every later field in this sub is skipped, not just the one that failed, so the
                ' order of the reads decides which fields can still be filled.
                Dim bJTokenError As Boolean = False

                'Catch All
                Try
                    ' gameData.players is keyed by the id alone, with no home or away level,
                    ' unlike the boxscore paths further down.
                    _JToken = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".fullName")
                Catch ex As Exception
                    ' Any exception type is caught here and its details are dropped, so a failing
                    ' lookup never reaches the caller. The flag is the only trace of it, and it is
                    ' local to this call and not returned, so the caller cannot tell which fields
                    ' were skipped.
                    bJTokenError = True
                End Try
                ' SelectToken returns Nothing when the path does not match, so a missing field
                ' leaves the old value in tP rather than blanking it. When a lookup throws,
                ' _JToken still holds the previous token, and the flag is what keeps that token
                ' from being copied into this field.
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' A JSON null in the feed still comes back as a token rather than Nothing, so
                    ' it passes this check and is written. Only a path that matches no node at all
                    ' leaves the field alone. If a path lands on an object or array instead of a
                    ' value, ToString gives that node's JSON text, and that text is what gets
                    ' stored.
                    tP.fullName = _JToken.ToString
                End If
                ' After a failure in the fullName lookup, this lookup still runs and may succeed,
                ' but its result is dropped because the flag stays set. The same holds for every
                ' later lookup in the sub. None of the Try blocks is skipped, only the assignments
                ' that follow them.
                Try
                    ' useName is stored as firstName, and the next lookup stores useLastName as
                    ' lastName. These two are the names RosterDescription is built from.
                    _JToken = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".useName")
                Catch ex As Exception
                    ' The catch blocks below all follow this one. They set the flag and nothing
                    ' else, so the exception object is never read.
                    bJTokenError = True
                End Try
                ' Both conditions are joined with And, not AndAlso, so both are evaluated every
                ' time. Neither side has side effects, so the outcome is the same either way. It
                ' matters only if a condition with side effects is added here.
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.firstName = _JToken.ToString
                End If
                Try
                    ' Each lookup builds its full path from the document root, and SelectToken
                    ' walks that path again. Nothing caches the player node between reads.
                    _JToken = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".useLastName")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                ' When the useLastName node is simply missing, no error is involved, and the new
                ' first name is paired with whatever last name tP held before. For example, a
                ' reused object that last held "Doe" and now reads useName "Jan" with no
                ' useLastName gives "Doe" and "Jan" in the roster text.
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.lastName = _JToken.ToString
                End If
                ' This line must come after the two name reads above. It is not gated by the error
                ' flag, so it still runs after a failed lookup and uses whatever names tP already
                ' held. Example: id 123456, lastName "Doe", firstName "Jan" gives
                ' "[123456]Doe,Jan".
                tP.RosterDescription = "[" & sPlayerID & "]" & tP.lastName.ToString & "," & tP.firstName.ToString
                ' The side text spliced in here is the trimmed, lower-case value, so a caller
                ' passing "Home" reads the "home" key. Property names in these paths match by
                ' exact case, so only lower-case side keys in the feed are found.
                Try
                    ' From here on every path sits under the chosen team's boxscore entry. A
                    ' player looked up under the other side finds nothing, and those fields keep
                    ' their earlier values.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".person.id")
                Catch ex As Exception
                    ' A failure this early, in the first boxscore read, leaves only the three
                    ' gameData fields and RosterDescription possibly updated. Every stat field
                    ' below then keeps its earlier value.
                    bJTokenError = True
                End Try
                ' If person.id is absent under this side's entry, Player_ID keeps its earlier
                ' value even though RosterDescription was just rebuilt from sPlayerID. The two can
                ' then name different ids.
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Player_ID is taken from the feed's person.id node, not copied from
                    ' sPlayerID, so it is only set when that node exists.
                    tP.Player_ID = _JToken.ToString
                End If
                Try
                    ' The player key is "ID" plus the id text exactly as the caller gave it, with
                    ' no trimming or reformatting. Any text that passes IsNumeric is spliced in
                    ' unchanged, so ids with signs, spaces or decimal points produce paths built
                    ' from that same text.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".jerseyNumber")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' jerseyNumber is stored as the token's text. A value sent as a string keeps
                    ' its exact characters, such as a leading zero, while a numeric token is
                    ' written as its number text.
                    tP.jerseyNumber = _JToken.ToString
                End If
                Try
                    ' Code, name and abbreviation are read separately, so a partial position entry
                    ' can leave tP with a mix of new and earlier position values.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".position.code")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Here is an example of the mix. If the new position entry has a code and a
                    ' name but no abbreviation, position_code and position_name take the new
                    ' values while position_abbreviation keeps the one from the previous read.
                    tP.position_code = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".position.name")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.position_name = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".position.abbreviation")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' This is the last of the identity fields, and all reads after it come from
                    ' stat blocks. A thrown lookup in any identity read therefore blocks every
                    ' stat field in the call.
                    tP.position_abbreviation = _JToken.ToString
                End If

                'BATTERS STATS

                'SEASON STATS
                'BATTING
                Try
                    ' seasonStats holds the player's season figures. The stats block further down
                    ' holds this game's figures. The two sets fill separate fields: seastats_ for
                    ' the season and stats_ for the game, with matching suffixes.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.runs")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' If seasonStats.batting.runs holds 41, the text 41 is stored here.
                    ' stats_batting_runs, read later from the game block, is filled only from its
                    ' own node, and nothing links the two values.
                    tP.seastats_batting_runs = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.doubles")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' The counting figures in this block are written one by one in feed order.
                    ' Removing or reordering a block changes which fields a mid-sequence exception
                    ' can still block.
                    tP.seastats_batting_doubles = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.triples")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_batting_triples = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.homeRuns")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' seastats_batting_homeRuns is independent of stats_batting_atBatsPerHomeRun,
                    ' which is read later from the game block. Neither value is derived from the
                    ' other here.
                    tP.seastats_batting_homeRuns = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.strikeOuts")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' The strikeOuts name is read four times in this sub: season batting here,
                    ' then game batting, game pitching and season pitching. Each read goes to its
                    ' own field, so a later one never overwrites an earlier one.
                    tP.seastats_batting_strikeOuts = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.hits")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Season hits and atBats are stored separately, and no average is computed
                    ' from them. For example, 30 hits and 120 at bats set nothing in
                    ' seastats_batting_avg unless the avg node itself resolves.
                    tP.seastats_batting_hits = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.atBats")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_batting_atBats = _JToken.ToString
                End If
                Try
                    ' avg, obp and slg are kept as the token's text, the same as the counting
                    ' figures, so no rounding or parsing happens here.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.avg")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' avg is copied as text, so whatever form the feed uses for the token,
                    ' including a missing leading zero, carries through to the field.
                    tP.seastats_batting_avg = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.obp")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_batting_obp = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.slg")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_batting_slg = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.ops")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' ops is read from its own node, not added up from obp and slg. The three
                    ' stored fields therefore agree only as far as the feed's own nodes do.
                    tP.seastats_batting_ops = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.stolenBases")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Season stolenBases is stored apart from the game value read later into
                    ' stats_batting_stolenBases, even though both paths end in the same name.
                    tP.seastats_batting_stolenBases = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.stolenBasePercentage")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' The season percentage is taken as given, never computed from stolen bases
                    ' and caught stealing. caughtStealing is read only from the game block, not
                    ' here.
                    tP.seastats_batting_stolenBasePercentage = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.batting.rbi")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' rbi closes the season batting block. The next read switches from seasonStats
                    ' to stats under the same player entry.
                    tP.seastats_batting_rbi = _JToken.ToString
                End If

                'BOXSCORE STATS
                'BATTING
                Try
                    ' This is the per-game batting block. Fields such as runs, hits and atBats are
                    ' read again here into stats_ fields and do not overwrite the season values
                    ' read above.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.sacBunts")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Game fields start here and are written into the stats_ fields. A player
                    ' whose entry has no stats.batting node keeps every stats_batting_ field from
                    ' before.
                    tP.stats_batting_sacBunts = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.sacFlies")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_sacFlies = _JToken.ToString
                End If
                Try
                    ' catchersInterference is read only from the game block. There is no season
                    ' counterpart in this sub.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.catchersInterference")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_catchersInterference = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.pickoffs")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_pickoffs = _JToken.ToString
                End If
                Try
                    ' atBatsPerHomeRun is a rate read as text. With no game home runs, the feed
                    ' decides what this node holds, and nothing here replaces it or guards against
                    ' it.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.atBatsPerHomeRun")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_atBatsPerHomeRun = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.popOuts")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_popOuts = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.lineOuts")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_lineOuts = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.summary")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' summary goes through ToString like every other field. If the node is a
                    ' string, its text is stored as is.
                    tP.stats_batting_summary = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.gamesPlayed")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' gamesPlayed comes from the game batting block, not from seasonStats, and has
                    ' no season batting counterpart here.
                    tP.stats_batting_gamesPlayed = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.flyOuts")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_flyOuts = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.groundOuts")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_groundOuts = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.airOuts")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' airOuts is its own node and is not summed here from flyOuts, popOuts or
                    ' lineOuts, so a change to any of those leaves this field as the feed gave it.
                    tP.stats_batting_airOuts = _JToken.ToString
                End If
                Try
                    ' This game's stolenBasePercentage goes to its own field and is independent of
                    ' the season value read earlier.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.stolenBasePercentage")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_stolenBasePercentage = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.groundIntoDoublePlay")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_groundIntoDoublePlay = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.plateAppearances")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' plateAppearances is read as given, never built from atBats, walks and the
                    ' other counts read around it.
                    tP.stats_batting_plateAppearances = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.totalBases")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_totalBases = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.runs")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' After this line, stats_batting_runs holds the game figure and
                    ' seastats_batting_runs the season figure. Each comes from a different node of
                    ' the same player entry.
                    tP.stats_batting_runs = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.doubles")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_doubles = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.triples")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Game doubles, triples and homeRuns come after runs, mirroring the order of
                    ' the season block. The order differs, though, once strikeOuts and the walk
                    ' counts appear.
                    tP.stats_batting_triples = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.homeRuns")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_homeRuns = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.strikeOuts")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_strikeOuts = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.baseOnBalls")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' baseOnBalls and intentionalWalks are read only from the game batting block.
                    ' The season batting block above reads neither.
                    tP.stats_batting_baseOnBalls = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.intentionalWalks")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_intentionalWalks = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.hits")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Game batting hits go here. The stats.pitching.hits node read further down is
                    ' a different node and fills stats_pitching_hits.
                    tP.stats_batting_hits = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.hitByPitch")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_hitByPitch = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.atBats")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Game atBats is read after hits, the reverse of the season block, where hits
                    ' also precede atBats. The relative order is the same, but other fields sit
                    ' between them.
                    tP.stats_batting_atBats = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.caughtStealing")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_caughtStealing = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.stolenBases")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Game stolenBases comes after caughtStealing. Both are stored without forming
                    ' the stolenBasePercentage, which is read from its own node earlier in this
                    ' block.
                    tP.stats_batting_stolenBases = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.rbi")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_batting_rbi = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.batting.leftOnBase")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' leftOnBase ends the game batting block. The sub then moves on to game
                    ' pitching under stats.pitching.
                    tP.stats_batting_leftOnBase = _JToken.ToString
                End If
                'PITCHING STATS
                Try
                    ' Game pitching figures are requested for every player, batter or not. When a
                    ' player has no pitching entry the paths do not resolve, and these fields stay
                    ' as they were.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.strikeOuts")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Game pitching strikeouts land in stats_pitching_strikeOuts. They are
                    ' separate from the batting strikeouts read above even when both nodes exist
                    ' for one player.
                    tP.stats_pitching_strikeOuts = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.baseOnBalls")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_pitching_baseOnBalls = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.hits")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' A player with both batting and pitching game blocks gets both hit counts,
                    ' each from its own node.
                    tP.stats_pitching_hits = _JToken.ToString
                End If
                Try
                    ' numberOfPitches and pitchesThrown are separate feed fields and are stored in
                    ' separate tP fields. Neither is derived from the other here.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.numberOfPitches")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' When both numberOfPitches and pitchesThrown resolve, both fields are
                    ' written. When only one resolves, the other keeps its earlier value.
                    tP.stats_pitching_numberOfPitches = _JToken.ToString
                End If
                Try
                    ' inningsPitched is stored as the feed's text, so no arithmetic on innings
                    ' happens in this sub.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.inningsPitched")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_pitching_inningsPitched = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.battersFaced")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' battersFaced is read as given and is not compared with the pitch counts or
                    ' strikes read nearby.
                    tP.stats_pitching_battersFaced = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.pitchesThrown")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_pitching_pitchesThrown = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.balls")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' balls and strikes are separate nodes. No total is formed from them here.
                    tP.stats_pitching_balls = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.strikes")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.stats_pitching_strikes = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".stats.pitching.strikePercentage")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' strikePercentage is read from the feed rather than computed. For example, 60
                    ' strikes out of 90 pitches sets nothing here unless the strikePercentage node
                    ' itself resolves.
                    tP.stats_pitching_strikePercentage = _JToken.ToString
                End If


                'SEASON STATS
                'PITCHING
                Try
                    ' Season pitching totals follow the game pitching block and are also requested
                    ' for every player. A player without them keeps earlier values in the
                    ' seastats_pitching_ fields.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.gamesStarted")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' gamesStarted opens the season pitching block and is read for every player,
                    ' batters included, like the game pitching block above.
                    tP.seastats_pitching_gamesStarted = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.strikeOuts")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' This is the fourth strikeOuts read. It fills seastats_pitching_strikeOuts
                    ' and leaves the three earlier strikeout fields untouched.
                    tP.seastats_pitching_strikeOuts = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.baseOnBalls")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_pitching_baseOnBalls = _JToken.ToString
                End If

                Try
                    ' era is kept as text like the other rate figures, with no conversion or
                    ' default applied when it is absent.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.era")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_pitching_era = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.numberOfPitches")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Season numberOfPitches and, further down, season pitchesThrown are read
                    ' independently, the same way as in the game pitching block.
                    tP.seastats_pitching_numberOfPitches = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.inningsPitched")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Season inningsPitched is stored as text, the same as the game value, and no
                    ' sum or conversion is made between the two.
                    tP.seastats_pitching_inningsPitched = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.wins")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_pitching_wins = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.losses")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' wins and losses are stored as read. They feed nothing else in this sub.
                    tP.seastats_pitching_losses = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.saves")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_pitching_saves = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.saveOpportunities")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' saves and saveOpportunities are kept as two text fields, and no ratio of
                    ' them is formed here.
                    tP.seastats_pitching_saveOpportunities = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.holds")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_pitching_holds = _JToken.ToString
                End If
                Try
                    ' whip is read as text, the same as era, and is left unchanged when the node
                    ' is missing.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.whip")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_pitching_whip = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.battersFaced")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Season battersFaced sits apart from the game value in
                    ' stats_pitching_battersFaced.
                    tP.seastats_pitching_battersFaced = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.gamesPitched")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' gamesPitched and gamesStarted are separate nodes. Neither is checked against
                    ' the other.
                    tP.seastats_pitching_gamesPitched = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.completeGames")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_pitching_completeGames = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.shutouts")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_pitching_shutouts = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.pitchesThrown")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' Season pitchesThrown, balls and strikes follow one after another. A throw in
                    ' any of them blocks the ones after it, including winPercentage.
                    tP.seastats_pitching_pitchesThrown = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.balls")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_pitching_balls = _JToken.ToString
                End If
                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.strikes")
                Catch ex As Exception
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    tP.seastats_pitching_strikes = _JToken.ToString
                End If
                Try
                    ' This is the last read. An exception here or earlier only affects the fields
                    ' read after it. Fields already written in this call stay written.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sPlayerID & ".seasonStats.pitching.winPercentage")
                Catch ex As Exception
                    ' Setting the flag here can only block the single assignment just below,
                    ' because no read follows this one.
                    bJTokenError = True
                End Try
                If bJTokenError = False And Not _JToken Is Nothing Then
                    ' winPercentage comes from its own node, not from wins and losses. For
                    ' example, 6 wins and 4 losses leave this field unchanged when the node is
                    ' missing. tP is passed ByRef but is never reassigned in this sub; only its
                    ' members change, and they are the sub's only output.
                    tP.seastats_pitching_winPercentage = _JToken.ToString
                End If

            End If
        End If
    End Sub

End Class
