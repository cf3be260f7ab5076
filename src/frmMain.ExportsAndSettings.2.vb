' Handles the form's file output and settings. It downloads JSON and player headshot images over
' the web, writes the game object and its sections to indented XML files in the export folder, and
' loads and saves the settings file under the user's local application data folder.
' SerializeXmlData writes both the exports and the settings. AddMessageToLog receives progress and
' error lines from every method here. Saving settings also clears the game object and removes
' week-old headshots, so the next read starts empty. The button handlers keep the text boxes,
' mySettings and the timer label in step.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Dynamic
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

    'Required by the Windows Form Designer

#Region "Functions"

    ''' <summary>
    ''' Saves a player's headshot as &lt;id&gt;.jpg in the export folder and copies it over
    ''' pitcher.jpg, so a consumer can always read one fixed file name. On success sRetURL receives
    ''' whichever URL worked. On failure sRetURL keeps the caller's value.
    ''' </summary>
    Private Sub DownloadCurrentPitcherImage(ByVal sPlayerID As String, Optional ByRef sRetURL As String = "")
        ' Runs only for a non-blank ID that differs (after trimming) from the last recorded one.
        ' Repeated calls for the same pitcher, for example on every timer tick, therefore do no
        ' network work.
        If sPlayerID.Trim <> "" And sLastDownloadedPitcherID.Trim <> sPlayerID.Trim Then
            AddMessageToLog("Download Headshot for playerID " & sPlayerID.ToString)
            Dim sFile As String
            Dim sPitcherFile As String
            Dim sURL2017, sURL2016 As String

            ' Paths are built by plain concatenation, so ExportFolder must already end with a path
            ' separator.
            sFile = sPlayerID.Trim & ".jpg"
            sPitcherFile = mySettings.ExportFolder & "pitcher.jpg"

            sURL2017 = "https://securea.mlb.com/mlb/images/players/head_shot/" & sPlayerID.Trim & ".jpg"
            sURL2016 = "http://www.milb.com/images/" & sPlayerID.Trim & "/generic/180x270/" & sPlayerID.Trim & ".jpg"

            ' The first URL is tried first and the second only if it fails. A download counts only
            ' when DownloadImageFromURL finds a non-empty file on disk.
            If DownloadImageFromURL(sURL2017, mySettings.ExportFolder, sFile) Then
                AddMessageToLog("Download Complete")
                sRetURL = sURL2017
                Try
                    ' This overwrites pitcher.jpg with the new player's image.
                    File.Copy(mySettings.ExportFolder & sFile, sPitcherFile, True)
                Catch ex As Exception
                    Exit Sub
                End Try

                ' The ID is recorded only after a successful download and copy, so a failed one
                ' is retried on the next call.
                sLastDownloadedPitcherID = sPlayerID
            ElseIf DownloadImageFromURL(sURL2016, mySettings.ExportFolder, sFile) Then
                ' Fallback source: same file name and the same copy step as the first branch.
                AddMessageToLog("Download Complete")
                sRetURL = sURL2016

                Try
                    File.Copy(mySettings.ExportFolder & sFile, sPitcherFile, True)
                Catch ex As Exception
                    Exit Sub
                End Try

                sLastDownloadedPitcherID = sPlayerID
            Else
                ' Neither source worked, so sLastDownloadedPitcherID is left unchanged and the
                ' next call with this ID tries both URLs again.
                AddMessageToLog("Download Failed", True)
            End If
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Performs a blocking HTTP GET and reads the whole response body as text. sRetJSON is assigned
    ''' only after the body has been fully read, so after any failure it still holds the caller's
    ''' value.
    ''' </summary>
    Private Function GetJSON(ByVal sURL As String, ByRef sRetJSON As String) As Boolean
        ' If the download fails, it will return a false, and successful downloads are true.
        '  if a successful download is made, the JSON will be returned to the String named sRetJSON

        If sURL.Trim <> "" Then
            Dim bFailedToDownload As Boolean = False
            Dim sJSON As String = ""

            Try
                ' Sets TLS 1.2 on the process-wide ServicePointManager, so it also affects every
                ' later web request in the program, including the WebClient image downloads.
                System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12

                ' Any exception, whether from request creation, a non-success status raised by
                ' GetResponse, or reading the body, ends in bFailedToDownload and a False result.
                Dim request As HttpWebRequest = System.Net.WebRequest.Create(sURL)
                request.Method = "GET"
                Try
                    Dim response As WebResponse = request.GetResponse()

                    Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
                    Dim dataStream As Stream = response.GetResponseStream()

                    Dim reader As New StreamReader(dataStream)
                    sJSON = reader.ReadToEnd()

                    reader.Close()
                    reader.Dispose()
                    dataStream.Close()
                    dataStream = Nothing
                    response.Close()
                    request = Nothing
                    ' Reached only after the stream has been read to its end, so a partly read
                    ' body is never handed back.
                    sRetJSON = sJSON
                Catch ex As Exception
                    bFailedToDownload = True
                Finally
                    GC.Collect()
                End Try

            Catch ex As Exception
                bFailedToDownload = True

            End Try

            ' Returns True only when there was no exception and the body is not blank. For
            ' example, a 200 response with an empty body sets sRetJSON to "" and still returns
            ' False.
            If bFailedToDownload = False Then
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
    ''' Writes the combined file first, then one file per section, pausing 100 ms after each. A full
    ''' export therefore blocks the calling thread for at least 700 ms. Each write reads the current
    ''' ExportCLS, so that object must not be replaced partway through.
    ''' </summary>
    Private Sub ExportGameXML()
        ExportCombinedGameXML()
        System.Threading.Thread.Sleep(100)
        Export_CurrentBatter()
        System.Threading.Thread.Sleep(100)
        Export_CurrentPitcher()
        System.Threading.Thread.Sleep(100)
        Export_GameStatus()
        System.Threading.Thread.Sleep(100)
        Export_OTS()
        System.Threading.Thread.Sleep(100)
        Export_Home()
        System.Threading.Thread.Sleep(100)
        Export_Guest()
        System.Threading.Thread.Sleep(100)
    End Sub

    ''' <summary>
    ''' Serializes the whole ExportCLS object into one file. The files written next hold single
    ''' members of that same object.
    ''' </summary>
    Private Sub ExportCombinedGameXML()
        AddMessageToLog("Export Combined XML")
        Dim sXMLPath As String = mySettings.ExportFolder & "MLBAPI_Export.xml"
        SerializeXmlData(sXMLPath, ExportCLS)

    End Sub
    ''' <summary>
    ''' Each Export_ method below logs, then writes one ExportCLS member to its own fixed file name.
    ''' SerializeXmlData overwrites that file each time.
    ''' </summary>
    Private Sub Export_CurrentBatter()
        AddMessageToLog("Export Current Batter")
        Dim sXMLPath As String = mySettings.ExportFolder & "MLBAPI_CurrentBatter.xml"
        SerializeXmlData(sXMLPath, ExportCLS.CurrentBatter)
    End Sub
    Private Sub Export_CurrentPitcher()
        AddMessageToLog("Export Current Pitcher")
        Dim sXMLPath As String = mySettings.ExportFolder & "MLBAPI_CurrentPitcher.xml"
        SerializeXmlData(sXMLPath, ExportCLS.CurrentPitcher)
    End Sub
    Private Sub Export_GameStatus()
        AddMessageToLog("Export Game Status")
        Dim sXMLPath As String = mySettings.ExportFolder & "MLBAPI_GameStatus.xml"
        SerializeXmlData(sXMLPath, ExportCLS.GameStatus)
    End Sub
    Private Sub Export_OTS()
        AddMessageToLog("Export Out of Town Games")
        Dim sXMLPath As String = mySettings.ExportFolder & "MLBAPI_OutOfTown.xml"
        SerializeXmlData(sXMLPath, ExportCLS.OutOfTownGames)
    End Sub
    Private Sub Export_Home()
        AddMessageToLog("Export Home Team")
        Dim sXMLPath As String = mySettings.ExportFolder & "MLBAPI_Home.xml"
        SerializeXmlData(sXMLPath, ExportCLS.HomeTeam)
    End Sub
    Private Sub Export_Guest()
        AddMessageToLog("Export Away Team")
        Dim sXMLPath As String = mySettings.ExportFolder & "MLBAPI_Away.xml"
        SerializeXmlData(sXMLPath, ExportCLS.GuestTeam)
    End Sub

    Private Sub btnFindID_Click(sender As Object, e As EventArgs) Handles btnFindID.Click
        FindTeamID()

    End Sub
    ''' <summary>
    ''' Opens the team finder modally and reads its two fields after the dialog returns. The fields
    ''' are still readable then because the form is disposed only afterwards.
    ''' </summary>
    Private Sub FindTeamID()
        Dim sSportID As String = ""
        Dim sTeamID As String = ""

        Dim myForm As New frmFindTeamID
        myForm.ShowDialog(Me)
        sSportID = myForm.sSportID
        sTeamID = myForm.sTeamID

        myForm.Close()
        myForm.Dispose()

        ' Both values must be non-empty, so cancelling the dialog leaves the text boxes and
        ' settings unchanged. The new values reach disk only when SaveSettingsXML runs.
        If sSportID <> "" And sTeamID <> "" Then
            txtSportID.Text = sSportID
            txtTeamID.Text = sTeamID
            mySettings.SportID = sSportID.Trim
            mySettings.TeamID = sTeamID.Trim
        End If
    End Sub

    ''' <summary>
    ''' Opens the game picker modally for the team and sport currently typed in the text boxes, not
    ''' the saved settings.
    ''' </summary>
    Private Sub BtnGetGamePk_Click(sender As Object, e As EventArgs) Handles BtnGetGamePk.Click
        Dim sSelectGamePk As String = ""

        Dim myForm As New frmFindGamePk
        myForm.sTeamID = txtTeamID.Text.ToString
        myForm.sSportID = txtSportID.Text.ToString


        myForm.ShowDialog(Me)

        ' An empty selection leaves txtGamePk and mySettings.GamePk as they were.
        sSelectGamePk = myForm.sSelectedGamePk
        If sSelectGamePk <> "" Then

            txtGamePk.Text = sSelectGamePk
            mySettings.GamePk = sSelectGamePk.Trim
        End If

        myForm.Close()
        myForm.Dispose()
    End Sub

    Private Sub btnSaveSettings_Click(sender As Object, e As EventArgs) Handles btnSaveSettings.Click
        SaveSettingsXML()
    End Sub

    ''' <summary>
    ''' Copies every settings text box into mySettings and writes it to disk, then resets the game
    ''' state. Pressing save therefore starts the next read from an empty game object.
    ''' </summary>
    Private Sub SaveSettingsXML()
        mySettings.GamePk = txtGamePk.Text.Trim
        mySettings.SportID = txtSportID.Text.Trim
        mySettings.TeamID = txtTeamID.Text.Trim
        mySettings.OTS_LeagueID_1 = txtOTS_League_ID_1.Text
        mySettings.OTS_LeagueID_2 = txtOTS_League_ID_2.Text
        mySettings.OTS_LeagueID_3 = txtOTS_League_ID_3.Text
        mySettings.OTS_LeagueID_4 = txtOTS_League_ID_4.Text
        mySettings.OTS_TeamID_1 = txtOTS_Team_ID_1.Text
        mySettings.OTS_TeamID_2 = txtOTS_Team_ID_2.Text
        mySettings.OTS_TeamID_3 = txtOTS_Team_ID_3.Text
        mySettings.OTS_TeamID_4 = txtOTS_Team_ID_4.Text

        ' Uses the same folder and file name that ReadSettingsXML reads. The folder is created on
        ' the first save so that serialization has somewhere to write.
        Dim sMainFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        sMainFolder &= "\ObraVia\MLB-API"
        If Not Directory.Exists(sMainFolder) Then
            Directory.CreateDirectory(sMainFolder)
        End If

        sMainFolder &= "\MLBAPI_Export_Settings.xml"
        ' The result of SerializeXmlData is not checked. A failed write is only logged, and the
        ' reset below still runs.
        SerializeXmlData(sMainFolder, mySettings)

        Call ClearOldGame()
    End Sub

    ''' <summary>
    ''' Deletes headshots more than seven days old, then replaces ExportCLS with a new clsGame. Any
    ''' data gathered for the previous game is dropped from the exports.
    ''' </summary>
    Private Sub ClearOldGame()
        ' Clear Old Headshots

        Call CleanOldHeadshots()
        AddMessageToLog("Clearing all Classes..")
        ExportCLS = New clsGame

    End Sub

    ''' <summary>
    ''' Sets the label from the timer's real state when the form first appears. The label texts must
    ''' match those set in btnToggleTimer_Click.
    ''' </summary>
    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        If tmrReadStats.Enabled Then
            lblTimerState.Text = "Running"
        Else
            lblTimerState.Text = "Stopped"
        End If


    End Sub

    ''' <summary>
    ''' Loads settings from the file SaveSettingsXML writes and pushes each value into its text box.
    ''' If the file is missing, nothing happens and the current settings stay.
    ''' </summary>
    Private Sub ReadSettingsXML()

        Dim sMainFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        sMainFolder &= "\ObraVia\MLB-API\MLBAPI_Export_Settings.xml"
        If File.Exists(sMainFolder) Then
            ' cls is replaced by the deserialized object, or set to Nothing in the catch. That
            ' lets the check below tell a good load from a failed one.
            Dim cls As New clsSettings
            Try
                'create an instance of the XmlSerializer class  
                Dim s As New XmlSerializer(cls.GetType)
                'create a new stream and load our settings file into it.
                Using reader As New StreamReader(sMainFolder)
                    'Retrieve our settings collection.

                    cls = CType(s.Deserialize(reader), clsSettings)
                    'Close up our reader.

                    reader.Close()
                    reader.Dispose()
                End Using
            Catch ex As Exception
                cls = Nothing
                If ex.Message Is Nothing Then
                    AddMessageToLog("Settings Load Error", True)
                Else
                    AddMessageToLog("Settings Load Error", True)
                    AddMessageToLog(ex.Message.ToString, True)
                End If

            End Try

            ' After a failed load cls is Nothing, so mySettings and the text boxes keep what they
            ' held.
            If cls IsNot Nothing Then
                ' Replaces mySettings wholesale, so any member missing from the file takes
                ' clsSettings' default value.
                mySettings = cls
                AddMessageToLog("Settings Loaded")

                txtGamePk.Text = mySettings.GamePk
                txtSportID.Text = mySettings.SportID
                txtTeamID.Text = mySettings.TeamID

                txtOTS_League_ID_1.Text = mySettings.OTS_LeagueID_1
                txtOTS_League_ID_2.Text = mySettings.OTS_LeagueID_2
                txtOTS_League_ID_3.Text = mySettings.OTS_LeagueID_3
                txtOTS_League_ID_4.Text = mySettings.OTS_LeagueID_4
                txtOTS_Team_ID_1.Text = mySettings.OTS_TeamID_1
                txtOTS_Team_ID_2.Text = mySettings.OTS_TeamID_2
                txtOTS_Team_ID_3.Text = mySettings.OTS_TeamID_3
                txtOTS_Team_ID_4.Text = mySettings.OTS_TeamID_4
            End If
        End If

    End Sub
    ''' <summary>
    ''' Sends every .jpg in the export folder whose last write time is more than seven days before
    ''' now to the Recycle Bin. This includes pitcher.jpg if it has not been rewritten in that time.
    ''' </summary>
    Private Sub CleanOldHeadshots()
        If Directory.Exists(mySettings.ExportFolder) Then
            ' This path is a directory
            Dim sJpgFiles As String() = Directory.GetFiles(mySettings.ExportFolder, "*.jpg")
            ' The extension is checked again because Directory.GetFiles with a three-letter
            ' pattern such as *.jpg also matches longer extensions that start with jpg.
            For Each filename In sJpgFiles
                Dim myFileData As New FileInfo(filename)
                If myFileData.Extension.Trim.ToLower = ".jpg" Then
                    Dim myFileTime As DateTime = File.GetLastWriteTime(filename)
                    Dim fileTimeSpan As New TimeSpan(myFileTime.Ticks)
                    Dim nowTimeSpan As New TimeSpan(Now.Ticks)
                    Dim difference As TimeSpan = nowTimeSpan.Subtract(fileTimeSpan)

                    ' Ages are compared in whole-day fractions. A file written 8 days ago
                    ' (TotalDays about 8) is removed, while one exactly 7 days old (TotalDays = 7)
                    ' is kept.
                    If difference.TotalDays > 7 Then
                        AddMessageToLog("Clearing Old Headshot [" + filename + "]")
                        My.Computer.FileSystem.DeleteFile(filename,
                            Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                            Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Downloads sSRC into sDirectory\sFileName and reports success only when the file then exists
    ''' with a length above zero. It creates the directory if needed and logs the download error if
    ''' one occurs.
    ''' </summary>
    Private Function DownloadImageFromURL(ByVal sSRC As String, ByVal sDirectory As String, ByVal sFileName As String) As Boolean
        Dim bFailed As Boolean

        ' A blank source URL or directory returns False at once, without logging and without
        ' creating anything.
        If String.IsNullOrEmpty(sSRC) Or String.IsNullOrEmpty(sDirectory) Then
            Return False
        End If

        AddMessageToLog("Download Image From " & sSRC)

        Dim client As System.Net.WebClient = New System.Net.WebClient
        bFailed = False

        Dim file As New System.IO.DirectoryInfo(sDirectory)
        If Not file.Exists Then
            System.IO.Directory.CreateDirectory(sDirectory)
        End If

        ' Adds a trailing backslash so that the concatenated path names a file inside the
        ' directory.
        If Not sDirectory.EndsWith("\") Then
            sDirectory += "\"
        End If

        Dim ErrorMessage As String = String.Empty
        Try
            ' DownloadFile overwrites any existing file of that name, so an earlier image for the
            ' same ID is replaced.
            client.DownloadFile(sSRC, sDirectory & sFileName)
        Catch excpt As Exception
            bFailed = True

            If excpt IsNot Nothing AndAlso excpt.Message IsNot Nothing Then
                ErrorMessage = excpt.Message
            End If

            If String.IsNullOrEmpty(ErrorMessage) Then
                ErrorMessage = "Error downloading image"
            End If
        End Try

        If Not bFailed Then
            Dim finfo As System.IO.FileInfo = Nothing

            Try
                finfo = New System.IO.FileInfo(sDirectory & sFileName)
            Catch ex As Exception
                bFailed = True
            End Try

            If Not bFailed Then
                ' An empty file left by the download still yields False, so callers fall back to
                ' their next source.
                If finfo.Exists And finfo.Length > 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            ' Falls back to a fixed text when the exception message is empty, so every failed
            ' download writes an ERROR line.
            If Not String.IsNullOrEmpty(ErrorMessage) Then
                AddMessageToLog(ErrorMessage, True)
            End If

            Return False
        End If

    End Function

    ''' <summary>
    ''' Adds a time-stamped NOTE or ERROR line to the log list box and selects it so the list
    ''' scrolls to the newest entry. While the form is minimized, an error shows a two-second tray
    ''' balloon.
    ''' </summary>
    Sub AddMessageToLog(ByVal sMSG As String, Optional bError As Boolean = False)
        ' Bounds memory use: once the list holds more than 5000 lines it is emptied completely
        ' before the new line is added.
        If lbx_Logs.Items.Count > 5000 Then
            lbx_Logs.Items.Clear()
        End If

        Dim sErrorTXT As String = "NOTE"
        If bError Then
            sErrorTXT = "ERROR"
        End If
        If bError Then
            If Me.WindowState = FormWindowState.Minimized Then
                niTrayIcon.BalloonTipText = "Error Reading API - Please resolve."
                niTrayIcon.BalloonTipTitle = "Read Error"
                niTrayIcon.ShowBalloonTip(2000)
            End If

        Else
            ' A normal message while minimized blanks the balloon texts, so no earlier error text
            ' is shown again later.
            If Me.WindowState = FormWindowState.Minimized Then
                niTrayIcon.BalloonTipText = ""
                niTrayIcon.BalloonTipTitle = ""
            End If
        End If

        lbx_Logs.Items.Add(Now.ToLongTimeString & "> [" + sErrorTXT + "] " + sMSG)
        lbx_Logs.SelectedIndex = lbx_Logs.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Turns "Last, First" or "First Last" into "First Last" in title case, written back through
    ''' sName. The parts also go to sLastName and sFirstName. For example, "SMITH, JOHN" gives sName
    ''' "John Smith", sLastName "Smith" and sFirstName "John".
    ''' </summary>
    Public Sub SplitFullNameIntoFirstLast(ByRef sName As String, Optional ByRef sLastName As String = "", Optional ByRef sFirstName As String = "")
        If sName IsNot Nothing = True Then
            If sName.Trim <> "" Then
                ' Splits only at the first comma, and both pieces are trimmed. For example, "DE LA
                ' CRUZ, JUAN CARLOS" gives last "De La Cruz" and first "Juan Carlos".
                If sName.Contains(", ") Then
                    Dim sNames() As String = sName.Split(New Char() {","c}, 2)
                    If sNames IsNot Nothing Then
                        If sNames.Length >= 2 Then
                            If sNames(0) IsNot Nothing And sNames(1) IsNot Nothing Then
                                Dim sLoc_First As String = ""
                                Dim sLoc_Last As String = ""

                                ' since we're preserving a properly cased last name
                                sLoc_Last = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sNames(0).ToLower.Trim)
                                sLoc_First = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sNames(1).ToLower.Trim)

                                ' A last name with an apostrophe or backtick has its pieces
                                ' title-cased separately. For example, "o'neil" becomes "O'Neil".
                                ' Only the first two pieces are kept, and a backtick comes back as
                                ' an apostrophe.
                                If sLoc_Last.Contains("'") Or sLoc_Last.Contains("`") Then
                                    Dim sLastSplitName() As String = Nothing
                                    If sLoc_Last.Contains("'") Then
                                        sLastSplitName = sLoc_Last.Split("'")
                                    End If

                                    ' When both marks are present, the backtick split replaces the
                                    ' apostrophe split.
                                    If sLoc_Last.Contains("`") Then
                                        sLastSplitName = sLoc_Last.Split("`")
                                    End If

                                    If sLastSplitName IsNot Nothing Then
                                        If sLastSplitName.Length >= 2 Then
                                            Dim sFirstPartName As String = ""
                                            Dim sLastPartName As String = ""
                                            sFirstPartName = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sLastSplitName(0).ToLower.Trim)
                                            sLastPartName = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sLastSplitName(1).ToLower.Trim)

                                            ' rebuild the last name.
                                            sLoc_Last = sFirstPartName & "'" & sLastPartName
                                        End If
                                    End If

                                End If

                                sName = sLoc_First & " " & sLoc_Last
                                sLastName = sLoc_Last
                                sFirstName = sLoc_First
                                Exit Sub
                            End If
                        End If
                    End If
                ElseIf sName.Contains(",") Then
                    ' A comma with no space after it: the trimmed pieces give the same result as
                    ' the branch above, so "SMITH,JOHN" also gives "John Smith".
                    Dim sNames() As String = sName.Split(New Char() {","c}, 2)
                    If sNames IsNot Nothing Then
                        If sNames.Length >= 2 Then
                            If sNames(0) IsNot Nothing And sNames(1) IsNot Nothing Then
                                Dim sLoc_First As String = ""
                                Dim sLoc_Last As String = ""

                                ' since we're preserving a properly cased last name
                                sLoc_Last = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sNames(0).ToLower.Trim)
                                sLoc_First = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sNames(1).ToLower.Trim)

                                If sLoc_Last.Contains("'") Or sLoc_Last.Contains("`") Then
                                    Dim sLastSplitName() As String = Nothing
                                    If sLoc_Last.Contains("'") Then
                                        sLastSplitName = sLoc_Last.Split("'")
                                    End If

                                    If sLoc_Last.Contains("`") Then
                                        sLastSplitName = sLoc_Last.Split("`")
                                    End If

                                    If sLastSplitName IsNot Nothing Then
                                        If sLastSplitName.Length >= 2 Then
                                            Dim sFirstPartName As String = ""
                                            Dim sLastPartName As String = ""
                                            sFirstPartName = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sLastSplitName(0).ToLower.Trim)
                                            sLastPartName = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sLastSplitName(1).ToLower.Trim)

                                            ' rebuild the last name.
                                            sLoc_Last = sFirstPartName & "'" & sLastPartName
                                        End If
                                    End If
                                End If
                                sName = sLoc_First & " " & sLoc_Last
                                sLastName = sLoc_Last
                                sFirstName = sLoc_First
                                Exit Sub

                            End If
                        End If
                    End If


                ElseIf sName IsNot Nothing = True Then
                    If sName.Trim <> "" Then

                        ' Handle if the name doesn't use a COMMA
                        If sName.Contains(" ") Then
                            ' Without a comma, the text before the first space is taken as the
                            ' first name and everything after it as the last name. For example,
                            ' "mary ann jones" gives first "Mary" and last "Ann Jones".
                            Dim sNames() As String = sName.Split(New Char() {" "c}, 2)

                            If sNames IsNot Nothing Then
                                If sNames.Length >= 2 Then
                                    If sNames(0) IsNot Nothing And sNames(1) IsNot Nothing Then
                                        Dim sLoc_First As String = ""
                                        Dim sLoc_Last As String = ""

                                        ' since we're preserving a properly cased last name
                                        sLoc_Last = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sNames(1).ToLower.Trim)
                                        ' Here the pieces are in the opposite order from the comma
                                        ' branches: index 0 is the first name.
                                        sLoc_First = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sNames(0).ToLower.Trim)

                                        If sLoc_Last.Contains("'") Or sLoc_Last.Contains("`") Then
                                            Dim sLastSplitName() As String = Nothing
                                            If sLoc_Last.Contains("'") Then
                                                sLastSplitName = sLoc_Last.Split("'")
                                            End If

                                            If sLoc_Last.Contains("`") Then
                                                sLastSplitName = sLoc_Last.Split("`")
                                            End If

                                            If sLastSplitName IsNot Nothing Then
                                                If sLastSplitName.Length >= 2 Then
                                                    Dim sFirstPartName As String = ""
                                                    Dim sLastPartName As String = ""
                                                    sFirstPartName = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sLastSplitName(0).ToLower.Trim)
                                                    sLastPartName = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sLastSplitName(1).ToLower.Trim)

                                                    ' rebuild the last name.
                                                    sLoc_Last = sFirstPartName & "'" & sLastPartName
                                                End If
                                            End If
                                        End If
                                        sName = sLoc_First & " " & sLoc_Last
                                        sLastName = sLoc_Last
                                        sFirstName = sLoc_First
                                        Exit Sub
                                    End If
                                End If
                            End If
                        Else
                            ' A single word is only title-cased into sName. sLastName and
                            ' sFirstName keep whatever the caller passed in.
                            sName = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sName.ToLower.Trim)
                        End If

                    End If

                End If
            End If
        End If
    End Sub

#End Region


    Private Sub btnClearLog_Click(sender As Object, e As EventArgs) Handles btnClearLog.Click
        lbx_Logs.Items.Clear()

    End Sub

    ''' <summary>
    ''' Flips the read timer and updates the label to match, using the same texts as frmMain_Shown.
    ''' </summary>
    Private Sub btnToggleTimer_Click(sender As Object, e As EventArgs) Handles btnToggleTimer.Click
        If tmrReadStats.Enabled Then
            tmrReadStats.Stop()
            tmrReadStats.Enabled = False
            lblTimerState.Text = "Stopped"
        Else
            tmrReadStats.Enabled = True
            tmrReadStats.Start()
            lblTimerState.Text = "Running"
        End If
        Refresh()


    End Sub

    ''' <summary>
    ''' Opens the export folder in the shell only when it is set and exists, so a blank or deleted
    ''' folder does nothing.
    ''' </summary>
    Private Sub btnOpenOutputDir_Click(sender As Object, e As EventArgs) Handles btnOpenOutputDir.Click
        If mySettings.ExportFolder.Trim <> "" Then
            If Directory.Exists(mySettings.ExportFolder) Then
                Process.Start(mySettings.ExportFolder)
            End If
        End If


    End Sub
    ''' <summary>
    ''' Shows a fixed reference list of league ID numbers for filling in the out-of-town league
    ''' boxes.
    ''' </summary>
    Private Sub btnLeagueCodeHelp_Click(sender As Object, e As EventArgs) Handles btnLeagueCodeHelp.Click
        MsgBox("1 - MLB" + vbCrLf +
        "11 - AAA" + vbCrLf +
        "12 - AA" + vbCrLf +
        "13 - A Advanced" + vbCrLf +
        "14 - A" + vbCrLf +
        "15 - Short Season A" + vbCrLf +
        "16 - Rookie" + vbCrLf +
        "17 - International (Latin America)" + vbCrLf +
        "22 - College" + vbCrLf +
        "23 - Atlantic League", vbOKOnly, "League IDs")

    End Sub

    ''' <summary>
    ''' The past-game date picker can be edited only while the checkbox is ticked.
    ''' </summary>
    Private Sub chkUsePastGame_CheckedChanged(sender As Object, e As EventArgs) Handles chkUsePastGame.CheckedChanged
        dtpPastGame.Enabled = chkUsePastGame.Checked
    End Sub

    Private Sub gbox_logs_Enter(sender As Object, e As EventArgs) Handles gbox_logs.Enter

    End Sub


    ''' <summary>
    ''' Method to Seralize XML file using XmlWriter
    ''' </summary>
    Public Function SerializeXmlData(ByVal xmlPath As String, ByVal cls As Object) As Boolean

        ' Writes any object as indented XML to xmlPath, overwriting an existing file, and returns
        ' True only when serialization finished. If the serializer cannot be built for the
        ' object's type, it returns False without a log line. A failed write logs an ERROR naming
        ' the path.
        Dim sr As XmlSerializer = Nothing
        Dim bErrorInFile As Boolean = False
        Dim bSucceeded As Boolean = False

        Try
            ' create XmlSerializer instance
            sr = New XmlSerializer(cls.GetType)
        Catch ex As Exception
            bErrorInFile = True
        End Try

        ' check if serialization is created successfully
        If Not bErrorInFile AndAlso Not sr Is Nothing Then
            ' Indenting makes the exported files readable by hand. It does not change how they
            ' deserialize.
            Dim st As XmlWriterSettings = New XmlWriterSettings
            st.Indent = True

            Try

                Using w As XmlWriter = XmlWriter.Create(xmlPath, st)
                    With sr
                        ' serialize object to XML file
                        .Serialize(w, cls)
                        w.Flush()
                        w.Close()
                        bSucceeded = True
                    End With
                End Using

            Catch ex As Exception
                AddMessageToLog("Save XML Failed [" & xmlPath & "]", True)
            End Try
        End If

        ' After a failure partway through a write, the file at xmlPath may already have been
        ' truncated or partly written.
        Return bSucceeded

    End Function

    Private Sub btnCopyLogMSG_Click(sender As Object, e As EventArgs) Handles btnCopyLogMSG.Click
        ' SelectedIndex is -1 when nothing is selected, and then the clipboard is left untouched.
        If lbx_Logs.SelectedIndex >= 0 Then
            Clipboard.SetText(lbx_Logs.Items(lbx_Logs.SelectedIndex))
        End If
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The base Dispose runs in Finally, so the form is disposed even if disposing the
        ' components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
