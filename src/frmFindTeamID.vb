' A dialog that looks up the teams for a sport ID in a stats web API and lets the user pick one,
' leaving the chosen team ID and sport ID in public fields for the caller to read after the form
' closes. Search builds the request URL from the main form's settings and season year, then hands
' it to a background worker that fetches the JSON off the UI thread. On completion the JSON is
' parsed into sorted "name ID:[id]" entries. Use Selected parses the ID back out of the brackets.
Imports System.IO
Imports System.Net
Imports Newtonsoft

Public Class frmFindTeamID

    ''' <summary>
    ''' Stays empty unless Use Selected finds a bracketed ID, so an empty value after closing means
    ''' nothing was chosen.
    ''' </summary>
    Public sTeamID As String = ""
    Public sSportID As String = ""

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ' Clicks during a running load are ignored, because RunWorkerAsync throws on a busy
        ' worker.
        If bgwLoadTeams.IsBusy = False Then
            lstTeams.Items.Clear()

            Dim sURL As String = ""
            ' With a blank sport ID the URL stays empty, GetJSON_TeamIDs returns False with an
            ' empty status, and the user sees "Web Error: " with no detail.
            If txtSportID.Text.Trim <> "" Then
                Dim sSearchYear As String = Now.Year.ToString
                ' The season defaults to the current year, and a past-game date on the main form
                ' overrides it, so a date in 2019 gives season=2019.
                If frmMain.chkUsePastGame.Checked = True Then
                    sSearchYear = frmMain.dtpPastGame.Value.ToString("yyyy")
                End If
                sURL = frmMain.mySettings.StatsAPI_URL & "/api/v1/teams?season=" & sSearchYear & "&sportId=" & txtSportID.Text.Trim.ToLower
            End If

            btnSearch.Enabled = False
            ' Completion re-enables only Search; Use Selected comes back only when an entry in the
            ' freshly cleared list is selected.
            btnUseSelected.Enabled = False
            bgwLoadTeams.RunWorkerAsync(sURL)
        End If
    End Sub

    ''' <summary>
    ''' Carries the fetch outcome from the worker thread to the completion handler through e.Result.
    ''' </summary>
    Private Class TeamIDLoadResult
        Public Success As Boolean = False
        Public JSON As String = ""
        Public Status As String = ""
    End Class

    Private WithEvents bgwLoadTeams As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Runs on a worker thread, so it touches no controls and takes only the URL in e.Argument.
    ''' </summary>
    Private Sub bgwLoadTeams_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgwLoadTeams.DoWork
        Dim oResults As New TeamIDLoadResult

        Dim sJSON As String = ""
        Dim sStatus As String = ""

        oResults.Success = GetJSON_TeamIDs(CStr(e.Argument), sJSON, sStatus)
        oResults.JSON = sJSON
        oResults.Status = sStatus

        e.Result = oResults
    End Sub

    Private Sub bgwLoadTeams_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwLoadTeams.RunWorkerCompleted
        btnSearch.Enabled = True
        ' e.Error is set only if DoWork itself throws, because fetch failures are caught inside
        ' GetJSON_TeamIDs and arrive as Success False.
        If e.Error IsNot Nothing Then
            MsgBox("Web Error: " + e.Error.Message)
        Else
            Dim oResult As TeamIDLoadResult = TryCast(e.Result, TeamIDLoadResult)
            If oResult IsNot Nothing Then
                If oResult.Success = True Then
                    If oResult.JSON.Trim <> "" Then
                        ListTeamIDs(oResult.JSON)
                    End If
                Else
                    MsgBox("Web Error: " + oResult.Status)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only if no exception was raised, the status is 200 and the body is not blank.
    ''' HttpWebRequest throws on 4xx and 5xx responses, and sStatus then takes the error's message.
    ''' </summary>
    Private Function GetJSON_TeamIDs(ByVal sURL As String, ByRef sRetJSON As String, ByRef sStatus As String) As Boolean
        If sURL.Trim <> "" Then
            Dim bError As Boolean = False

            Try
                ' This setting is process-wide, so it also applies to any later request in the
                ' program.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                Dim oRequest As HttpWebRequest = CType(WebRequest.Create(sURL), HttpWebRequest)
                oRequest.Method = "GET"
                ' Five seconds to get the response and five seconds for each read of the body.
                oRequest.Timeout = 5000
                oRequest.ReadWriteTimeout = 5000

                Try
                    Dim oStream As Stream
                    Dim oResponse As HttpWebResponse = CType(oRequest.GetResponse, HttpWebResponse)
                    sStatus = oResponse.StatusDescription
                    If oResponse.StatusCode = HttpStatusCode.OK Then
                        oStream = oResponse.GetResponseStream
                        Dim oSR As New StreamReader(oStream)
                        sRetJSON = oSR.ReadToEnd

                        oSR.Close()
                        oSR.Dispose()
                        oStream.Close()
                        oStream = Nothing
                    Else
                        bError = True
                    End If
                    oResponse.Close()
                    oResponse = Nothing
                    oRequest = Nothing
                Catch ex As Exception
                    sStatus = ex.Message
                    bError = True
                Finally
                    GC.Collect()
                End Try
            Catch ex As Exception
                ' Failures in WebRequest.Create, such as a malformed URL, land here without
                ' setting sStatus.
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

    Private Sub ListTeamIDs(ByVal sJSON As String)
        Dim oRoot As Newtonsoft.Json.Linq.JObject = Nothing
        Try
            oRoot = Newtonsoft.Json.Linq.JObject.Parse(sJSON)
        Catch ex As Exception
            MsgBox("Web Error: " + ex.Message)
            Return
        End Try

        Dim oTeams As Json.Linq.JArray = CType(oRoot.SelectToken("$.teams"), Json.Linq.JArray)
        ' A missing "teams" key or an empty array leaves the list empty with no message.
        If oTeams IsNot Nothing AndAlso oTeams.Count > 0 Then
            Dim sCurEntries As New List(Of String)
            Dim iCount As Integer = 0
            For iCount = 0 To oTeams.Count - 1
                Dim oTeam As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.Linq.JObject.Parse(oTeams(iCount).ToString())
                Dim sName As String = CStr(oTeam.SelectToken("name"))
                Dim sID As String = CStr(oTeam.SelectToken("id"))

                ' Entries with a blank name or ID are skipped.
                If sName.Trim <> "" And sID.Trim <> "" Then
                    sCurEntries.Add(sName & "   ID:[" & sID & "]")
                End If
            Next

            ' The name leads each entry, so sorting the strings orders the list by team name.
            sCurEntries.Sort()
            Dim sCurEntry As String = ""
            For Each sCurEntry In sCurEntries
                lstTeams.Items.Add(sCurEntry)
            Next
        End If
    End Sub

    Private Sub lstTeams_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstTeams.SelectedIndexChanged
        If lstTeams.SelectedIndex >= 0 Then
            btnUseSelected.Enabled = True
        End If
    End Sub

    Private Sub btnUseSelected_Click(sender As Object, e As EventArgs) Handles btnUseSelected.Click
        sSportID = txtSportID.Text
        Dim sCurString As String = ""
        sCurString = lstTeams.SelectedItem.ToString

        Dim iFindID As Integer = -1
        ' The ID is read between the first "[" and the first "]". For "Example   ID:[147]" these
        ' are at 13 and 17, so Substring(14, 3) gives "147".
        iFindID = sCurString.IndexOf("[")
        Dim iFindEndID As Integer = -1
        iFindEndID = sCurString.IndexOf("]")

        ' Without brackets both indexes are -1, so the form stays open and sTeamID is unchanged,
        ' although sSportID was already set.
        If iFindEndID > iFindID Then
            Dim sID As String = ""
            sID = sCurString.Substring(iFindID + 1, iFindEndID - iFindID - 1)

            sTeamID = sID
            Me.Close()
        End If
    End Sub
End Class
