Imports MLBAPI_Translator

''' <summary>
''' These tests pair the settings form with settings.xml: sFields and sValues match by index, and
''' each field name is a control name that Controls.Find looks up across all nested containers, so a
''' renamed control leaves Find with an empty array and the (0) index throws.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub SaveSettingsWritesTheFieldsAndTheNextStartReadsThemBack()
        Dim sFields As String() = {"txtGamePk", "txtSportID", "txtTeamID", "txtOTS_League_ID_1", "txtOTS_Team_ID_1", "txtOTS_League_ID_2", "txtOTS_Team_ID_2",
                                   "txtOTS_League_ID_3", "txtOTS_Team_ID_3", "txtOTS_League_ID_4", "txtOTS_Team_ID_4"}
        Dim sValues As String() = {"1001", "1", "101", "11", "201", "1", "102", "12", "301", "13", "401"}
        OnUiThread(
            Sub()
                NewProfile()
                Dim oMain = StartMain()
                For i As Integer = 0 To sFields.Length - 1
                    oMain.Controls.Find(sFields(i), True)(0).Text = sValues(i)
                Next
                oMain.btnSaveSettings.PerformClick()

                ' The save button writes the file that is parsed here, and its element names
                ' differ from the control names: txtOTS_Team_ID_4 is stored as OTS_TeamID_4.
                Dim oSaved = Xml.Linq.XDocument.Load(SettingsFile()).Root
                Assert.Equal({"1001", "1", "101"}, {"GamePk", "SportID", "TeamID"}.Select(Function(s) oSaved.Element(s).Value))
                Assert.Equal("401", oSaved.Element("OTS_TeamID_4").Value)
                ' No field on the form sets StatsAPI_URL, yet it is expected to equal StandIn.
                Assert.Equal(StandIn, oSaved.Element("StatsAPI_URL").Value)
            End Sub)
        ' NewProfile is not called again, so this second start reuses the same profile and every
        ' field can only come from the file saved above.
        OnUiThread(
            Sub()
                Dim oMain = StartMain()
                Assert.Equal(sValues, sFields.Select(Function(s) oMain.Controls.Find(s, True)(0).Text))
            End Sub)
    End Sub

    <Fact>
    Public Sub PublishingOverATargetThatCannotBeWrittenFailsAndLeavesNoTempFile()
        OnUiThread(
            Sub()
                Dim sTarget As String = NewProfile() & "MLBAPI_Export.xml"
                ' A directory at the target path makes the write fail, and the test expects the
                ' log to carry the win32 error and target & ".tmp" to be gone afterwards.
                Directory.CreateDirectory(sTarget)
                Dim oMain = StartMain()
                Assert.False(oMain.SerializeXmlData(sTarget, New clsSettings()))
                Assert.Contains(Logs(oMain), Function(l) l.Contains("[ERROR] Publish XML Failed - win32 "))
                Assert.False(File.Exists(sTarget & ".tmp"))
            End Sub)
    End Sub

End Class
