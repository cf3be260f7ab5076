' Builds the home and guest team data in ExportCLS from a game feed parsed into a Newtonsoft
' JObject, where every lookup is a JSONPath string built from the side key "home" or "away". Four
' ID readers walk one side's boxscore batters, pitchers, bench and bullpen arrays and collect
' player ID strings into lHomePlayerIDs or lGuestPlayerIDs. BuildRosterAndStats must run after
' them: it turns each collected ID into a clsPlayer, appends it to that side's Players array and
' sorts the array by last name. ExtractTeamInfo copies the team's names, ID and records, and
' ExtractBattingOrder fills a fixed nine-slot lineup.
Imports VB = Microsoft.VisualBasic
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Math
Imports System.Management 'Add reference to wmi object library

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Walks liveData.boxscore.teams.&lt;side&gt;.batters by index from 0 and appends each ID not
    ''' already present to the side's list. The loop ends at the first index where SelectToken finds
    ''' nothing, for example index 3 of a three-entry array, or where it throws. Trim and ToLower
    ''' let " Home " pass the side check, but the path uses sHomeOrAway unchanged, and path property
    ''' names must match the JSON key exactly. Any other side value leaves both lists unchanged.
    ''' </summary>
    Public Sub ReadBatterIDs(ByRef _JObject As JObject, ByVal sHomeOrAway As String)
        If sHomeOrAway.Trim.ToLower = "home" Or sHomeOrAway.Trim.ToLower = "away" Then
            Dim _JToken As JToken = Nothing
            Dim bError As Boolean = False
            Dim iCounter As Integer = 0

            Do Until bError = True

                Try
                    ' A past-the-end index makes SelectToken return Nothing rather than throw, and
                    ' that is the normal way this loop stops.
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".batters[" & iCounter.ToString & "]")
                Catch ex As Exception
                    bError = True
                End Try
                ' Both the exception case and the Nothing case reach Exit Do here. The Do
                ' condition alone would not stop the loop on a Nothing token.
                If bError = False And Not _JToken Is Nothing Then
                    If sHomeOrAway.Trim.ToLower = "home" Then
                        ' All four readers share one list per side, so a player listed both as
                        ' batter and pitcher is stored once. ToString gives the raw value, so
                        ' 12345 becomes "12345".
                        If Not lHomePlayerIDs.Contains(_JToken.ToString) Then
                            lHomePlayerIDs.Add(_JToken.ToString)
                        End If

                    ElseIf sHomeOrAway.Trim.ToLower = "away" Then

                        If Not lGuestPlayerIDs.Contains(_JToken.ToString) Then
                            lGuestPlayerIDs.Add(_JToken.ToString)
                        End If

                    End If
                Else
                    Exit Do
                End If
                iCounter += 1

            Loop
        End If
    End Sub
    ''' <summary>
    ''' Same index walk as ReadBatterIDs, over the side's pitchers array. It adds to the same
    ''' per-side lists and skips IDs already collected.
    ''' </summary>
    Public Sub ReadPitcherIDs(ByRef _JObject As JObject, ByVal sHomeOrAway As String)
        If sHomeOrAway.Trim.ToLower = "home" Or sHomeOrAway.Trim.ToLower = "away" Then
            Dim _JToken As JToken = Nothing
            Dim bError As Boolean = False
            Dim iCounter As Integer = 0

            Do Until bError = True

                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".pitchers[" & iCounter.ToString & "]")
                Catch ex As Exception
                    bError = True
                End Try
                If bError = False And Not _JToken Is Nothing Then
                    If sHomeOrAway.Trim.ToLower = "home" Then
                        If Not lHomePlayerIDs.Contains(_JToken.ToString) Then
                            lHomePlayerIDs.Add(_JToken.ToString)
                        End If
                    ElseIf sHomeOrAway.Trim.ToLower = "away" Then

                        If Not lGuestPlayerIDs.Contains(_JToken.ToString) Then
                            lGuestPlayerIDs.Add(_JToken.ToString)
                        End If

                    End If
                Else
                    Exit Do
                End If
                iCounter += 1

            Loop
        End If
    End Sub
    ''' <summary>
    ''' Same index walk over the side's bench array. Call order among the four readers only changes
    ''' list order, and BuildRosterAndStats sorts the final roster anyway.
    ''' </summary>
    Public Sub ReadBenchIDs(ByRef _JObject As JObject, ByVal sHomeOrAway As String)
        If sHomeOrAway.Trim.ToLower = "home" Or sHomeOrAway.Trim.ToLower = "away" Then
            Dim _JToken As JToken = Nothing
            Dim bError As Boolean = False
            Dim iCounter As Integer = 0

            Do Until bError = True

                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".bench[" & iCounter.ToString & "]")
                Catch ex As Exception
                    bError = True
                End Try
                If bError = False And Not _JToken Is Nothing Then


                    If sHomeOrAway.Trim.ToLower = "home" Then
                        If Not lHomePlayerIDs.Contains(_JToken.ToString) Then
                            lHomePlayerIDs.Add(_JToken.ToString)
                        End If
                    ElseIf sHomeOrAway.Trim.ToLower = "away" Then

                        If Not lGuestPlayerIDs.Contains(_JToken.ToString) Then
                            lGuestPlayerIDs.Add(_JToken.ToString)
                        End If

                    End If

                Else
                    Exit Do
                End If
                iCounter += 1

            Loop
        End If
    End Sub
    ''' <summary>
    ''' Same index walk over the side's bullpen array, feeding the same shared lists that
    ''' BuildRosterAndStats later reads.
    ''' </summary>
    Public Sub ReadBullPenIDs(ByRef _JObject As JObject, ByVal sHomeOrAway As String)
        If sHomeOrAway.Trim.ToLower = "home" Or sHomeOrAway.Trim.ToLower = "away" Then
            Dim _JToken As JToken = Nothing
            Dim bError As Boolean = False
            Dim iCounter As Integer = 0

            Do Until bError = True

                Try
                    _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".bullpen[" & iCounter.ToString & "]")
                Catch ex As Exception
                    bError = True
                End Try
                If bError = False And Not _JToken Is Nothing Then


                    If sHomeOrAway.Trim.ToLower = "home" Then
                        If Not lHomePlayerIDs.Contains(_JToken.ToString) Then
                            lHomePlayerIDs.Add(_JToken.ToString)
                        End If
                    ElseIf sHomeOrAway.Trim.ToLower = "away" Then

                        If Not lGuestPlayerIDs.Contains(_JToken.ToString) Then
                            lGuestPlayerIDs.Add(_JToken.ToString)
                        End If

                    End If

                Else
                    Exit Do
                End If
                iCounter += 1

            Loop
        End If
    End Sub


    ''' <summary>
    ''' Turns the IDs collected for one side into clsPlayer entries in ExportCLS. For each distinct,
    ''' non-blank ID it creates a fresh clsPlayer and lets ReadBatterInfo and ReadBatterAtBats fill
    ''' it from the same JObject, passing the ID trimmed and lower-cased. The player is kept only if
    ''' it ends up with a full name and its Player_ID is not already in the roster. Because that
    ''' check runs against the existing array, a second call for the same side adds no duplicates.
    ''' </summary>
    Public Sub BuildRosterAndStats(ByRef _JObject As JObject, ByVal sHomeOrAway As String)
        If sHomeOrAway.Trim.ToLower = "home" Or sHomeOrAway.Trim.ToLower = "away" Then

            If sHomeOrAway.Trim.ToLower = "home" Then

                If Not lHomePlayerIDs Is Nothing Then
                    If lHomePlayerIDs.Count > 0 Then
                        Dim sID As String = ""
                        For Each sID In lHomePlayerIDs.Distinct
                            ' Blank IDs are skipped before any lookup is made.
                            If Not sID = "" Then
                                Dim cPlayer As New clsPlayer
                                ReadBatterInfo(_JObject, sHomeOrAway, sID.Trim.ToLower, cPlayer)
                                ReadBatterAtBats(_JObject, sID.Trim.ToLower, cPlayer)
                                ' VB string equality treats Nothing as empty. A player whose info
                                ' lookup set no name at all is therefore dropped here as well.
                                If Not cPlayer.fullName = "" Then
                                    If IsPlayerInHomeRoster(cPlayer.Player_ID) = False Then
                                        ' The array grows by one slot. With 3 players the length
                                        ' is 3, ReDim Preserve to upper bound 3 gives length 4,
                                        ' and the new player goes in index 3. When Players is
                                        ' Nothing the length reads 0, and the ReDim creates a
                                        ' one-slot array.
                                        Dim iHomePlayerLength As Integer = ReturnHomeRosterLength()
                                        ReDim Preserve ExportCLS.HomeTeam.Players(iHomePlayerLength)
                                        ExportCLS.HomeTeam.Players(ExportCLS.HomeTeam.Players.Length - 1) = cPlayer

                                    End If
                                End If
                            End If
                        Next
                    End If
                End If

                If Not ExportCLS.HomeTeam.Players Is Nothing Then
                    If ExportCLS.HomeTeam.Players.Length > 0 Then
                        ' The whole array is re-sorted after every call, so earlier players are
                        ' reordered together with new ones. String.CompareTo uses the current
                        ' culture's ordering.
                        Array.Sort(ExportCLS.HomeTeam.Players, Function(Plyr1 As clsPlayer, Plyr2 As clsPlayer) Plyr1.lastName.CompareTo(Plyr2.lastName))

                    End If
                End If

            ElseIf sHomeOrAway.Trim.ToLower = "away" Then


                If sHomeOrAway.Trim.ToLower = "away" Then

                    If Not lGuestPlayerIDs Is Nothing Then
                        If lGuestPlayerIDs.Count > 0 Then
                            Dim sID As String = ""
                            ' Mirrors the home branch, writing to GuestTeam and checking
                            ' IsPlayerInGuestRoster before each append.
                            For Each sID In lGuestPlayerIDs.Distinct
                                If Not sID = "" Then
                                    Dim cPlayer As New clsPlayer
                                    ReadBatterInfo(_JObject, sHomeOrAway, sID.Trim.ToLower, cPlayer)
                                    ReadBatterAtBats(_JObject, sID.Trim.ToLower, cPlayer)
                                    If Not cPlayer.fullName = "" Then
                                        If IsPlayerInGuestRoster(cPlayer.Player_ID) = False Then
                                            Dim iGuestPlayerLength As Integer = ReturnGuestRosterLength()
                                            ' Same one-slot growth as the home side: the current
                                            ' length becomes the new upper bound.
                                            ReDim Preserve ExportCLS.GuestTeam.Players(iGuestPlayerLength)
                                            ExportCLS.GuestTeam.Players(ExportCLS.GuestTeam.Players.Length - 1) = cPlayer

                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If

                    If Not ExportCLS.GuestTeam.Players Is Nothing Then
                        If ExportCLS.GuestTeam.Players.Length > 0 Then
                            ' Guest roster is sorted by lastName the same way as the home roster.
                            Array.Sort(ExportCLS.GuestTeam.Players, Function(Plyr1 As clsPlayer, Plyr2 As clsPlayer) Plyr1.lastName.CompareTo(Plyr2.lastName))

                        End If
                    End If


                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Reports the home Players length, or 0 when any level is Nothing. BuildRosterAndStats uses
    ''' this value as the new upper bound for a one-slot growth.
    ''' </summary>
    Private Function ReturnHomeRosterLength() As Integer
        'Return Array size of Players
        If ExportCLS Is Nothing Then
            Return 0
        ElseIf ExportCLS.HomeTeam Is Nothing Then
            Return 0
        ElseIf ExportCLS.HomeTeam.Players Is Nothing Then
            Return 0
        Else
            Return ExportCLS.HomeTeam.Players.Length
        End If
    End Function
    ''' <summary>
    ''' Guest counterpart of ReturnHomeRosterLength, with the same 0 result when any level is
    ''' Nothing.
    ''' </summary>
    Private Function ReturnGuestRosterLength() As Integer
        'Return Array size of Players
        If ExportCLS Is Nothing Then
            Return 0
        ElseIf ExportCLS.GuestTeam Is Nothing Then
            Return 0
        ElseIf ExportCLS.GuestTeam.Players Is Nothing Then
            Return 0
        Else
            Return ExportCLS.GuestTeam.Players.Length
        End If
    End Function

    ''' <summary>
    ''' Matches Player_ID ignoring case and surrounding spaces and stops at the first hit. It
    ''' returns False when the roster does not exist yet.
    ''' </summary>
    Private Function IsPlayerInHomeRoster(ByVal sID As String) As Boolean
        If ExportCLS Is Nothing Then
            Return False
        ElseIf ExportCLS.HomeTeam Is Nothing Then
            Return False
        ElseIf ExportCLS.HomeTeam.Players Is Nothing Then
            Return False
        Else
            Dim bFound As Boolean = False
            For Each cPlayer As clsPlayer In ExportCLS.HomeTeam.Players
                If cPlayer.Player_ID.Trim.ToLower = sID.Trim.ToLower Then
                    bFound = True
                    Exit For
                End If
            Next
            Return bFound
        End If
    End Function

    ''' <summary>
    ''' Guest counterpart of IsPlayerInHomeRoster, using the same trimmed, lower-cased comparison.
    ''' </summary>
    Private Function IsPlayerInGuestRoster(ByVal sID As String) As Boolean
        If ExportCLS Is Nothing Then
            Return False
        ElseIf ExportCLS.GuestTeam Is Nothing Then
            Return False
        ElseIf ExportCLS.GuestTeam.Players Is Nothing Then
            Return False
        Else
            Dim bFound As Boolean = False
            For Each cPlayer As clsPlayer In ExportCLS.GuestTeam.Players
                ' Slots holding Nothing are skipped rather than compared.
                If Not cPlayer Is Nothing Then
                    If cPlayer.Player_ID.Trim.ToLower = sID.Trim.ToLower Then
                        bFound = True
                        Exit For
                    End If
                End If
            Next
            Return bFound
        End If
    End Function


    ''' <summary>
    ''' Copies the side's team fields from gameData.teams.&lt;side&gt; into HomeTeam or GuestTeam,
    ''' storing each as text through ToString. The lookups run in order inside one Try. A missing
    ''' key makes SelectToken return Nothing, the ToString that follows throws, and the message box
    ''' appears. Fields set before that point stay set, and every later field keeps its previous
    ''' value.
    ''' </summary>
    Private Sub ExtractTeamInfo(ByRef _JObject As JObject, ByVal HomeTeam As Boolean)
        AddMessageToLog("Extract Team Info : Home:" & HomeTeam.ToString, False)

        Dim sHomeOrAway As String = ""
        ' Maps the flag to the JSON key used under gameData.teams.
        If HomeTeam Then sHomeOrAway = "home" Else sHomeOrAway = "away"

        Try
            Dim _JToken As JToken = Nothing

            _JToken = _JObject.SelectToken("$.gameData.teams." & sHomeOrAway & ".name")
            ' The name is read first, so if the side key itself is absent nothing is changed.
            If HomeTeam Then ExportCLS.HomeTeam.FullName = _JToken.ToString Else ExportCLS.GuestTeam.FullName = _JToken.ToString

            _JToken = _JObject.SelectToken("$.gameData.teams." & sHomeOrAway & ".shortName")
            If HomeTeam Then ExportCLS.HomeTeam.ShortName = _JToken.ToString Else ExportCLS.GuestTeam.ShortName = _JToken.ToString


            _JToken = _JObject.SelectToken("$.gameData.teams." & sHomeOrAway & ".abbreviation")
            If HomeTeam Then ExportCLS.HomeTeam.AbbreviationName = _JToken.ToString Else ExportCLS.GuestTeam.AbbreviationName = _JToken.ToString


            _JToken = _JObject.SelectToken("$.gameData.teams." & sHomeOrAway & ".id")
            If HomeTeam Then ExportCLS.HomeTeam.API_ID = _JToken.ToString Else ExportCLS.GuestTeam.API_ID = _JToken.ToString

            _JToken = _JObject.SelectToken("$.gameData.teams." & sHomeOrAway & ".locationName")
            If HomeTeam Then ExportCLS.HomeTeam.LocationName = _JToken.ToString Else ExportCLS.GuestTeam.LocationName = _JToken.ToString


            _JToken = _JObject.SelectToken("$.gameData.teams." & sHomeOrAway & ".firstYearOfPlay")
            If HomeTeam Then ExportCLS.HomeTeam.FirstYearOfPlay = _JToken.ToString Else ExportCLS.GuestTeam.FirstYearOfPlay = _JToken.ToString


            ' Wins, losses and percentages are kept as the text of the JSON values, not as
            ' numbers.
            _JToken = _JObject.SelectToken("$.gameData.teams." & sHomeOrAway & ".record.wins")
            If HomeTeam Then ExportCLS.HomeTeam.Record_Wins = _JToken.ToString Else ExportCLS.GuestTeam.Record_Wins = _JToken.ToString

            _JToken = _JObject.SelectToken("$.gameData.teams." & sHomeOrAway & ".record.losses")
            If HomeTeam Then ExportCLS.HomeTeam.Record_Losses = _JToken.ToString Else ExportCLS.GuestTeam.Record_Losses = _JToken.ToString


            _JToken = _JObject.SelectToken("$.gameData.teams." & sHomeOrAway & ".record.winningPercentage")
            If HomeTeam Then ExportCLS.HomeTeam.Record_winningPercentage = _JToken.ToString Else ExportCLS.GuestTeam.Record_winningPercentage = _JToken.ToString


            _JToken = _JObject.SelectToken("$.gameData.teams." & sHomeOrAway & ".record.leagueRecord.wins")
            If HomeTeam Then ExportCLS.HomeTeam.leagueRecord_Wins = _JToken.ToString Else ExportCLS.GuestTeam.leagueRecord_Wins = _JToken.ToString


            _JToken = _JObject.SelectToken("$.gameData.teams." & sHomeOrAway & ".record.leagueRecord.losses")
            If HomeTeam Then ExportCLS.HomeTeam.leagueRecord_Losses = _JToken.ToString Else ExportCLS.GuestTeam.leagueRecord_Losses = _JToken.ToString

            _JToken = _JObject.SelectToken("$.gameData.teams." & sHomeOrAway & ".record.leagueRecord.pct")
            If HomeTeam Then ExportCLS.HomeTeam.leagueRecord_PCT = _JToken.ToString Else ExportCLS.GuestTeam.leagueRecord_PCT = _JToken.ToString


        Catch ex As Exception
            ' The message does not identify which field failed.
            MsgBox("ER")
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the side's BattingOrder with nine fresh clsPlayer objects and fills each from
    ''' liveData.boxscore.teams.&lt;side&gt;.battingOrder[i]. Player details are looked up under the
    ''' key "ID" plus the raw ID, in both gameData.players and the boxscore players map. A missing
    ''' battingOrder entry leaves its slot as an empty clsPlayer rather than Nothing, so all nine
    ''' slots always hold an object.
    ''' </summary>
    Private Sub ExtractBattingOrder(ByRef _JObject As JObject, ByVal bHomeTeam As Boolean)
        AddMessageToLog("Extract BattingOrder : Home:" & bHomeTeam.ToString, False)

        Dim _JToken As JToken = Nothing
        Dim bError As Boolean = False
        Dim iCounter As Integer = 0
        Dim sHomeOrAway As String = ""
        If bHomeTeam Then
            ' New clsPlayer(8) {} has upper bound 8, which gives nine slots for indexes 0 through
            ' 8. Any lineup from an earlier call is discarded.
            ExportCLS.HomeTeam.BattingOrder = New clsPlayer(8) {}
            sHomeOrAway = "home"
        Else
            ExportCLS.GuestTeam.BattingOrder = New clsPlayer(8) {}
            sHomeOrAway = "away"
        End If
        ' Each slot gets its object before any lookup, so the writes below always have a target
        ' even when lookups fail.
        For iCounter = 0 To 8
            If bHomeTeam Then
                ExportCLS.HomeTeam.BattingOrder(iCounter) = New clsPlayer
            Else
                ExportCLS.GuestTeam.BattingOrder(iCounter) = New clsPlayer
            End If

            Try


                _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".battingOrder[" & iCounter.ToString & "]")
            Catch ex As Exception
                bError = True
            End Try
            If bError = False And Not _JToken Is Nothing Then
                Dim sID As String = ""
                sID = _JToken.ToString

                If Not String.IsNullOrEmpty(sID) Then
                    Try

                        If bHomeTeam Then
                            ' Player_ID is stored before the name lookups, so the slot keeps its
                            ' ID even if a later lookup throws.
                            ExportCLS.HomeTeam.BattingOrder(iCounter).Player_ID = sID
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iCounter).Player_ID = sID
                        End If

                        ' With sID "12345" the path is $.gameData.players.ID12345.fullName. A
                        ' missing fullName throws on ToString, and the inner Catch leaves the rest
                        ' of this slot blank.
                        _JToken = _JObject.SelectToken("$.gameData.players.ID" & sID & ".fullName")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iCounter).fullName = _JToken.ToString
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iCounter).fullName = _JToken.ToString
                        End If



                        ' useName and useLastName are checked for Nothing. A missing preferred
                        ' name therefore leaves firstName or lastName unset without ending the
                        ' slot's reads.
                        Try
                            _JToken = _JObject.SelectToken("$.gameData.players.ID" & sID & ".useName")
                        Catch ex As Exception
                            bError = True
                        End Try
                        If bError = False And Not _JToken Is Nothing Then
                            If bHomeTeam Then
                                ExportCLS.HomeTeam.BattingOrder(iCounter).firstName = _JToken.ToString
                            Else
                                ExportCLS.GuestTeam.BattingOrder(iCounter).firstName = _JToken.ToString
                            End If

                        End If

                        Try
                            _JToken = _JObject.SelectToken("$.gameData.players.ID" & sID & ".useLastName")
                        Catch ex As Exception
                            bError = True
                        End Try
                        If bError = False And Not _JToken Is Nothing Then
                            If bHomeTeam Then
                                ExportCLS.HomeTeam.BattingOrder(iCounter).lastName = _JToken.ToString
                            Else
                                ExportCLS.GuestTeam.BattingOrder(iCounter).lastName = _JToken.ToString
                            End If
                        End If


                        ' Jersey, position and season stats come from the boxscore side's players
                        ' map, not from gameData. Each unguarded ToString ends the slot's reads
                        ' when its key is missing, so fields after it, such as the game-status
                        ' flags, stay unset.
                        _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sID & ".jerseyNumber")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iCounter).jerseyNumber = _JToken.ToString
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iCounter).jerseyNumber = _JToken.ToString
                        End If

                        _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sID & ".position.code")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iCounter).position_code = _JToken.ToString
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iCounter).position_code = _JToken.ToString
                        End If

                        _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sID & ".position.abbreviation")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iCounter).position_abbreviation = _JToken.ToString
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iCounter).position_abbreviation = _JToken.ToString
                        End If

                        _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sID & ".seasonStats.batting.avg")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iCounter).seastats_batting_avg = _JToken.ToString
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iCounter).seastats_batting_avg = _JToken.ToString
                        End If
                        _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sID & ".seasonStats.batting.rbi")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iCounter).seastats_batting_rbi = _JToken.ToString
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iCounter).seastats_batting_rbi = _JToken.ToString
                        End If



                        ' The batter and pitcher flags are stored as the text form of the JSON
                        ' values.
                        _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sID & ".gameStatus.isCurrentBatter")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iCounter).isCurrentBatter = _JToken.ToString
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iCounter).isCurrentBatter = _JToken.ToString
                        End If
                        _JToken = _JObject.SelectToken("$.liveData.boxscore.teams." & sHomeOrAway & ".players.ID" & sID & ".gameStatus.isCurrentPitcher")
                        If bHomeTeam Then
                            ExportCLS.HomeTeam.BattingOrder(iCounter).isCurrentPitcher = _JToken.ToString
                        Else
                            ExportCLS.GuestTeam.BattingOrder(iCounter).isCurrentPitcher = _JToken.ToString
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Next

    End Sub

End Class
