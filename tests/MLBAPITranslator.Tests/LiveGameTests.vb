Imports System.Xml.Linq
Imports MLBAPI_Translator
Imports Newtonsoft.Json.Linq

Public Class LiveGameTests

    <Fact>
    Public Sub TheTimerReadsTheLiveGameAndWritesItsFiles()
        OnUiThread(
            Sub()
                Dim sExport As String = NewProfile()
                Dim oMain = StartMain()
                oMain.txtGamePk.Text = "1001"
                oMain.txtSportID.Text = "1"
                oMain.txtTeamID.Text = "101"
                oMain.tmrReadStats.Interval = 200
                oMain.btnToggleTimer.PerformClick()
                Dim sFiles As String() = {"GUMBO.json", "MLBAPI_Export.xml", "MLBAPI_CurrentBatter.xml", "MLBAPI_CurrentPitcher.xml", "MLBAPI_GameStatus.xml",
                                          "MLBAPI_OutOfTown.xml", "MLBAPI_Home.xml", "MLBAPI_Away.xml"}
                Assert.True(WaitFor(Function() sFiles.All(Function(s) File.Exists(sExport & s))))

                Dim oStatus = XDocument.Load(sExport & "MLBAPI_GameStatus.xml").Root
                Assert.Equal({"Live", "Top", "5", "2", "3", "2", "1", "1", "true", "Stenn", "false", "true", "Marrow"},
                             {"abstractGameState", "inningState", "currentInning", "Home_Runs", "Guest_Runs", "Balls", "Strikes", "Outs",
                              "Bases_1st_Occupied", "Bases_1st_LastName", "Bases_2nd_Occupied", "Bases_3rd_Occupied", "Bases_3rd_LastName"}.Select(Function(s) oStatus.Element(s).Value))
                Dim oBatter = XDocument.Load(sExport & "MLBAPI_CurrentBatter.xml").Root
                Assert.Equal("Ezra Pellar", oBatter.Element("fullName").Value)
                Assert.Equal({"Pop Out@4", "Single@2"}, oBatter.Element("AtBatResults").Elements().Select(Function(r) r.Element("ResultDesc").Value & "@" & r.Element("Inning").Value))
                Assert.Equal("101002", XDocument.Load(sExport & "MLBAPI_CurrentPitcher.xml").Root.Element("Player_ID").Value)
                Assert.Equal("Harbor Gulls", XDocument.Load(sExport & "MLBAPI_Home.xml").Root.Element("FullName").Value)
                Assert.Equal("Valley Foxes", XDocument.Load(sExport & "MLBAPI_Away.xml").Root.Element("FullName").Value)
                Assert.Equal("true", XDocument.Load(sExport & "MLBAPI_Export.xml").Root.Element("GameStatus").Element("Bases_3rd_Occupied").Value)

                ' The same feed on the next tick is not parsed again.
                Dim oParsed As clsGame = oMain.ExportCLS
                Assert.True(WaitFor(Function() Logs(oMain).Any(Function(l) l.EndsWith("No change in JSON"))))
                Assert.Same(oParsed, oMain.ExportCLS)

                oMain.txtGamePk.Text = "9999"
                Assert.True(WaitFor(Function() Logs(oMain).Any(Function(l) l.EndsWith("[ERROR] Webrequest Failed"))))
            End Sub)
    End Sub

    <Fact>
    Public Sub EachValidOutOfTownSlotAddsOneGame()
        OnUiThread(
            Sub()
                Dim sExport As String = NewProfile()
                Dim oMain = StartMain()
                oMain.chkUsePastGame.Checked = True
                oMain.dtpPastGame.Value = New Date(2026, 7, 4)
                oMain.txtOTS_League_ID_1.Text = "1"
                oMain.txtOTS_Team_ID_1.Text = "101"
                oMain.txtOTS_League_ID_2.Text = "11"
                oMain.txtOTS_Team_ID_2.Text = "201"
                oMain.txtOTS_League_ID_4.Text = "abc"
                oMain.txtOTS_Team_ID_4.Text = "202"
                oMain.tmrReadStats.Interval = 200
                oMain.btnToggleTimer.PerformClick()
                Assert.True(WaitFor(Function() File.Exists(sExport & "MLBAPI_OutOfTown.xml")))

                Dim lGames = XDocument.Load(sExport & "MLBAPI_OutOfTown.xml").Root.Elements()
                Assert.Equal({"Valley at Harbor: Live 3-2", "River at Coastal: Final 6-2"},
                             lGames.Select(Function(g) g.Element("guestName").Value & " at " & g.Element("homeName").Value & ": " & g.Element("abstractGameState").Value &
                                                       " " & g.Element("Guest_Runs").Value & "-" & g.Element("Home_Runs").Value))
                Assert.DoesNotContain(Logs(oMain), Function(l) l.Contains("teamId=202"))
            End Sub)
    End Sub

    <Fact>
    Public Sub TheGamePkPickTakesTheOnlyGameElseTheFirstNotFinalElseTheLast()
        OnUiThread(
            Sub()
                Dim oMain As New frmMain()
                Dim pick = Function(sStates As String()) As String
                               Dim oSchedule = JObject.FromObject(New With {.totalGames = sStates.Length, .dates = {New With {
                                   .games = sStates.Select(Function(s, i) New With {.gamePk = 500 + i, .status = New With {.abstractGameState = s}})}}})
                               Dim lPks As New List(Of String)
                               Invoke(oMain, "ExtractOTSGamePks", oSchedule, lPks)
                               Return String.Join(",", lPks)
                           End Function
                Assert.Equal("500", pick({"Final"}))
                Assert.Equal("501", pick({"Final", "Live", "Preview"}))
                Assert.Equal("502", pick({"Final", "Final", "Final"}))
                Assert.Equal("", pick({}))

                ' A game without a state is passed over.
                Dim lMissing As New List(Of String)
                Invoke(oMain, "ExtractOTSGamePks", JObject.Parse("{totalGames:2,dates:[{games:[{gamePk:500},{gamePk:501,status:{abstractGameState:'Live'}}]}]}"), lMissing)
                Assert.Equal({"501"}, lMissing)
            End Sub)
    End Sub

    <Fact>
    Public Sub NamesAreSplitIntoFirstAndLast()
        OnUiThread(
            Sub()
                Dim oMain As New frmMain()
                Dim split = Function(sName As String) As String
                                Dim sLast As String = "", sFirst As String = ""
                                oMain.SplitFullNameIntoFirstLast(sName, sLast, sFirst)
                                Return sName & "|" & sFirst & "|" & sLast
                            End Function
                Assert.Equal("Jan Doe|Jan|Doe", split("DOE, JAN"))
                Assert.Equal("Jan Doe|Jan|Doe", split("doe,jan"))
                Assert.Equal("Jan Van Doe|Jan|Van Doe", split("jan van doe"))
                Assert.Equal("Cher||", split("CHER"))
                Assert.Equal("Pat O'Neil|Pat|O'Neil", split("O'NEIL, PAT"))
                Assert.Equal("Pat O'Neil|Pat|O'Neil", split("o`neil,pat"))
                Assert.Equal("Jo Si'Ani|Jo|Si'Ani", split("jo si'ani"))
                Assert.Equal("Jo Si'Ani|Jo|Si'Ani", split("JO SI`ANI"))
            End Sub)
    End Sub

    <Fact>
    Public Sub AtBatSymbolsComeFromTheAbbreviationsALicensedStartLoads()
        OnUiThread(
            Sub()
                Dim oMain As New frmMain()
                Invoke(oMain, "populateEventAbbreviations")
                Dim symbol = Function(sPlay As String) As String
                                 Dim oResult As New clsAtBatResult
                                 Dim bAtBat As Boolean = CBool(Invoke(oMain, "ReturnEventDetails", sPlay, oResult))
                                 Return If(bAtBat, oResult.ResultSymbol & "@" & oResult.Inning, "none")
                             End Function
                Assert.Equal("PO@4", symbol("{result:{type:'atBat',event:'Pop Out',eventType:'field_out'},about:{inning:4}}"))
                Assert.Equal("GO@6", symbol("{result:{type:'atBat',event:'Bunt Groundout',eventType:'field_out'},about:{inning:6}}"))
                Assert.Equal("K@1", symbol("{result:{type:'atBat',event:'Strikeout',eventType:'strikeout'},about:{inning:1}}"))
                Assert.Equal("HR@3", symbol("{result:{type:'atBat',event:'Home Run',eventType:'home_run'},about:{inning:3}}"))
                Assert.Equal("-@2", symbol("{result:{type:'atBat',event:'Something New',eventType:'something_new'},about:{inning:2}}"))
                Assert.Equal("none", symbol("{result:{type:'atBat'},about:{inning:5}}"))
                Assert.Equal("none", symbol("{result:{type:'action',event:'Wild Pitch',eventType:'wild_pitch'},about:{inning:5}}"))
            End Sub)
    End Sub

End Class
