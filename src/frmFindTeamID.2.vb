' Lets the user look up the teams of a sport through the MLB Stats API, and returns the chosen
' team's id in sTeamID and the typed sport id in sSportID. btnSearch asks for the current year's
' season or, when frmMain's past-game box is checked, the year of its date picker. GetJSON_TeamIDs
' fetches that URL and ListTeamIDs fills lstTeams with sorted lines. Selecting an entry enables
' btnUseSelected, which cuts the id out of the brackets and closes the form.
Imports System.Net
Imports System.IO
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class frmFindTeamID
    Public sTeamID As String = ""
    Public sSportID As String = ""
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ' Clearing before the request means a failed search leaves the list empty rather than
        ' showing old results.
        lstTeams.Items.Clear()

        Dim sRetJSON As String = ""
        Dim sURL As String = ""
        Dim sStatus As String = ""

        ' A blank sport id leaves sURL empty, so GetJSON_TeamIDs returns False and the user sees
        ' "Web Error: " followed by an empty status.
        If txtSportID.Text.Trim <> "" Then
            Dim sSeason As String = Now.Year.ToString
            If frmMain.chkUsePastGame.Checked = True Then
                sSeason = frmMain.dtpPastGame.Value.ToString("yyyy")
            End If
            sURL = "https://statsapi.mlb.com/api/v1/teams?season=" & sSeason & "&sportId=" & txtSportID.Text.Trim.ToLower
        End If

        If GetJSON_TeamIDs(sURL, sRetJSON, sStatus) Then
            If sRetJSON.Trim <> "" Then
                ListTeamIDs(sRetJSON)
            End If
        Else
            MsgBox("Web Error: " & sStatus)
        End If

    End Sub
    ''' <summary>
    ''' Returns True only for an OK status with a non-blank body. sStatus takes the response's
    ''' status, or the error's message when the request fails.
    ''' </summary>
    Private Function GetJSON_TeamIDs(ByVal sURL As String, ByRef sRetJSON As String, ByRef sStatus As String) As Boolean
        If sURL.Trim <> "" Then
            Dim bError As Boolean = False
            Dim sResponse As String = ""
            Try
                ' ServicePointManager settings are process-wide, so this affects every later
                ' request in the application.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                Dim req As HttpWebRequest = HttpWebRequest.Create(sURL)
                req.Method = "GET"
                'Send Request
                Try
                    Dim json As Stream
                    ' HttpWebRequest throws a WebException for error statuses, so the inner Catch
                    ' usually handles them and puts the exception's message into sStatus.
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
    ''' Each team becomes "name   ID:[id]". Because the name comes first, the string sort orders the
    ''' list alphabetically by team name. Teams whose name or id is blank are left out, and an empty
    ''' or missing teams array leaves the list empty.
    ''' </summary>
    Private Sub ListTeamIDs(ByVal sJSON As String)
        Dim jObject As JObject = Nothing

        Try
            jObject = JObject.Parse(sJSON)
        Catch ex As Exception
            MsgBox("Web Error: " & ex.Message)
            Return
        End Try

        Dim jTeam As JArray
        jTeam = DirectCast(jObject.SelectToken("$.teams"), JArray)
        If jTeam IsNot Nothing Then
            If jTeam.Count > 0 Then
                Dim TeamArray As New List(Of String)
                Dim i As Integer = 0
                For i = 0 To jTeam.Count - 1
                    Dim jTeamObject As JObject = JObject.Parse(jTeam.Item(i).ToString)
                    Dim sTeamName As String = jTeamObject.SelectToken("name")
                    ' This local shadows the form's sTeamID field, so the field is not changed
                    ' here.
                    Dim sTeamID As String = jTeamObject.SelectToken("id")
                    If sTeamName.Trim <> "" And sTeamID.Trim <> "" Then
                        TeamArray.Add(sTeamName & "   ID:[" & sTeamID & "]")
                    End If
                Next
                'List Arrylist
                TeamArray.Sort()
                Dim sTeamEntry As String = ""
                For Each sTeamEntry In TeamArray
                    lstTeams.Items.Add(sTeamEntry)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The button is enabled once any entry is selected, and nothing here disables it again.
    ''' </summary>
    Private Sub lstTeams_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstTeams.SelectedIndexChanged
        If lstTeams.SelectedIndex >= 0 Then
            btnUseSelected.Enabled = True
        End If
    End Sub

    Private Sub btnUseSelected_Click(sender As Object, e As EventArgs) Handles btnUseSelected.Click
        ' The sport id is copied untrimmed and before the selection check, so sSportID changes
        ' even when no team is selected and the form stays open.
        sSportID = txtSportID.Text
        If lstTeams.SelectedIndex < 0 Then
            Exit Sub
        End If
        Dim sSelectedTeam As String = ""
        sSelectedTeam = lstTeams.SelectedItem.ToString
        Dim iStart As Integer = -1
        iStart = sSelectedTeam.IndexOf("[")
        Dim iEnd As Integer = -1
        iEnd = sSelectedTeam.IndexOf("]")
        ' For "Name   ID:[147]", the text between the first "[" and the first "]" is "147".
        ' Without brackets, both indexes are -1 and the form stays open.
        If iEnd > iStart Then
            Dim sTeamID As String = sSelectedTeam.Substring(iStart + 1, iEnd - iStart - 1)
            ' Me. is needed because the local sTeamID hides the field of the same name, which the
            ' caller reads after the form closes.
            Me.sTeamID = sTeamID
            Me.Close()
        End If
    End Sub
End Class
