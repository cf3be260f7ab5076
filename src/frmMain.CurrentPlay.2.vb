' Reads the live state of a game from one parsed JSON feed (a Newtonsoft JObject) and turns it
' into the form's export data. Every method queries the same object by fixed JSON paths and works
' on its own, so the methods can run in any order. Shared state is limited to ExportCLS,
' mySettings.ExportFolder and the field sLastDownloadedBatterID. FindTeamAtBat yields "home" or
' "away", which is the value SelectCurrentBatterForBatOrder and LocateCurrentPitcher accept as
' their team argument. Marking the current batter only changes anything once ExportCLS already
' holds the teams' batting orders.
Imports System
Imports System.IO
Imports Newtonsoft
Imports System.Drawing.Imaging

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills a fresh clsGameStatus and publishes it to ExportCLS.GameStatus only at the end, so
    ''' this call never leaves a half-filled status in ExportCLS. A path that is absent makes
    ''' SelectToken return Nothing, and that field then keeps whatever default clsGameStatus gives
    ''' it.
    ''' </summary>
    Private Sub ExtractGameValues(ByRef _JObject As Newtonsoft.Json.Linq.JObject)
        'This Sub is responsible for extracting game values.
        AddMessageToLog("Extract Game Values")
        Dim MyToken As Newtonsoft.Json.Linq.JToken = Nothing
        ' ErrorFlag is never reset once set. After the first SelectToken that throws, no later
        ' field is copied, every base is marked empty, and GameStatus keeps its previous value.
        Dim ErrorFlag As Boolean = False
        Dim LocalGameStatus As New clsGameStatus
        'Extract Game Status
        Try
            MyToken = _JObject.SelectToken("$.gameData.status.abstractGameState")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            ' Every value, numeric or boolean in the feed, is stored as the token's text.
            LocalGameStatus.abstractGameState = MyToken.ToString
        End If
        Try
            MyToken = _JObject.SelectToken("$.gameData.status.detailedState")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.detailedState = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.gameData.teams.home.shortName")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.homeName = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.gameData.teams.away.shortName")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.guestName = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.currentInning")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.currentInning = MyToken.ToString
        End If
        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.inningState")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.inningState = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.currentInningOrdinal")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.currentInningOrdinal = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.isTopInning")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            ' Stored as the token's string form, not as a Boolean, so any reader must compare it
            ' as text.
            LocalGameStatus.isTopInning = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.teams.home.runs")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Home_Runs = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.teams.away.runs")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Guest_Runs = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.teams.home.hits")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Home_Hits = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.teams.away.hits")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Guest_Hits = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.teams.home.errors")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Home_Errors = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.teams.away.errors")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Guest_Errors = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.teams.home.leftOnBase")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Home_LOB = MyToken.ToString
        End If
        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.teams.away.leftOnBase")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Guest_LOB = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.balls")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Balls = MyToken.ToString
        End If
        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.strikes")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Strikes = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.outs")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Outs = MyToken.ToString
        End If

        Try
            MyToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.postOnFirst.fullName")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            ' A base counts as occupied whenever the runner's fullName token exists, even if it is
            ' empty; in that case the last name is left at its default.
            LocalGameStatus.Bases_1st_Occupied = True
            If MyToken.ToString <> "" Then
                Dim sTempName As String = MyToken.ToString
                Dim sTempFirstName As String = ""
                Dim sTempLastName As String = ""
                ' The last-name variable is passed before the first-name variable; only the
                ' last-name result is kept for the display.
                SplitFullNameIntoFirstLast(sTempName, sTempLastName, sTempFirstName)
                LocalGameStatus.Bases_1st_LastName = sTempLastName
            End If
        Else
            ' This branch runs both when no runner is on the base and when any earlier lookup
            ' threw, so the base is cleared in either case.
            LocalGameStatus.Bases_1st_Occupied = False
            LocalGameStatus.Bases_1st_LastName = ""
        End If
        Try
            MyToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.postOnSecond.fullName")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Bases_2nd_Occupied = True
            If MyToken.ToString <> "" Then
                Dim sTempName As String = MyToken.ToString
                Dim sTempFirstName As String = ""
                Dim sTempLastName As String = ""
                SplitFullNameIntoFirstLast(sTempName, sTempLastName, sTempFirstName)
                LocalGameStatus.Bases_2nd_LastName = sTempLastName
            End If
        Else
            LocalGameStatus.Bases_2nd_Occupied = False
            LocalGameStatus.Bases_2nd_LastName = ""
        End If
        Try
            MyToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.postOnThird.fullName")
        Catch ex As Exception
            ErrorFlag = True
        End Try
        If ErrorFlag = False And MyToken IsNot Nothing Then
            LocalGameStatus.Bases_3rd_Occupied = True
            If MyToken.ToString <> "" Then
                Dim sTempName As String = MyToken.ToString
                Dim sTempFirstName As String = ""
                Dim sTempLastName As String = ""
                SplitFullNameIntoFirstLast(sTempName, sTempLastName, sTempFirstName)
                LocalGameStatus.Bases_3rd_LastName = sTempLastName
            End If
        Else
            LocalGameStatus.Bases_3rd_Occupied = False
            LocalGameStatus.Bases_3rd_LastName = ""
        End If
        ' A status gathered after a failure is discarded entirely rather than published partially.
        If ErrorFlag = False Then
            ExportCLS.GameStatus = LocalGameStatus
        End If
    End Sub

    ''' <summary>
    ''' Returns the batter, pitcher, defense team and offense team IDs through ByRef arguments. Each
    ''' lookup is independent. A missing token leaves the caller's value untouched, while a thrown
    ''' exception sets that output to "".
    ''' </summary>
    Private Sub LocateCurrentBatterPitcherTeamIDAtBat(ByRef _JObject As Newtonsoft.Json.Linq.JObject, ByRef sBatterID As String, ByRef sPitcherID As String, ByRef sDefenseTeamID As String, ByRef sOffenseTeamID As String)
        AddMessageToLog("LocateCurerentBatterAndPitcherIDs")
        Dim MyToken As Newtonsoft.Json.Linq.JToken = Nothing
        Try
            MyToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.batter.id")
            If MyToken IsNot Nothing Then
                sBatterID = MyToken.ToString
            End If
        Catch ex As Exception
            sBatterID = ""
        End Try

        Try
            MyToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.pitcher.id")
            If MyToken IsNot Nothing Then
                sPitcherID = MyToken.ToString
            End If
        Catch ex As Exception
            sPitcherID = ""
        End Try

        Try
            ' The team IDs come from the linescore's defense and offense entries, not from the
            ' play's matchup, unlike the two player IDs above.
            MyToken = _JObject.SelectToken("$.liveData.linescore.defense.team.id")
            If MyToken IsNot Nothing Then
                sDefenseTeamID = MyToken.ToString
            End If
        Catch ex As Exception
            sDefenseTeamID = ""
        End Try
        Try
            MyToken = _JObject.SelectToken("$.liveData.linescore.offense.team.id")
            If MyToken IsNot Nothing Then
                sOffenseTeamID = MyToken.ToString
            End If
        Catch ex As Exception
            sOffenseTeamID = ""
        End Try
    End Sub

    ''' <summary>
    ''' Sets sTeamAtBat to "away" or "home" by matching the linescore's offense team ID against the
    ''' two team IDs in gameData. The output is left unchanged when the offense ID or either team ID
    ''' is blank.
    ''' </summary>
    Private Sub FindTeamAtBat(ByRef _JObject As Newtonsoft.Json.Linq.JObject, ByRef sTeamAtBat As String)
        Dim myToken As Newtonsoft.Json.Linq.JToken = Nothing
        Dim sHomeTeamID As String = ""
        Dim sAwayTeamID As String = ""
        Dim sOffenseTeamID As String = ""
        Try
            myToken = _JObject.SelectToken("$.liveData.linescore.offense.team.id")
            If myToken IsNot Nothing Then
                sOffenseTeamID = myToken.ToString
            End If
        Catch ex As Exception
            sOffenseTeamID = ""
        End Try
        If sOffenseTeamID.Trim <> "" Then
            Try
                myToken = _JObject.SelectToken("$.gameData.teams.away.id")
                If myToken IsNot Nothing Then
                    sAwayTeamID = myToken.ToString
                End If
            Catch ex As Exception
                sAwayTeamID = ""
            End Try
            Try
                myToken = _JObject.SelectToken("$.gameData.teams.home.id")
                If myToken IsNot Nothing Then
                    sHomeTeamID = myToken.ToString
                End If
            Catch ex As Exception
                sHomeTeamID = ""
            End Try
            If sAwayTeamID.Trim <> "" And sHomeTeamID.Trim <> "" Then
                ' IDs are trimmed and compared case-insensitively. For example, an offense ID of
                ' "147" with away ID "147" gives "away", and if it matches neither team the result
                ' is "".
                If sOffenseTeamID.Trim.ToLower = sAwayTeamID.Trim.ToLower Then
                    sTeamAtBat = "away"
                    Exit Sub
                ElseIf sOffenseTeamID.Trim.ToLower = sHomeTeamID.Trim.ToLower Then
                    sTeamAtBat = "home"
                    Exit Sub
                Else
                    sTeamAtBat = ""
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Marks one entry of the batting team's lineup as the current batter by setting
    ''' isCurrentBatter to the strings "true" or "false". The JObject is only checked for Nothing
    ''' and is never read.
    ''' </summary>
    Private Sub SelectCurrentBatterForBatOrder(ByRef _JObject As Newtonsoft.Json.Linq.JObject, ByVal TeamAtBat As String, ByVal sPlayerIDAtBat As String)
        AddMessageToLog("SelectCurrentBatter TeamAtBat: " & TeamAtBat & " PlayerID: " & sPlayerIDAtBat)
        ' Nothing happens unless both the team and the player ID are non-blank. Any team value
        ' other than "home" or "away", in any case or spacing, is ignored.
        If _JObject IsNot Nothing And TeamAtBat.Trim <> "" And sPlayerIDAtBat.Trim <> "" Then
            If TeamAtBat.ToLower.Trim = "home" Then
                'Update the HomeTeam
                If ExportCLS IsNot Nothing Then
                    If ExportCLS.HomeTeam IsNot Nothing Then
                        If ExportCLS.HomeTeam.BattingOrder IsNot Nothing Then
                            Dim t As Integer = 0
                            If ExportCLS.HomeTeam.BattingOrder.Length > 0 Then
                                ' The matching player is set to "true" and every other entry to
                                ' "false". When no player matches, every entry of this team becomes
                                ' "false". The other team's lineup is not touched.
                                For t = 0 To ExportCLS.HomeTeam.BattingOrder.Length - 1
                                    ' The player ID is compared exactly as given, so it is not
                                    ' trimmed and the comparison is case-sensitive against
                                    ' Player_ID.
                                    If sPlayerIDAtBat = ExportCLS.HomeTeam.BattingOrder(t).Player_ID Then
                                        ExportCLS.HomeTeam.BattingOrder(t).isCurrentBatter = "true"
                                    Else
                                        ExportCLS.HomeTeam.BattingOrder(t).isCurrentBatter = "false"
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            ElseIf TeamAtBat.ToLower.Trim = "away" Then
                'Update the GuestTeam
                If ExportCLS IsNot Nothing Then
                    If ExportCLS.GuestTeam IsNot Nothing Then
                        If ExportCLS.GuestTeam.BattingOrder IsNot Nothing Then
                            Dim t As Integer = 0
                            If ExportCLS.GuestTeam.BattingOrder.Length > 0 Then
                                ' Same marking rule as the home lineup: one match becomes "true"
                                ' and every other guest entry becomes "false".
                                For t = 0 To ExportCLS.GuestTeam.BattingOrder.Length - 1
                                    If sPlayerIDAtBat = ExportCLS.GuestTeam.BattingOrder(t).Player_ID Then
                                        ExportCLS.GuestTeam.BattingOrder(t).isCurrentBatter = "true"
                                    Else
                                        ExportCLS.GuestTeam.BattingOrder(t).isCurrentBatter = "false"
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Downloads the batter's headshot, trying the first source and then the fallback. The result
    ''' is saved as &lt;ID&gt;.jpg and copied over batter.jpg in the export folder. A call with the
    ''' same ID as the last successful one does nothing and leaves sRetImgURL as the caller passed
    ''' it.
    ''' </summary>
    Private Sub DownloadCurrentBatterImage(ByVal sPlayerIDAtBat As String, Optional ByRef sRetImgURL As String = "")
        'We only need to download the new image once.
        If sPlayerIDAtBat.Trim <> "" And sPlayerIDAtBat.Trim <> sLastDownloadedBatterID.Trim Then
            AddMessageToLog("Download Headshot for playerID " & sPlayerIDAtBat.ToString)
            ' Each player keeps their own file, while batter.jpg is the single fixed name that is
            ' overwritten for whoever is batting.
            Dim sLocalFilename As String = sPlayerIDAtBat.Trim & ".jpg"
            ' The folder and the file name are joined by plain concatenation, so ExportFolder must
            ' already end with a path separator. For example, ID 123 gives the folder path plus
            ' "123.jpg", copied to the folder path plus "batter.jpg".
            Dim sExportToFile As String = mySettings.ExportFolder & "batter.jpg"
            Dim sDownloadFromURL As String = "https://securea.mlb.com/mlb/images/players/head_shot/" & sPlayerIDAtBat.Trim & ".jpg"
            Dim sDownloadFromURL2 As String = "http://www.milb.com/images/" & sPlayerIDAtBat.Trim & "/generic/180x270/" & sPlayerIDAtBat.Trim & ".jpg"
            If DownloadImageFromURL(sDownloadFromURL, mySettings.ExportFolder, sLocalFilename) = True Then
                AddMessageToLog("Download Complete")
                sRetImgURL = sDownloadFromURL
                Try
                    System.IO.File.Copy(mySettings.ExportFolder & sLocalFilename, sExportToFile, True)
                Catch ex As Exception
                    ' sRetImgURL has already been set at this point, but leaving before
                    ' sLastDownloadedBatterID is updated makes the next call download again.
                    Exit Sub
                End Try
                ' The ID is recorded only after the download and the copy to batter.jpg succeed,
                ' so a failed one is retried on the next call.
                sLastDownloadedBatterID = sPlayerIDAtBat
            ElseIf DownloadImageFromURL(sDownloadFromURL2, mySettings.ExportFolder, sLocalFilename) = True Then
                AddMessageToLog("Download Complete")
                sRetImgURL = sDownloadFromURL2
                Try
                    System.IO.File.Copy(mySettings.ExportFolder & sLocalFilename, sExportToFile, True)
                Catch ex As Exception
                    Exit Sub
                End Try
                sLastDownloadedBatterID = sPlayerIDAtBat
            Else
                ' Both sources failed, so the returned URL is cleared and the last-downloaded ID
                ' stays as before, which makes the next call retry.
                AddMessageToLog("Download Failed", True)
                sRetImgURL = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Finds the player whose boxscore gameStatus.isCurrentPitcher is "true", searching the team's
    ''' pitchers list first and then its bullpen. The ID is returned through sPlayerIDPitching,
    ''' which stays unchanged when nobody is found.
    ''' </summary>
    Private Sub LocateCurrentPitcher(ByRef _JObject As Newtonsoft.Json.Linq.JObject, ByVal sTeamPitching As String, ByRef sPlayerIDPitching As String)
        AddMessageToLog("LocateCurrentPitcher")
        If _JObject IsNot Nothing And sTeamPitching.Trim <> "" Then
            Dim bFoundPitcher As Boolean = False
            Dim sTempCheckPlayerID As String = ""
            ' The team name becomes part of the JSON path, so it must lowercase to a key the feed
            ' uses, such as "home" or "away". Because it is passed ByVal, this change is not seen
            ' by the caller.
            sTeamPitching = sTeamPitching.ToLower
            If sTeamPitching <> "" Then
                'Check the pitchers first, then the bullpen.
                Try
                    ' Each array element is converted to a string ID. Any exception, including
                    ' from a missing list or a player without that flag, ends the scan of this
                    ' list without a result.
                    Dim PitcherList = Json.Linq.JArray.Parse(_JObject.SelectToken("$.liveData.boxscore.teams." & sTeamPitching & ".pitchers").ToString)
                    For Each sTempCheckPlayerID In PitcherList
                        ' Players are keyed as "ID" followed by the ID, so ID 456 is looked up
                        ' under "ID456". The flag's text is compared case-insensitively with
                        ' "TRUE".
                        If _JObject.SelectToken("$.liveData.boxscore.teams." & sTeamPitching & ".players.ID" & sTempCheckPlayerID & ".gameStatus.isCurrentPitcher").ToString.ToUpper = "TRUE" Then
                            bFoundPitcher = True
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    'do nothing
                End Try
                ' The bullpen is searched only when the pitchers list gave no match, so a flagged
                ' pitcher in the pitchers list always takes precedence.
                If bFoundPitcher = False Then
                    Try
                        Dim BullpenList = Json.Linq.JArray.Parse(_JObject.SelectToken("$.liveData.boxscore.teams." & sTeamPitching & ".bullpen").ToString)
                        For Each sTempCheckPlayerID In BullpenList
                            If _JObject.SelectToken("$.liveData.boxscore.teams." & sTeamPitching & ".players.ID" & sTempCheckPlayerID & ".gameStatus.isCurrentPitcher").ToString.ToUpper = "TRUE" Then
                                bFoundPitcher = True
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                End If
                ' sTempCheckPlayerID still holds the last ID examined even without a match, so it
                ' is copied only when the flag was actually found.
                If bFoundPitcher = True Then
                    sPlayerIDPitching = sTempCheckPlayerID
                End If
            End If
        End If

    End Sub

End Class
