' Fetches a team's schedule for a sport from the stats API, lists one line per game, and hands the
' chosen game's ID back to the caller. The form's Shown event starts Timer1, whose Tick calls
' LoadGames. LoadGames builds the URL and starts the background worker, which runs GetJSON_GamePk
' off the UI thread. RunWorkerCompleted then runs on the UI thread and passes the JSON to
' ListGames. sSportID and sTeamID must be set before the form is shown, because they are read into
' the URL.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net
Imports System.IO

Public Class frmFindGamePk
    ''' <summary>
    ''' Stays empty unless the user confirms a selection, so the caller can test it after the form
    ''' closes.
    ''' </summary>
    Public sSelectedGamePk As String = ""
    Public sSportID As String = ""
    Public sTeamID As String = ""

    Private WithEvents bgwLoadGames As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Carries the worker's outcome to RunWorkerCompleted through e.Result, since the ByRef outputs
    ''' of GetJSON_GamePk cannot leave DoWork any other way.
    ''' </summary>
    Private Class GamePkLoadResult
        Public Success As Boolean = False
        Public JSON As String = ""
        Public Status As String = ""
    End Class
    Public Sub LoadGames()

        ' RunWorkerAsync throws if the worker is busy, so a second call during a load is ignored.
        If bgwLoadGames.IsBusy <> True Then
            ' Call the background worker asynchronous operation.
            Dim sReq As String = ""
            If frmMain.chkUsePastGame.Checked = True Then
                ' The quoted slashes are literal, so the culture's date separator is never used;
                ' the result is always two-digit month/two-digit day/four-digit year.
                Dim sDate As String = frmMain.dtpPastGame.Value.ToString("MM'/'dd'/'yyyy")
                sReq = frmMain.mySettings.StatsAPI_URL + "/api/v1/schedule/?sportId=" + sSportID + "&teamId=" + sTeamID + "&date=" + sDate

            Else
                sReq = frmMain.mySettings.StatsAPI_URL + "/api/v1/schedule/?sportId=" + sSportID + "&teamId=" + sTeamID
            End If
            ' Disabled so the user cannot pick from a stale list while a reload runs; ListGames
            ' re-enables it.
            btnSelectGame.Enabled = False
            bgwLoadGames.RunWorkerAsync(sReq)
        End If
    End Sub
    Private Sub bgwLoadGames_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgwLoadGames.DoWork

        Dim result As New GamePkLoadResult()

        Dim sJSON As String = ""
        Dim sStatus As String = ""
        ' e.Argument is the URL string that LoadGames passed to RunWorkerAsync.
        result.Success = GetJSON_GamePk(CType(e.Argument, String), sJSON, sStatus)
        result.JSON = sJSON
        result.Status = sStatus

        e.Result = result

    End Sub
    Private Sub bgwLoadGames_RunWorkerCompleted(sender As Object, _
                                    e As System.ComponentModel.RunWorkerCompletedEventArgs) _
                                Handles bgwLoadGames.RunWorkerCompleted

        ' Set only if DoWork itself throws; network failures are normally caught inside
        ' GetJSON_GamePk and arrive as Success = False.
        If e.Error IsNot Nothing Then
            MsgBox("Web Error: " + e.Error.Message)
            Return
        End If

        Dim result As GamePkLoadResult = TryCast(e.Result, GamePkLoadResult)

        If result IsNot Nothing Then
            If result.Success = True Then
                If result.JSON.Trim <> "" Then
                    ' Cleared before refilling so repeated loads do not duplicate entries.
                    lstGames.Items.Clear()
                    ListGames(result.JSON)
                End If
            Else
                MsgBox("Web Error: " + result.Status)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True only for a non-blank URL with no exception, status 200 and a non-blank body.
    ''' sStatus receives the status description or the inner exception's message.
    ''' </summary>
    Private Function GetJSON_GamePk(ByVal sURL As String, ByRef sRetJSON As String, ByRef sStatus As String) As Boolean
        If sURL.Trim <> "" Then
            Dim bError As Boolean = False
            Try

                ' ServicePointManager is process-wide, so this sets TLS 1.2 for every later
                ' request in the application.
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
                Dim oWebReq As HttpWebRequest = WebRequest.Create(sURL)
                oWebReq.Method = "GET"
                ' Both connecting and reading are limited to 5000 ms.
                oWebReq.Timeout = 5000
                oWebReq.ReadWriteTimeout = 5000
                Try
                    ' HttpWebRequest throws a WebException for error status codes, so those
                    ' failures usually reach the catch below and report the exception message.
                    Dim oHTTPResponse As HttpWebResponse = oWebReq.GetResponse
                    sStatus = oHTTPResponse.StatusDescription
                    If oHTTPResponse.StatusCode = HttpStatusCode.OK Then
                        Dim dataStream As IO.Stream = oHTTPResponse.GetResponseStream
                        Dim reader As New System.IO.StreamReader(dataStream)
                        Dim responseFromServer As String = reader.ReadToEnd
                        sRetJSON = responseFromServer
                        reader.Close()
                        reader.Dispose()
                        dataStream.Close()
                        dataStream = Nothing

                    Else
                        bError = True
                    End If
                    oHTTPResponse.Close()
                    oHTTPResponse = Nothing
                    oWebReq = Nothing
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
    Private Sub ListGames(ByVal sJSON As String)
        Dim oRootJO As JObject = Nothing
        Try
            oRootJO = JObject.Parse(sJSON)
        Catch ex As Exception
            MsgBox("Web Error: " + ex.Message)
            Return
        End Try
        Dim oJApathDAYS As Newtonsoft.Json.Linq.JArray = CType(oRootJO.SelectToken("$.dates"), Newtonsoft.Json.Linq.JArray)
        ' A reply with no dates key adds nothing and shows no message; an empty dates array shows
        ' the message instead.
        If Not oJApathDAYS Is Nothing Then
            If oJApathDAYS.Count > 0 Then
                Dim iTotDaysCounter As Integer = -1
                Dim Last As Integer = oJApathDAYS.Count - 1
                For iTotDaysCounter = 0 To Last
                    ' Looks up each day's games by index from the root, for example
                    ' $.dates[0].games, and then $.dates[1].games.
                    Dim oJApathGAMES As Newtonsoft.Json.Linq.JArray = CType(oRootJO.SelectToken("$.dates[" + iTotDaysCounter.ToString + "].games"), Newtonsoft.Json.Linq.JArray)
                    If Not oJApathGAMES Is Nothing Then
                        If oJApathGAMES.Count > 0 Then
                            Dim lGameEntries As New List(Of String)
                            Dim iCounter As Integer = 0
                            For iCounter = 0 To oJApathGAMES.Count - 1
                                Dim oInnerJO As JObject = JObject.Parse(oJApathGAMES(iCounter).ToString)

                                Dim sGamePk As String = CStr(oInnerJO.SelectToken("gamePk"))
                                Dim sGameTime As String = CStr(oInnerJO.SelectToken("gameDate"))
                                Try
                                    ' If gameDate cannot be parsed, the raw API text is kept as
                                    ' the displayed time.
                                    Dim dtGameTime As Date = Convert.ToDateTime(sGameTime, Globalization.CultureInfo.InvariantCulture)
                                    dtGameTime = dtGameTime.ToLocalTime
                                    sGameTime = dtGameTime.ToString
                                Catch ex As Exception

                                End Try
                                Dim sVisTeam As String = CStr(oInnerJO.SelectToken("teams.away.team.name"))
                                Dim sHomeTeam As String = CStr(oInnerJO.SelectToken("teams.home.team.name"))
                                ' Skips games with no ID, time or visitor name; the home team name
                                ' is not checked.
                                If sGamePk.Trim <> "" And sGameTime.Trim <> "" And sVisTeam.Trim <> "" Then
                                    ' Gives entries like "<time> Home VS Away ID:[12345]". The
                                    ' bracketed ID is what btnSelectGame_Click extracts.
                                    lGameEntries.Add(sGameTime & " " & sHomeTeam & " VS " & sVisTeam & " ID:[" & sGamePk & "]")
                                End If


                            Next iCounter
                            ' Sorts as text within each day, so the order follows the formatted
                            ' time string rather than true chronology.
                            lGameEntries.Sort()
                            Dim sGame As String = ""
                            For Each sGame In lGameEntries
                                lstGames.Items.Add(sGame)
                            Next

                        End If

                    End If
                Next iTotDaysCounter
                ' Enabled once any dates exist, even if no game line was added.
                btnSelectGame.Enabled = True
            Else
                MsgBox("No games scheduled for this date")
            End If
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Turned off first so the tick fires only once per showing.
        Timer1.Enabled = False
        Call LoadGames()

    End Sub

    Private Sub frmFindGamePk_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Defers the load until the form is on screen instead of blocking its display.
        Timer1.Enabled = True
    End Sub

    Private Sub btnSelectGame_Click(sender As Object, e As EventArgs) Handles btnSelectGame.Click
        If lstGames.SelectedIndex >= 0 Then
            Dim sSelection As String = ""
            sSelection = lstGames.SelectedItem.ToString
            Dim iOpenBracketPos As Integer = -1
            iOpenBracketPos = sSelection.IndexOf("[")
            Dim iClosedBracketPos As Integer = -1
            iClosedBracketPos = sSelection.IndexOf("]")
            ' With no brackets, both positions are -1 and nothing happens. For "…ID:[12345]" the
            ' substring runs from just after "[" for (close − open − 1) characters, giving 12345.
            If iClosedBracketPos > iOpenBracketPos Then
                Dim sGamePk As String = sSelection.Substring(iOpenBracketPos + 1, iClosedBracketPos - iOpenBracketPos - 1)
                sSelectedGamePk = sGamePk
                Me.Close()
            End If
        End If
    End Sub
End Class
