' Turns a game-feed JSON object into the team data held in ExportCLS, one side at a time, chosen
' by a "home"/"away" string or a Boolean. Four ID readers walk the boxscore's batters, pitchers,
' bench and bullpen arrays by index and pool the IDs into the shared lists lHomePlayerIDs and
' lGuestPlayerIDs. Those lists must be filled before BuildRosterAndStats turns each ID into a
' clsPlayer through ReadBatterInfo and ReadBatterAtBats, appends it to the team's Players array
' and sorts the array by last name. ExtractTeamInfo copies team names and record fields from
' gameData. ExtractBattingOrder fills a fixed nine-slot BattingOrder with lineup players and their
' boxscore details. JSON values are stored as token text, and a missing path gives a Nothing token
' whose ToString throws, which the surrounding Try absorbs.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Collects the IDs from the side's boxscore batters array into the shared ID list for that
    ''' side. BuildRosterAndStats reads that list later.
    ''' </summary>
    Public Sub ReadBatterIDs(ByRef _JObject As Newtonsoft.Json.Linq.JObject, sHomeOrAway As String)
        ' The side check trims and ignores case, but the JSONPath below is built from sHomeOrAway
        ' exactly as passed, so the text must match the JSON key "home" or "away".
        If (sHomeOrAway.Trim.ToLower() = "home" Or sHomeOrAway.Trim.ToLower() = "away") Then
            Dim token As Newtonsoft.Json.Linq.JToken = Nothing
            Dim bErrorTrapped As Boolean = False
            Dim iIterator As Integer = 0
            ' Index-by-index walk. SelectToken returns Nothing once the index passes the end of
            ' the array, and that ends the loop through Exit Do. For example, with three batters,
            ' indices 0 to 2 are added and index 3 stops the walk. An exception from SelectToken
            ' also ends it.
            Do Until bErrorTrapped
                Try
                    token = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".batters[" & iIterator.ToString() & "]")
                Catch ex As Exception
                    bErrorTrapped = True
                End Try
                If Not bErrorTrapped And token IsNot Nothing Then

                    If sHomeOrAway.Trim.ToLower() = "home" Then
                        ' The Contains check keeps each ID once per list. The list is shared with
                        ' the other three readers, so a player who appears both as a batter and on
                        ' the bench is stored only once.
                        If Not lHomePlayerIDs.Contains(token.ToString()) Then lHomePlayerIDs.Add(token.ToString())
                    ElseIf sHomeOrAway.Trim.ToLower() = "away" Then
                        If Not lGuestPlayerIDs.Contains(token.ToString()) Then lGuestPlayerIDs.Add(token.ToString())
                    End If

                    iIterator += 1
                Else
                    Exit Do
                End If
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Same index walk as ReadBatterIDs, but over the side's pitchers array. It feeds the same
    ''' per-side ID list, so pitchers and batters end up pooled together.
    ''' </summary>
    Public Sub ReadPitcherIDs(ByRef _JObject As Newtonsoft.Json.Linq.JObject, sHomeOrAway As String)
        If (sHomeOrAway.Trim.ToLower() = "home" Or sHomeOrAway.Trim.ToLower() = "away") Then
            Dim token As Newtonsoft.Json.Linq.JToken = Nothing
            Dim bErrorTrapped As Boolean = False
            Dim iIterator As Integer = 0
            Do Until bErrorTrapped
                Try
                    token = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".pitchers[" & iIterator.ToString() & "]")
                Catch ex As Exception
                    bErrorTrapped = True
                End Try
                If Not bErrorTrapped And token IsNot Nothing Then

                    If sHomeOrAway.Trim.ToLower() = "home" Then
                        ' Duplicate guard against IDs already added by any of the readers for this
                        ' side.
                        If Not lHomePlayerIDs.Contains(token.ToString()) Then lHomePlayerIDs.Add(token.ToString())
                    ElseIf sHomeOrAway.Trim.ToLower() = "away" Then
                        If Not lGuestPlayerIDs.Contains(token.ToString()) Then lGuestPlayerIDs.Add(token.ToString())
                    End If

                    iIterator += 1
                Else
                    Exit Do
                End If
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Same walk over the side's bench array. Bench IDs go into the same pooled list, so they
    ''' become roster candidates like everyone else.
    ''' </summary>
    Public Sub ReadBenchIDs(ByRef _JObject As Newtonsoft.Json.Linq.JObject, sHomeOrAway As String)
        If (sHomeOrAway.Trim.ToLower() = "home" Or sHomeOrAway.Trim.ToLower() = "away") Then
            Dim token As Newtonsoft.Json.Linq.JToken = Nothing
            Dim bErrorTrapped As Boolean = False
            Dim iIterator As Integer = 0
            Do Until bErrorTrapped
                Try
                    token = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".bench[" & iIterator.ToString() & "]")
                Catch ex As Exception
                    bErrorTrapped = True
                End Try
                If Not bErrorTrapped And token IsNot Nothing Then

                    If sHomeOrAway.Trim.ToLower() = "home" Then
                        If Not lHomePlayerIDs.Contains(token.ToString()) Then lHomePlayerIDs.Add(token.ToString())
                    ElseIf sHomeOrAway.Trim.ToLower() = "away" Then
                        If Not lGuestPlayerIDs.Contains(token.ToString()) Then lGuestPlayerIDs.Add(token.ToString())
                    End If

                    iIterator += 1
                Else
                    Exit Do
                End If
            Loop

        End If
    End Sub

    ''' <summary>
    ''' Same walk over the side's bullpen array. This is the last of the four sources that feed the
    ''' per-side ID list.
    ''' </summary>
    Public Sub ReadBullPenIDs(ByRef _JObject As Newtonsoft.Json.Linq.JObject, sHomeOrAway As String)
        If (sHomeOrAway.Trim.ToLower() = "home" Or sHomeOrAway.Trim.ToLower() = "away") Then
            Dim token As Newtonsoft.Json.Linq.JToken = Nothing
            Dim bErrorTrapped As Boolean = False
            Dim iIterator As Integer = 0
            Do Until bErrorTrapped
                Try
                    token = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".bullpen[" & iIterator.ToString() & "]")
                Catch ex As Exception
                    bErrorTrapped = True
                End Try
                If Not bErrorTrapped And token IsNot Nothing Then
                    If sHomeOrAway.Trim.ToLower() = "home" Then
                        If Not lHomePlayerIDs.Contains(token.ToString()) Then lHomePlayerIDs.Add(token.ToString())
                    ElseIf sHomeOrAway.Trim.ToLower() = "away" Then
                        If Not lGuestPlayerIDs.Contains(token.ToString()) Then lGuestPlayerIDs.Add(token.ToString())
                    End If

                    iIterator += 1
                Else
                    Exit Do
                End If
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Builds the side's Players array from the pooled ID list. Each ID is turned into a clsPlayer,
    ''' appended, and then the whole array is re-sorted by lastName. If the ID list is empty or
    ''' Nothing, nothing is added, but any existing roster is still sorted.
    ''' </summary>
    Public Sub BuildRosterAndStats(ByRef _JObject As Newtonsoft.Json.Linq.JObject, sHomeOrAway As String)
        If (sHomeOrAway.Trim.ToLower() = "home" Or sHomeOrAway.Trim.ToLower() = "away") Then
            If sHomeOrAway.Trim.ToLower() = "home" Then
                'first add all the players to home roster
                If lHomePlayerIDs IsNot Nothing AndAlso lHomePlayerIDs.Count > 0 Then
                    Dim sPlayerID As String = ""
                    ' Distinct is a second guard against repeated IDs. Each ID is trimmed and
                    ' lowercased before it is handed to the readers.
                    For Each sPlayerID In lHomePlayerIDs.Distinct

                        If Not sPlayerID = "" Then
                            ' A fresh player object for each ID. ReadBatterInfo and
                            ' ReadBatterAtBats fill it by reference.
                            Dim tmpPlayer As New clsPlayer
                            'READ Bio
                            ReadBatterInfo(_JObject, sHomeOrAway, sPlayerID.Trim.ToLower(), tmpPlayer)
                            'READ Stats
                            ReadBatterAtBats(_JObject, sPlayerID.Trim.ToLower(), tmpPlayer)

                            ' Players whose fullName is still empty after ReadBatterInfo are
                            ' dropped. The roster check compares Player_ID, so calling this method
                            ' again with the same data adds nothing new.
                            If Not tmpPlayer.fullName = "" AndAlso Not IsPlayerInHomeRoster(tmpPlayer.Player_ID) Then
                                ' Grows the array by exactly one. With 3 players, iLastIndex is 3,
                                ' ReDim Preserve makes indices 0 to 3 (length 4), and the new
                                ' player goes into slot 3. With no array yet, the length is 0 and
                                ' a one-slot array is created.
                                Dim iLastIndex As Integer = ReturnHomeRosterLength()
                                ReDim Preserve ExportCLS.HomeTeam.Players(iLastIndex)
                                ExportCLS.HomeTeam.Players(ExportCLS.HomeTeam.Players.Length() - 1) = New clsPlayer
                                ' This replaces the New clsPlayer placed on the previous line, so
                                ' the roster holds the same object the readers filled.
                                ExportCLS.HomeTeam.Players(ExportCLS.HomeTeam.Players.Length() - 1) = tmpPlayer
                            End If
                        End If

                    Next
                End If

                'Now we have all the players for the home team, so we can just sort the home ROSTER
                If ExportCLS.HomeTeam.Players IsNot Nothing AndAlso ExportCLS.HomeTeam.Players.Length > 0 Then
                    ' Sorts with String.CompareTo, which is culture-aware, so the order follows
                    ' the current culture's string rules. The sort runs over the whole array on
                    ' every call.
                    Array.Sort(ExportCLS.HomeTeam.Players, Function(Plyr1, Plyr2) Plyr1.lastName.CompareTo(Plyr2.lastName))
                End If
            ElseIf sHomeOrAway.Trim.ToLower() = "away" Then
                If sHomeOrAway.Trim.ToLower() = "away" Then
                    'first add all the players to away roster
                    If lGuestPlayerIDs IsNot Nothing AndAlso lGuestPlayerIDs.Count > 0 Then
                        Dim sPlayerID As String = ""
                        ' Guest-side twin of the home loop, using lGuestPlayerIDs,
                        ' IsPlayerInGuestRoster and ReturnGuestRosterLength.
                        For Each sPlayerID In lGuestPlayerIDs.Distinct

                            If Not sPlayerID = "" Then
                                Dim tmpPlayer As New clsPlayer
                                'READ Bio
                                ReadBatterInfo(_JObject, sHomeOrAway, sPlayerID.Trim.ToLower(), tmpPlayer)
                                'READ Stats
                                ReadBatterAtBats(_JObject, sPlayerID.Trim.ToLower(), tmpPlayer)

                                ' Same filter as the home side: a player is kept only if a
                                ' fullName was found and the Player_ID is not already on the guest
                                ' roster.
                                If Not tmpPlayer.fullName = "" AndAlso Not IsPlayerInGuestRoster(tmpPlayer.Player_ID) Then
                                    Dim iLastIndex As Integer = ReturnGuestRosterLength()
                                    ' Appends one slot at the end, just as the home side does.
                                    ReDim Preserve ExportCLS.GuestTeam.Players(iLastIndex)
                                    ExportCLS.GuestTeam.Players(ExportCLS.GuestTeam.Players.Length() - 1) = New clsPlayer
                                    ExportCLS.GuestTeam.Players(ExportCLS.GuestTeam.Players.Length() - 1) = tmpPlayer
                                End If
                            End If

                        Next
                    End If

                    'Now we have all the players for the away team, so we can just sort the away ROSTER
                    If ExportCLS.GuestTeam.Players IsNot Nothing AndAlso ExportCLS.GuestTeam.Players.Length > 0 Then
                        ' Re-sorts the guest roster by lastName after each build.
                        Array.Sort(ExportCLS.GuestTeam.Players, Function(Plyr1, Plyr2) Plyr1.lastName.CompareTo(Plyr2.lastName))
                    End If
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when ExportCLS, HomeTeam or the Players array is Nothing. That makes the first
    ''' append in BuildRosterAndStats size the array to one slot.
    ''' </summary>
    Private Function ReturnHomeRosterLength() As Integer
        If ExportCLS Is Nothing Then Return 0
        If ExportCLS.HomeTeam Is Nothing Then Return 0
        If ExportCLS.HomeTeam.Players Is Nothing Then Return 0
        Return ExportCLS.HomeTeam.Players.Length
    End Function
    ''' <summary>
    ''' Guest counterpart: returns 0 for any missing link, otherwise the current Players length.
    ''' </summary>
    Private Function ReturnGuestRosterLength() As Integer
        If ExportCLS Is Nothing Then Return 0
        If ExportCLS.GuestTeam Is Nothing Then Return 0
        If ExportCLS.GuestTeam.Players Is Nothing Then Return 0
        Return ExportCLS.GuestTeam.Players.Length
    End Function

    ''' <summary>
    ''' Linear scan of the home roster. Both IDs are trimmed and lowercased, so "ABC " matches
    ''' "abc". Returns False when there is no roster yet.
    ''' </summary>
    Private Function IsPlayerInHomeRoster(ByVal sID As String) As Boolean
        If ExportCLS Is Nothing Then Return False
        If ExportCLS.HomeTeam Is Nothing Then Return False
        If ExportCLS.HomeTeam.Players Is Nothing Then Return False
        Dim bInRosterAlready As Boolean = False
        For Each tmpPlayer As clsPlayer In ExportCLS.HomeTeam.Players
            If tmpPlayer.Player_ID.Trim.ToLower() = sID.Trim.ToLower() Then
                bInRosterAlready = True
                Exit For
            End If
        Next
        Return bInRosterAlready
    End Function

    ''' <summary>
    ''' Guest roster lookup with the same trimmed, case-insensitive compare. Nothing slots are
    ''' passed over.
    ''' </summary>
    Private Function IsPlayerInGuestRoster(ByVal sID As String) As Boolean
        If ExportCLS Is Nothing Then Return False
        If ExportCLS.GuestTeam Is Nothing Then Return False
        If ExportCLS.GuestTeam.Players Is Nothing Then Return False
        Dim bInRosterAlready As Boolean = False
        For Each tmpPlayer As clsPlayer In ExportCLS.GuestTeam.Players
            If tmpPlayer IsNot Nothing AndAlso tmpPlayer.Player_ID.Trim.ToLower() = sID.Trim.ToLower() Then
                bInRosterAlready = True
                Exit For
            End If
        Next
        Return bInRosterAlready
    End Function

    ''' <summary>
    ''' Copies the team identity and record fields from gameData.teams.&lt;side&gt; into HomeTeam or
    ''' GuestTeam, storing each as its token text.
    ''' </summary>
    Private Sub ExtractTeamInfo(ByRef _JObject As Newtonsoft.Json.Linq.JObject, HomeTeam As Boolean)
        AddMessageToLog("Extract Team Info : Home:" & HomeTeam.ToString(), False)
        'extract GameData information
        Dim sHomeGuest As String = ""
        ' Maps the Boolean onto the JSON key used in every path below.
        If HomeTeam = True Then sHomeGuest = "home"
        If HomeTeam = False Then sHomeGuest = "away"
        Try


            Dim token As Newtonsoft.Json.Linq.JToken = Nothing


            ' The fields are read in a fixed order. If a path is missing, the token is Nothing and
            ' ToString throws, which jumps to the Catch. Fields assigned before that point keep
            ' their new values, and the fields after it keep whatever they held before.
            token = _JObject.SelectToken("$.gameData.teams." & sHomeGuest & ".name")
            If HomeTeam Then ExportCLS.HomeTeam.FullName = token.ToString() Else ExportCLS.GuestTeam.FullName = token.ToString()

            token = _JObject.SelectToken("$.gameData.teams." & sHomeGuest & ".shortName")
            If HomeTeam Then ExportCLS.HomeTeam.ShortName = token.ToString() Else ExportCLS.GuestTeam.ShortName = token.ToString()

            token = _JObject.SelectToken("$.gameData.teams." & sHomeGuest & ".abbreviation")
            If HomeTeam Then ExportCLS.HomeTeam.AbbreviationName = token.ToString() Else ExportCLS.GuestTeam.AbbreviationName = token.ToString()

            token = _JObject.SelectToken("$.gameData.teams." & sHomeGuest & ".id")
            If HomeTeam Then ExportCLS.HomeTeam.API_ID = token.ToString() Else ExportCLS.GuestTeam.API_ID = token.ToString()

            token = _JObject.SelectToken("$.gameData.teams." & sHomeGuest & ".locationName")
            If HomeTeam Then ExportCLS.HomeTeam.LocationName = token.ToString() Else ExportCLS.GuestTeam.LocationName = token.ToString()

            token = _JObject.SelectToken("$.gameData.teams." & sHomeGuest & ".firstYearOfPlay")
            ' firstYearOfPlay is stored as text, like every other field here.
            If HomeTeam Then ExportCLS.HomeTeam.FirstYearOfPlay = token.ToString() Else ExportCLS.GuestTeam.FirstYearOfPlay = token.ToString()

            ' The record fields come from the nested record object. The league figures come from
            ' record.leagueRecord.
            token = _JObject.SelectToken("$.gameData.teams." & sHomeGuest & ".record.wins")
            If HomeTeam Then ExportCLS.HomeTeam.Record_Wins = token.ToString() Else ExportCLS.GuestTeam.Record_Wins = token.ToString()

            token = _JObject.SelectToken("$.gameData.teams." & sHomeGuest & ".record.losses")
            If HomeTeam Then ExportCLS.HomeTeam.Record_Losses = token.ToString() Else ExportCLS.GuestTeam.Record_Losses = token.ToString()

            token = _JObject.SelectToken("$.gameData.teams." & sHomeGuest & ".record.winningPercentage")
            If HomeTeam Then ExportCLS.HomeTeam.Record_winningPercentage = token.ToString() Else ExportCLS.GuestTeam.Record_winningPercentage = token.ToString()

            token = _JObject.SelectToken("$.gameData.teams." & sHomeGuest & ".record.leagueRecord.wins")
            If HomeTeam Then ExportCLS.HomeTeam.leagueRecord_Wins = token.ToString() Else ExportCLS.GuestTeam.leagueRecord_Wins = token.ToString()

            token = _JObject.SelectToken("$.gameData.teams." & sHomeGuest & ".record.leagueRecord.losses")
            If HomeTeam Then ExportCLS.HomeTeam.leagueRecord_Losses = token.ToString() Else ExportCLS.GuestTeam.leagueRecord_Losses = token.ToString()

            token = _JObject.SelectToken("$.gameData.teams." & sHomeGuest & ".record.leagueRecord.pct")
            If HomeTeam Then ExportCLS.HomeTeam.leagueRecord_PCT = token.ToString() Else ExportCLS.GuestTeam.leagueRecord_PCT = token.ToString()


        Catch ex As Exception
            ' On any failure the user sees a message box and the method returns. Nothing is
            ' written to the log and no exception escapes.
            MsgBox("ER")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the side's nine-slot BattingOrder from boxscore battingOrder IDs. It pulls the
    ''' names from gameData.players and the jersey, position, season batting and game status from
    ''' the team's boxscore players map.
    ''' </summary>
    Private Sub ExtractBattingOrder(ByRef _JObject As Newtonsoft.Json.Linq.JObject, bHomeTeam As Boolean)
        AddMessageToLog("Extract BattingOrder : Home:" & bHomeTeam.ToString(), False)
        Dim token As Newtonsoft.Json.Linq.JToken = Nothing
        Dim bErrorTrapped As Boolean = False

        Dim iIterator As Integer = 0
        Dim sHomeAway As String = ""
        If bHomeTeam = True Then
            ' ReDim without Preserve discards any previous lineup. An upper bound of 8 gives slots
            ' 0 to 8, which is nine batters.
            ReDim ExportCLS.HomeTeam.BattingOrder(8)
            sHomeAway = "home"
        Else
            ReDim ExportCLS.GuestTeam.BattingOrder(8)
            sHomeAway = "away"
        End If

        ' Fixed nine passes, one for each lineup spot.
        For iIterator = 0 To 8

            If bHomeTeam Then
                ' Every slot gets a new clsPlayer before any lookup, so slots are never Nothing,
                ' even when the lineup has fewer than nine entries.
                ExportCLS.HomeTeam.BattingOrder(iIterator) = New clsPlayer
            Else
                ExportCLS.GuestTeam.BattingOrder(iIterator) = New clsPlayer
            End If

            Try
                ' When battingOrder has no entry at this index, the token is Nothing and the slot
                ' stays blank.
                token = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeAway & ".battingOrder[" & iIterator.ToString() & "]")
            Catch ex As Exception
                bErrorTrapped = True
            End Try
            If Not bErrorTrapped And token IsNot Nothing Then
                Dim sPlayerID As String = ""
                sPlayerID = token.ToString()
                If Not String.IsNullOrEmpty(sPlayerID) Then
                    Try


                        If bHomeTeam Then
                            ' Player_ID is set first, so it survives even if a later lookup for
                            ' this slot fails.
                            ExportCLS.HomeTeam.BattingOrder(iIterator).Player_ID = sPlayerID
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iIterator).Player_ID = sPlayerID

                        End If

                        ' gameData keys players as "ID" plus the numeric ID. For example, ID 12345
                        ' gives "$.gameData.players.ID12345.fullName". This read is not
                        ' null-checked, so a missing player throws and skips the rest of the slot.
                        token = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".fullName")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iIterator).fullName = token.ToString()
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iIterator).fullName = token.ToString()

                        End If

                        Try
                            ' useName is optional. Only a found token overwrites firstName;
                            ' otherwise it keeps the clsPlayer default.
                            token = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".useName")
                        Catch ex As Exception
                            bErrorTrapped = True
                        End Try
                        If Not bErrorTrapped And token IsNot Nothing Then
                            If bHomeTeam Then
                                ExportCLS.HomeTeam.BattingOrder(iIterator).firstName = token.ToString()
                            Else
                                ExportCLS.GuestTeam.BattingOrder(iIterator).firstName = token.ToString()

                            End If
                        End If

                        Try
                            ' useLastName is handled the same way. A missing value leaves lastName
                            ' at its default.
                            token = _JObject.SelectToken("$.gameData.players.ID" & sPlayerID & ".useLastName")
                        Catch ex As Exception
                            bErrorTrapped = True
                        End Try
                        If Not bErrorTrapped And token IsNot Nothing Then
                            If bHomeTeam Then
                                ExportCLS.HomeTeam.BattingOrder(iIterator).lastName = token.ToString()
                            Else
                                ExportCLS.GuestTeam.BattingOrder(iIterator).lastName = token.ToString()

                            End If
                        End If

                        'jerseyNumber
                        token = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeAway & ".players.ID" & sPlayerID & ".jerseyNumber")
                        ' From here on the values come from the team's boxscore players map, which
                        ' uses the same "ID"-prefixed key. These reads are not null-checked, so
                        ' the first missing one ends the slot's fill.
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iIterator).jerseyNumber = token.ToString()
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iIterator).jerseyNumber = token.ToString()

                        End If


                        ' Position code and abbreviation come from the player's boxscore position
                        ' object.
                        token = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeAway & ".players.ID" & sPlayerID & ".position.code")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iIterator).position_code = token.ToString()
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iIterator).position_code = token.ToString()

                        End If

                        token = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeAway & ".players.ID" & sPlayerID & ".position.abbreviation")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iIterator).position_abbreviation = token.ToString()
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iIterator).position_abbreviation = token.ToString()

                        End If


                        ' Season batting average and RBI are stored as their token text.
                        token = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeAway & ".players.ID" & sPlayerID & ".seasonStats.batting.avg")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iIterator).seastats_batting_avg = token.ToString()
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iIterator).seastats_batting_avg = token.ToString()

                        End If

                        token = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeAway & ".players.ID" & sPlayerID & ".seasonStats.batting.rbi")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iIterator).seastats_batting_rbi = token.ToString()
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iIterator).seastats_batting_rbi = token.ToString()

                        End If

                        ' The game status flags are stored as token text, not as Booleans.
                        token = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeAway & ".players.ID" & sPlayerID & ".gameStatus.isCurrentBatter")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iIterator).isCurrentBatter = token.ToString()
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iIterator).isCurrentBatter = token.ToString()

                        End If

                        ' isCurrentPitcher is the last field read for the slot, so it is the first
                        ' to be lost when any earlier lookup fails.
                        token = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeAway & ".players.ID" & sPlayerID & ".gameStatus.isCurrentPitcher")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iIterator).isCurrentPitcher = token.ToString()
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iIterator).isCurrentPitcher = token.ToString()
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If
        Next
    End Sub

End Class
