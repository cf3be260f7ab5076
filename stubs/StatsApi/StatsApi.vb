' Stand-in for the statistics web API and for the licence server, so that the program can be run
' and tested on a machine that reaches neither. It serves the games held as live-feed files in
' its data folder: the teams of a league, a team's schedule for a day, and each game's live feed.
' Used as the program's http_proxy, it answers every request for the licence server
' (licensing.example) with a refusal, "ERROR": it never grants a licence.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

Public Module StatsApi

    ''' <summary>
    ''' Arguments: the address to listen on (default http://*:8090/) and the data folder (default
    ''' the data folder beside the program). Serves until the process is ended.
    ''' </summary>
    Sub Main(args As String())
        Dim sPrefix As String = If(args.Length > 0, args(0), "http://*:8090/")
        Dim sFolder As String = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
        Start(sPrefix, sFolder)
        Console.WriteLine("Stand-in statistics API listening on " & sPrefix)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ' Dates in the feeds stay the text they are, as the real service sends them.
    Private ReadOnly oDatesAsText As New Newtonsoft.Json.JsonSerializerSettings With {.DateParseHandling = Newtonsoft.Json.DateParseHandling.None}

    ''' <summary>
    ''' Reads the games of the folder and answers requests on a background thread until the
    ''' returned listener is stopped.
    ''' </summary>
    Public Function Start(ByVal sPrefix As String, ByVal sFolder As String) As HttpListener
        Dim lGames As List(Of JObject) = Directory.GetFiles(sFolder, "*.json").Select(Function(f) Newtonsoft.Json.JsonConvert.DeserializeObject(Of JObject)(File.ReadAllText(f), oDatesAsText)).ToList()
        Dim oListener As New HttpListener()
        oListener.Prefixes.Add(sPrefix)
        oListener.Start()
        Dim tServe As New Threading.Thread(
            Sub()
                Do While oListener.IsListening
                    Try
                        Answer(oListener.GetContext(), lGames)
                    Catch ex As Exception
                    End Try
                Loop
            End Sub)
        tServe.IsBackground = True
        tServe.Start()
        Return oListener
    End Function

    Private Sub Answer(ByVal oContext As HttpListenerContext, ByVal lGames As List(Of JObject))
        Dim oRequest As HttpListenerRequest = oContext.Request
        Dim sPath As String = oRequest.Url.AbsolutePath.TrimEnd("/"c)
        Dim sBody As String = Nothing

        If oRequest.Url.Host = "licensing.example" Then
            sBody = "ERROR"
        ElseIf sPath = "/api/v1/teams" Then
            Dim oTeams As New JArray(lGames.SelectMany(Function(g) {"home", "away"} _
                .Where(Function(sSide) CStr(g.SelectToken("gameData.teams." & sSide & ".sport.id")) = oRequest.QueryString("sportId")) _
                .Select(Function(sSide) Team(g, sSide))).GroupBy(Function(t) CStr(t("id"))).Select(Function(t) t.First()))
            sBody = New JObject(New JProperty("teams", oTeams)).ToString()
        ElseIf sPath = "/api/v1/schedule" Then
            sBody = Schedule(lGames, oRequest.QueryString("sportId"), oRequest.QueryString("teamId"), oRequest.QueryString("date")).ToString()
        ElseIf sPath.StartsWith("/api/v1.1/game/") AndAlso sPath.EndsWith("/feed/live") Then
            Dim sGamePk As String = sPath.Split("/"c)(4)
            Dim oGame As JObject = lGames.FirstOrDefault(Function(g) CStr(g("gamePk")) = sGamePk)
            If oGame IsNot Nothing Then sBody = oGame.ToString()
        End If

        If sBody Is Nothing Then
            oContext.Response.StatusCode = 404
            sBody = "Not Found"
        End If
        Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(sBody)
        oContext.Response.ContentType = "application/json"
        oContext.Response.OutputStream.Write(bytes, 0, bytes.Length)
        oContext.Response.Close()
    End Sub

    ''' <summary>
    ''' The games of a team of a league on one day (MM/DD/YYYY, today when absent), in the order
    ''' they start.
    ''' </summary>
    Private Function Schedule(ByVal lGames As List(Of JObject), ByVal sSportID As String, ByVal sTeamID As String, ByVal sDate As String) As JObject
        Dim dtDay As Date = If(String.IsNullOrEmpty(sDate), Date.Today, Date.ParseExact(sDate, "MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture))
        Dim sDay As String = dtDay.ToString("yyyy-MM-dd")
        Dim lDay As List(Of JObject) = lGames.Where(Function(g) CStr(g.SelectToken("gameData.datetime.officialDate")) = sDay AndAlso
            {"home", "away"}.Any(Function(s) CStr(g.SelectToken("gameData.teams." & s & ".id")) = sTeamID AndAlso
                                            CStr(g.SelectToken("gameData.teams." & s & ".sport.id")) = sSportID)) _
            .OrderBy(Function(g) CStr(g.SelectToken("gameData.datetime.dateTime"))).ToList()

        Dim oDates As New JArray()
        If lDay.Count > 0 Then
            oDates.Add(New JObject(New JProperty("date", sDay), New JProperty("games", New JArray(lDay.Select(Function(g) JObject.FromObject(New With {
                .gamePk = CInt(g("gamePk")),
                .gameDate = CStr(g.SelectToken("gameData.datetime.dateTime")),
                .status = New With {.abstractGameState = CStr(g.SelectToken("gameData.status.abstractGameState"))},
                .teams = New With {.home = New With {.team = Team(g, "home")}, .away = New With {.team = Team(g, "away")}}
            }))))))
        End If
        Return New JObject(New JProperty("totalGames", lDay.Count), New JProperty("dates", oDates))
    End Function

    Private Function Team(ByVal oGame As JObject, ByVal sSide As String) As JObject
        Return New JObject(New JProperty("id", oGame.SelectToken("gameData.teams." & sSide & ".id")), New JProperty("name", oGame.SelectToken("gameData.teams." & sSide & ".name")))
    End Function

End Module
