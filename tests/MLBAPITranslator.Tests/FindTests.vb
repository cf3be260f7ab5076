Imports MLBAPI_Translator

Public Class FindTests

    <Fact>
    Public Sub FindIdListsTheLeaguesTeamsSortedAndUseSelectedFillsTheMainWindow()
        OnUiThread(
            Sub()
                NewProfile()
                Dim oMain = StartMain()
                Dim lListed As List(Of String) = Nothing
                Dim bSearched As Boolean = False
                WhileModal(Sub() oMain.btnFindID.PerformClick(),
                    Function()
                        Dim oFind = OpenForm(Of frmFindTeamID)()
                        If oFind Is Nothing Then Return False
                        If Not bSearched Then
                            oFind.txtSportID.Text = "1"
                            oFind.btnSearch.PerformClick()
                            bSearched = True
                        ElseIf oFind.lstTeams.Items.Count > 0 Then
                            lListed = oFind.lstTeams.Items.Cast(Of String).ToList()
                            oFind.lstTeams.SelectedIndex = 1
                            oFind.btnUseSelected.PerformClick()
                            Return True
                        End If
                        Return False
                    End Function)
                Assert.Equal({"Harbor Gulls   ID:[101]", "Summit Bears   ID:[103]", "Valley Foxes   ID:[102]"}, lListed)
                Assert.Equal("1", oMain.txtSportID.Text)
                Assert.Equal("103", oMain.txtTeamID.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub FindGameListsTheTeamsGamesOfThePastDateAndSelectFillsTheGameId()
        OnUiThread(
            Sub()
                ' A day-first culture shows each game on its own day, not with day and month swapped.
                Dim oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
                NewProfile()
                Dim oMain = StartMain()
                oMain.txtSportID.Text = "1"
                oMain.txtTeamID.Text = "101"
                oMain.chkUsePastGame.Checked = True
                oMain.dtpPastGame.Value = New Date(2026, 7, 4)
                Dim lListed As List(Of String) = Nothing
                WhileModal(Sub() oMain.BtnGetGamePk.PerformClick(),
                    Function()
                        Dim oFind = OpenForm(Of frmFindGamePk)()
                        If oFind Is Nothing OrElse oFind.lstGames.Items.Count = 0 Then Return False
                        lListed = oFind.lstGames.Items.Cast(Of String).ToList()
                        oFind.lstGames.SelectedIndex = lListed.FindIndex(Function(s) s.EndsWith("[1001]"))
                        oFind.btnSelectGame.PerformClick()
                        Return True
                    End Function)
                Assert.Equal(2, lListed.Count)
                Assert.Contains(lListed, Function(s) s.EndsWith(" Harbor Gulls VS Summit Bears ID:[1002]"))
                Assert.Contains(New Date(2026, 7, 4, 23, 5, 0, DateTimeKind.Utc).ToLocalTime().ToString() & " Harbor Gulls VS Valley Foxes ID:[1001]", lListed)
                Assert.Equal("1001", oMain.txtGamePk.Text)
                Threading.Thread.CurrentThread.CurrentCulture = oCulture
            End Sub)
    End Sub

    <Fact>
    Public Sub ABlankLeagueIdAndADayWithoutGamesAreReported()
        OnUiThread(
            Sub()
                NewProfile()
                Dim oMain = StartMain()
                Assert.Equal("Web Error: ", ReportOf(Sub() oMain.btnFindID.PerformClick(),
                    Sub()
                        Dim oFind = OpenForm(Of frmFindTeamID)()
                        oFind.txtSportID.Text = ""
                        oFind.btnSearch.PerformClick()
                    End Sub))

                oMain.txtSportID.Text = "1"
                oMain.txtTeamID.Text = "101"
                Assert.Equal("No games scheduled for this date", ReportOf(Sub() oMain.BtnGetGamePk.PerformClick(), Nothing))

                ' An answer that is not JSON, such as an error page, is reported by both dialogs.
                Assert.StartsWith("Web Error: Unexpected character", MessageText(Answered(Sub() Invoke(New frmFindTeamID(), "ListTeamIDs", "<html>"), "OK")))
                Assert.StartsWith("Web Error: Unexpected character", MessageText(Answered(Sub() Invoke(New frmFindGamePk(), "ListGames", "<html>"), "OK")))
            End Sub)
    End Sub

    ''' <summary>
    ''' Opens a find dialog, runs act in it, and returns the text of the message box that follows.
    ''' </summary>
    Private Function ReportOf(ByVal open As Action, ByVal act As Action) As String
        Dim sReport As String = Nothing
        WhileModal(open,
            Function()
                Dim oFind = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) TypeOf f Is frmFindTeamID OrElse TypeOf f Is frmFindGamePk)
                Dim oBox = MessageBoxForm()
                If oFind Is Nothing Then Return False
                If oBox IsNot Nothing Then
                    sReport = MessageText(oBox)
                    Answer(oBox, "OK")
                ElseIf sReport IsNot Nothing Then
                    oFind.Close()
                    Return True
                ElseIf act IsNot Nothing Then
                    act()
                    act = Nothing
                End If
                Return False
            End Function)
        Return sReport
    End Function

End Class
