' Reads one live game feed, already parsed into a JObject, and pushes the current play into the
' shared ExportCLS object and the export folder. ExtractGameValues copies status, line score,
' count and base runners into a new clsGameStatus and then swaps it in whole. The ID and team
' lookups return their results through ByRef arguments and leave an argument unchanged when its
' token is missing. FindTeamAtBat yields "home" or "away", which is the key
' SelectCurrentBatterForBatOrder and LocateCurrentPitcher expect, and the batting orders must
' already sit in ExportCLS for a batter to be marked. Headshots are cached per batter ID through
' the form-level sLastDownloadedBatterID.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each field is copied as the token's text, so numbers and booleans become strings. A path
    ''' that does not exist gives Nothing from SelectToken, and that field keeps its default in the
    ''' new clsGameStatus.
    ''' </summary>
    Private Sub ExtractGameValues(ByRef _JObject As JObject)

        AddMessageToLog("Extract Game Values", False)

        Dim _JToken As JToken = Nothing
        ' Once any SelectToken throws, this stays True for the rest of the method. Every later
        ' field is then skipped, all three bases read as empty, and ExportCLS.GameStatus keeps its
        ' previous object.
        Dim bFailed As Boolean = False
        Dim GameStatus As New clsGameStatus

        Try
            ' _JToken is never reset between lookups. It only matters when a lookup throws, and in
            ' that case bFailed already blocks its use.
            _JToken = _JObject.SelectToken("$.gameData.status.abstractGameState")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.abstractGameState = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.gameData.status.detailedState")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.detailedState = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.gameData.teams.home.shortName")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.homeName = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.gameData.teams.away.shortName")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.guestName = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.currentInning")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.currentInning = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.inningState")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.inningState = _JToken.ToString
        End If


        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.currentInningOrdinal")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.currentInningOrdinal = _JToken.ToString
        End If


        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.isTopInning")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            ' This stores the token's text, not a Boolean, so a consumer must compare strings.
            GameStatus.isTopInning = _JToken.ToString
        End If


        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.home.runs")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Home_Runs = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.away.runs")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Guest_Runs = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.home.hits")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Home_Hits = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.away.hits")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Guest_Hits = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.home.errors")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Home_Errors = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.away.errors")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Guest_Errors = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.home.leftOnBase")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Home_LOB = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.teams.away.leftOnBase")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Guest_LOB = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.balls")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Balls = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.strikes")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Strikes = _JToken.ToString
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.outs")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Outs = _JToken.ToString
        End If

        ' The base runners come from currentPlay.matchup rather than the line score. A base counts
        ' as occupied exactly when its postOnFirst/Second/Third.fullName token exists.
        Try
            _JToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.postOnFirst.fullName")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Bases_1st_Occupied = True
            ' An empty name still marks the base as occupied but leaves the LastName field at its
            ' default.
            If _JToken.ToString <> "" Then

                Dim _FullName As String = _JToken.ToString
                Dim First As String = ""
                Dim Last As String = ""
                ' The name is split into two outputs, and only the surname is kept for display on
                ' the base.
                SplitFullNameIntoFirstLast(_FullName, Last, First)
                GameStatus.Bases_1st_LastName = Last
            End If

        Else
            ' This branch also runs when bFailed is set, so a failed earlier lookup clears the
            ' base even if a runner is there.
            GameStatus.Bases_1st_Occupied = False
            GameStatus.Bases_1st_LastName = ""
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.postOnSecond.fullName")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Bases_2nd_Occupied = True
            If _JToken.ToString <> "" Then

                Dim _FullName As String = _JToken.ToString
                Dim First As String = ""
                Dim Last As String = ""
                SplitFullNameIntoFirstLast(_FullName, Last, First)
                GameStatus.Bases_2nd_LastName = Last
            End If
        Else
            GameStatus.Bases_2nd_Occupied = False
            GameStatus.Bases_2nd_LastName = ""
        End If

        Try
            _JToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.postOnThird.fullName")
        Catch ex As Exception
            bFailed = True
        End Try

        If bFailed = False And _JToken IsNot Nothing Then
            GameStatus.Bases_3rd_Occupied = True
            If _JToken.ToString <> "" Then
                Dim _FullName As String = _JToken.ToString
                Dim First As String = ""
                Dim Last As String = ""
                SplitFullNameIntoFirstLast(_FullName, Last, First)
                GameStatus.Bases_3rd_LastName = Last
            End If
        Else
            GameStatus.Bases_3rd_Occupied = False
            GameStatus.Bases_3rd_LastName = ""
        End If

        ' GameStatus is replaced as a whole object, never merged. A failed pass leaves the last
        ' good snapshot in place instead of a half-filled one.
        If bFailed = False Then
            ExportCLS.GameStatus = GameStatus
        End If

    End Sub

    ''' <summary>
    ''' It fills four independent ByRef outputs from the current matchup and the line score. A
    ''' missing token leaves the caller's value untouched, while an exception blanks only that one
    ''' output.
    ''' </summary>
    Private Sub LocateCurrentBatterPitcherTeamIDAtBat(ByRef _JObject As JObject, ByRef sBatterID As String, ByRef sPitcherID As String, ByRef sDefenseTeamID As String, ByRef sOffenseTeamID As String)

        AddMessageToLog("LocateCurerentBatterAndPitcherIDs", False)
        Dim _JToken As JToken = Nothing

        Try
            _JToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.batter.id")
            If _JToken IsNot Nothing Then
                sBatterID = _JToken.ToString
            End If
        Catch ex As Exception
            sBatterID = ""
        End Try

        Try
            _JToken = _JObject.SelectToken("$.liveData.plays.currentPlay.matchup.pitcher.id")
            If _JToken IsNot Nothing Then
                sPitcherID = _JToken.ToString
            End If
        Catch ex As Exception
            sPitcherID = ""
        End Try

        Try
            ' The defense and offense IDs are team IDs from the line score. They are not
            ' "home"/"away" keys; FindTeamAtBat does that conversion.
            _JToken = _JObject.SelectToken("$.liveData.linescore.defense.team.id")
            If _JToken IsNot Nothing Then
                sDefenseTeamID = _JToken.ToString
            End If
        Catch ex As Exception
            sDefenseTeamID = ""
        End Try

        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.offense.team.id")
            If _JToken IsNot Nothing Then
                sOffenseTeamID = _JToken.ToString
            End If
        Catch ex As Exception
            sOffenseTeamID = ""
        End Try
    End Sub

    ''' <summary>
    ''' It maps the offense team ID to "away" or "home" by comparing it with the two game team IDs
    ''' after trimming and ignoring case. For example, offense "147" with away "147" and home "111"
    ''' gives "away".
    ''' </summary>
    Private Sub FindTeamAtBat(ByRef _JObject As JObject, ByRef sTeamAtBat As String)

        Dim _JToken As JToken = Nothing
        Dim sHomeTeamID As String = ""
        Dim sAwayTeamID As String = ""

        Dim sOffenseTeamID As String = ""
        Try
            _JToken = _JObject.SelectToken("$.liveData.linescore.offense.team.id")
            If _JToken IsNot Nothing Then
                sOffenseTeamID = _JToken.ToString
            End If
        Catch ex As Exception
            sOffenseTeamID = ""
        End Try

        ' With no offense ID (between innings or before the game), sTeamAtBat is not touched and
        ' keeps whatever the caller passed in.
        If sOffenseTeamID.Trim <> "" Then

            Try
                _JToken = _JObject.SelectToken("$.gameData.teams.away.id")
                If _JToken IsNot Nothing Then
                    sAwayTeamID = _JToken.ToString
                End If
            Catch ex As Exception
                sAwayTeamID = ""
            End Try

            Try
                _JToken = _JObject.SelectToken("$.gameData.teams.home.id")
                If _JToken IsNot Nothing Then
                    sHomeTeamID = _JToken.ToString
                End If
            Catch ex As Exception
                sHomeTeamID = ""
            End Try

            ' If either team ID is missing, sTeamAtBat is left unchanged. It is set to "" only
            ' when both IDs are known and neither matches.
            If sAwayTeamID.Trim <> "" And sHomeTeamID.Trim <> "" Then
                If sOffenseTeamID.Trim.ToLower = sAwayTeamID.Trim.ToLower Then
                    sTeamAtBat = "away"
                ElseIf sOffenseTeamID.Trim.ToLower = sHomeTeamID.Trim.ToLower Then
                    sTeamAtBat = "home"
                Else
                    sTeamAtBat = ""
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' It marks the current batter in the batting order already stored in ExportCLS for the side
    ''' named by TeamAtBat. Any value other than "home" or "away" changes nothing.
    ''' </summary>
    Private Sub SelectCurrentBatterForBatOrder(ByRef _JObject As JObject, ByVal TeamAtBat As String, ByVal sPlayerIDAtBat As String)

        AddMessageToLog("SelectCurrentBatter TeamAtBat: " & TeamAtBat & " PlayerID: " & sPlayerIDAtBat, False)

        ' An empty team or player ID skips all marking, so the flags from the previous call stay
        ' as they were.
        If _JObject IsNot Nothing And TeamAtBat.Trim <> "" And sPlayerIDAtBat.Trim <> "" Then
            If TeamAtBat.ToLower.Trim = "home" Then
                If ExportCLS IsNot Nothing AndAlso ExportCLS.HomeTeam IsNot Nothing AndAlso ExportCLS.HomeTeam.BattingOrder IsNot Nothing Then
                    Dim i As Integer = 0
                    If ExportCLS.HomeTeam.BattingOrder.Length > 0 Then
                        ' The match is set to "true" and every other entry to "false", so only
                        ' one batter is marked. If there is no match, every entry is "false".
                        For i = 0 To ExportCLS.HomeTeam.BattingOrder.Length - 1
                            If sPlayerIDAtBat = ExportCLS.HomeTeam.BattingOrder(i).Player_ID Then
                                ExportCLS.HomeTeam.BattingOrder(i).isCurrentBatter = "true"
                            Else
                                ExportCLS.HomeTeam.BattingOrder(i).isCurrentBatter = "false"
                            End If
                        Next
                    End If
                End If
            ElseIf TeamAtBat.ToLower.Trim = "away" Then
                If ExportCLS IsNot Nothing AndAlso ExportCLS.GuestTeam IsNot Nothing AndAlso ExportCLS.GuestTeam.BattingOrder IsNot Nothing Then
                    Dim i As Integer = 0
                    If ExportCLS.GuestTeam.BattingOrder.Length > 0 Then
                        For i = 0 To ExportCLS.GuestTeam.BattingOrder.Length - 1
                            ' The player ID is compared as given, without trimming or case
                            ' folding, so it must match Player_ID exactly.
                            If sPlayerIDAtBat = ExportCLS.GuestTeam.BattingOrder(i).Player_ID Then
                                ExportCLS.GuestTeam.BattingOrder(i).isCurrentBatter = "true"
                            Else
                                ExportCLS.GuestTeam.BattingOrder(i).isCurrentBatter = "false"
                            End If
                        Next
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The headshot is saved in the export folder as "&lt;id&gt;.jpg" and also copied over
    ''' batter.jpg. When the ID is blank or equals the last stored one, nothing is downloaded and
    ''' sRetImgURL keeps the caller's value.
    ''' </summary>
    Private Sub DownloadCurrentBatterImage(ByVal sPlayerIDAtBat As String, Optional ByRef sRetImgURL As String = "")
        ' The stored id changes only after a successful download and copy, so a failed id is retried
        ' on the next call.
        If sPlayerIDAtBat.Trim <> "" And sPlayerIDAtBat.Trim <> sLastDownloadedBatterID.Trim Then
            AddMessageToLog("Download Headshot for playerID " & sPlayerIDAtBat, False)

            Dim sImgFileName As String = sPlayerIDAtBat.Trim & ".jpg"
            ' ExportFolder is joined by plain concatenation, so it must end with a path separator
            ' or the files land beside the folder.
            Dim sImgFileNameOutput As String = mySettings.ExportFolder & "batter.jpg"

            Dim sHeadshotURL As String = "https://securea.mlb.com/mlb/images/players/head_shot/" & sPlayerIDAtBat.Trim & ".jpg"
            Dim sHeadshotURL_milb As String = "http://www.milb.com/images/" & sPlayerIDAtBat.Trim & "/generic/180x270/" & sPlayerIDAtBat.Trim & ".jpg"

            ' The first URL is tried, and the second URL is requested only if that download
            ' returns False. Both are built from the same trimmed ID and saved under the same
            ' local file name.
            If DownloadImageFromURL(sHeadshotURL, mySettings.ExportFolder, sImgFileName) = True Then
                AddMessageToLog("Download Complete", False)
                ' sRetImgURL is set before the copy. If the copy then fails, the caller still gets
                ' the URL even though batter.jpg was not updated.
                sRetImgURL = sHeadshotURL

                ' On a copy failure the id below is not stored, so the next call tries again.
                Try
                    File.Copy(mySettings.ExportFolder & sImgFileName, sImgFileNameOutput, True)
                Catch ex As Exception
                    Exit Sub
                End Try

                sLastDownloadedBatterID = sPlayerIDAtBat
            ElseIf DownloadImageFromURL(sHeadshotURL_milb, mySettings.ExportFolder, sImgFileName) = True Then
                AddMessageToLog("Download Complete", False)
                sRetImgURL = sHeadshotURL_milb

                Try
                    File.Copy(mySettings.ExportFolder & sImgFileName, sImgFileNameOutput, True)
                Catch ex As Exception
                    Exit Sub
                End Try

                sLastDownloadedBatterID = sPlayerIDAtBat
            Else
                ' When both sources fail, sRetImgURL is cleared and batter.jpg keeps the previous
                ' batter's image.
                AddMessageToLog("Download Failed", True)
                sRetImgURL = ""
            End If
        End If

    End Sub


    ''' <summary>
    ''' It finds the pitcher flagged isCurrentPitcher under the boxscore team named by
    ''' sTeamPitching, which must be the boxscore key "home" or "away". The active pitchers list is
    ''' searched first and the bullpen second. If neither search finds a match, sPlayerIDPitching
    ''' keeps the caller's value.
    ''' </summary>
    Private Sub LocateCurrentPitcher(ByRef _JObject As JObject, ByVal sTeamPitching As String, ByRef sPlayerIDPitching As String)

        AddMessageToLog("LocateCurrentPitcher", False)

        If _JObject IsNot Nothing And sTeamPitching.Trim <> "" Then

            Dim bFoundPitcher As Boolean = False
            Dim sLoopPitcherID As String = ""

            ' The team name is lowercased because it is spliced straight into the JSON path, and
            ' the boxscore keys are lowercase.
            sTeamPitching = sTeamPitching.ToLower

            If sTeamPitching <> "" Then

                'parse pitchers array first
                Try
                    ' The pitchers token is turned back into text and parsed again as a new
                    ' JArray. If the token is missing, the ToString call throws and this whole
                    ' list is skipped.
                    Dim _JArray As JArray = JArray.Parse(_JObject.SelectToken("$.liveData.boxscore.teams." & sTeamPitching & ".pitchers").ToString)

                    For Each sLoopPitcherID In _JArray
                        ' Each array entry is converted to a String, and the player key is built
                        ' as "ID" plus that value; for example, 123456 becomes "ID123456". A
                        ' missing player entry throws inside the Try and ends the scan of this
                        ' list, so the bullpen is tried next.
                        If _JObject.SelectToken("$.liveData.boxscore.teams." & sTeamPitching & ".players.ID" & sLoopPitcherID & ".gameStatus.isCurrentPitcher").ToString.ToUpper = "TRUE" Then
                            bFoundPitcher = True
                            Exit For
                        End If
                    Next

                Catch ex As Exception
                End Try

                'if not found then parse bullpen
                If bFoundPitcher = False Then
                    Try
                        ' The bullpen is read the same way and is only reached when no flagged
                        ' pitcher turned up in the pitchers list.
                        Dim _JArray As JArray = JArray.Parse(_JObject.SelectToken("$.liveData.boxscore.teams." & sTeamPitching & ".bullpen").ToString)

                        For Each sLoopPitcherID In _JArray
                            If _JObject.SelectToken("$.liveData.boxscore.teams." & sTeamPitching & ".players.ID" & sLoopPitcherID & ".gameStatus.isCurrentPitcher").ToString.ToUpper = "TRUE" Then
                                bFoundPitcher = True
                                Exit For
                            End If
                        Next

                    Catch ex As Exception
                    End Try
                End If

                ' sLoopPitcherID still holds the last ID visited even when nothing matched, so the
                ' flag decides whether it is returned.
                If bFoundPitcher Then
                    sPlayerIDPitching = sLoopPitcherID
                End If

            End If
        End If

    End Sub


End Class
