''' <summary>
''' Starts the main form on a fresh profile and checks that the startup log names the export folder
''' and ends with the not-licensed line, that the read-stats timer stays off and is labelled
''' Stopped, and that the form has an icon.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheExportFolderAndStopsUnlicensed()
        OnUiThread(
            Sub()
                Dim sExport As String = NewProfile()
                Dim oMain = StartMain()
                Dim lLog = Logs(oMain)
                Assert.Contains(lLog, Function(l) l.EndsWith("ObraVia\tmpStatCrew\"))
                Assert.EndsWith("] " & " !!! PRODUCT IS NOT LICENSED !!! ", lLog.Last())
                Assert.False(oMain.tmrReadStats.Enabled)
                Assert.Equal("Stopped", oMain.lblTimerState.Text)
                Assert.NotNull(oMain.Icon)
            End Sub)
    End Sub

End Class
