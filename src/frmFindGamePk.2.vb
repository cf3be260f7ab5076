' Lets the user pick one game from the MLB Stats API schedule for the sport and team in sSportID
' and sTeamID, and hands back its game id in sSelectedGamePk. Showing the form starts Timer1,
' whose tick calls LoadGames. LoadGames fetches the schedule through GetJSON_GamePk and passes the
' body to ListGames, which fills lstGames. btnSelectGame then cuts the id out of the chosen
' entry's brackets and closes the form. When frmMain's past-game box is checked, the schedule is
' asked for the date in its date picker.
Imports System.Net
Imports System.IO
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class frmFindGamePk
    ''' <summary>
    ''' Keeps its empty starting value unless btnSelectGame closes the form with a selection, so an
    ''' empty value after closing means no game was picked.
    ''' </summary>
    Public sSelectedGamePk As String = ""
    ''' <summary>
    ''' LoadGames reads this and sTeamID when it builds the URL, so both need values before the form
    ''' is shown.
    ''' </summary>
    Public sSportID As String = ""
    Public sTeamID As String = ""
    ''' <summary>
    ''' The list is cleared only when the request returns a non-blank body, so a failed request
    ''' keeps any earlier entries and shows the status in a message box.
    ''' </summary>
    Public Sub LoadGames()
        Dim sRetJSON As String = ""
        Dim sURL As String = ""
        Dim sStatus As String = ""

            If frmMain.chkUsePastGame.Checked = True Then
                Dim dDateTime As DateTime = frmMain.dtpPastGame.Value
                ' The quoted slashes are literals, so the result is always two-digit month,
                ' two-digit day and four-digit year joined by "/", whatever the current culture's
                ' date separator is.
                Dim sDate As String = dDateTime.ToString("MM'/'dd'/'yyyy")
                sURL = "https://statsapi.mlb.com/api/v1/schedule/?sportId=" & sSportID & "&teamId=" & sTeamID & "&date=" & sDate
            Else
                sURL = "https://statsapi.mlb.com/api/v1/schedule/?sportId=" & sSportID & "&teamId=" & sTeamID
            End If

            If GetJSON_GamePk(sURL, sRetJSON, sStatus) Then
                If sRetJSON.Trim <> "" Then
                    lstGames.Items.Clear()
                    ListGames(sRetJSON)
                End If
            Else
                MsgBox("Web Error: " & sStatus)
            End If

    End Sub
    ''' <summary>
    ''' Returns True only when the status is OK and the body is not blank. sStatus takes the
    ''' response's status, or the error's message when the request fails.
    ''' </summary>
    Private Function GetJSON_GamePk(ByVal sURL As String, ByRef sRetJSON As String, ByRef sStatus As String) As Boolean
        If sURL.Trim <> "" Then
            Dim bError As Boolean = False
            Dim sResponse As String = ""
            Try
                ' ServicePointManager settings are process-wide, so this also forces TLS 1.2 for
                ' every later request in the application.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                Dim req As HttpWebRequest = HttpWebRequest.Create(sURL)
                req.Method = "GET"
                'Send Request
                Try
                    Dim json As Stream
                    ' HttpWebRequest throws a WebException for error statuses, so those usually
                    ' reach the inner Catch and put the exception's message into sStatus.
                    Dim response As HttpWebResponse = req.GetResponse()
                    sStatus = response.StatusDescription
                    'Build Response
                    If response.StatusCode = HttpStatusCode.OK Then
                        json = response.GetResponseStream
                        Dim sr As New StreamReader(json)
                        sResponse = sr.ReadToEnd()
                        sRetJSON = sResponse
                        sr.Close()
                        sr.Dispose()
                        json.Close()
                        json = Nothing
                    Else
                        'Error
                        bError = True
                    End If
                    response.Close()
                    response = Nothing
                    req = Nothing
                Catch ex As Exception
                    sStatus = ex.Message
                    bError = True
                Finally
                    GC.Collect()
                End Try
            Catch ex As Exception
                bError = True
            End Try

            If bError = False Then
                'Success
                If sRetJSON.Trim <> "" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds one "date home VS away ID:[gamePk]" line for each game of each entry in $.dates.
    ''' Lines are sorted only within each date and then appended, so dates keep the response's
    ''' order. The select button is enabled whenever the dates array is non-empty, even if no line
    ''' was added.
    ''' </summary>
    Private Sub ListGames(ByVal sJSON As String)
        Dim jObject As JObject = Nothing

        Try
            jObject = JObject.Parse(sJSON)
        Catch ex As Exception
            MsgBox("Web Error: " & ex.Message)
            Return
        End Try

        Dim jGames As JArray
        jGames = DirectCast(jObject.SelectToken("$.dates"), JArray)
        ' A missing dates key makes the method do nothing, while an empty array shows the no-games
        ' message.
        If jGames IsNot Nothing Then
            If jGames.Count > 0 Then
                Dim i As Integer = -1
                For i = 0 To jGames.Count - 1
                    Dim jTeam As JArray
                    jTeam = DirectCast(jObject.SelectToken("$.dates[" & i.ToString & "].games"), JArray)
                    If jTeam IsNot Nothing Then
                        If jTeam.Count > 0 Then
                            ' The sort compares whole strings, so games within one date are
                            ' ordered by the text of the printed date and not by actual time.
                            Dim GameArray As New List(Of String)
                            Dim j As Integer = 0
                            For j = 0 To jTeam.Count - 1
                                Dim jTeamObject As JObject = JObject.Parse(jTeam.Item(j).ToString)
                                Dim sGamePk As String = jTeamObject.SelectToken("gamePk")
                                Dim sGameDate As String = jTeamObject.SelectToken("gameDate")
                                Try
                                    ' On success the date is printed in the current culture's
                                    ' default format; if conversion fails, the empty Catch keeps
                                    ' the string as read.
                                    Dim dDateTimeZ As DateTime = Convert.ToDateTime(sGameDate, Globalization.CultureInfo.InvariantCulture)
                                    dDateTimeZ = dDateTimeZ.ToLocalTime
                                    sGameDate = dDateTimeZ.ToString
                                Catch exz As Exception

                                End Try
                                Dim sTeamAway As String = jTeamObject.SelectToken("teams.away.team.name")
                                Dim sTeamHome As String = jTeamObject.SelectToken("teams.home.team.name")
                                If sGamePk.Trim <> "" And sGameDate.Trim <> "" And sTeamAway.Trim <> "" Then
                                    GameArray.Add(sGameDate & " " & sTeamHome & " VS " & sTeamAway & " ID:[" & sGamePk & "]")
                                End If
                            Next
                            'List Arrylist
                            GameArray.Sort()
                            Dim sGameEntry As String = ""
                            For Each sGameEntry In GameArray
                                lstGames.Items.Add(sGameEntry)
                            Next
                        End If
                    End If
                Next
                btnSelectGame.Enabled = True
            Else
                'No Games
                MsgBox("No games scheduled for this date")
            End If
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        LoadGames()
    End Sub

    Private Sub frmFindGamePk_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Takes the text between the first "[" and the first "]". For "[" at index 40 and "]" at 46,
    ''' it copies 46-40-1 = 5 characters starting at index 41. With no brackets, both indexes are
    ''' -1, the check fails and the form stays open.
    ''' </summary>
    Private Sub btnSelectGame_Click(sender As Object, e As EventArgs) Handles btnSelectGame.Click
        If lstGames.SelectedIndex >= 0 Then
            Dim sSelectedGame As String = ""
            sSelectedGame = lstGames.SelectedItem.ToString
            Dim iStart As Integer = -1
            iStart = sSelectedGame.IndexOf("[")
            Dim iEnd As Integer = -1
            iEnd = sSelectedGame.IndexOf("]")
            If iEnd > iStart Then
                Dim sGamePK As String = sSelectedGame.Substring(iStart + 1, iEnd - iStart - 1)
                sSelectedGamePk = sGamePK
                Me.Close()
            End If
        End If
    End Sub
End Class
