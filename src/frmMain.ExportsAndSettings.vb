' Fetches player headshots and JSON over HTTP, writes the current game object out as indented XML
' files, loads and saves the user's settings, and keeps an on-screen log. Each export serializes
' one part of ExportCLS to its own file in the export folder through SerializeXmlData.
' SerializeXmlData writes a .tmp file first and then moves it over the target, retrying while the
' target is locked. Settings travel between the text boxes, the mySettings object and one XML file
' under the local application data folder, and saving them also clears the current game and old
' headshots. AddMessageToLog is the shared sink for status and errors, and it can be called from
' background threads as well as the UI thread.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Web Related"

    ''' <summary>
    ''' Downloads the player's image into the export folder as "&lt;id&gt;.jpg" and copies it over
    ''' pitcher.jpg. It tries the headshot URL first and the generic URL only if that fails. sRetURL
    ''' receives whichever URL succeeded, even if the copy afterwards fails.
    ''' sLastDownloadedPitcherID gates repeats: a call whose trimmed ID equals the last completed
    ''' one does nothing at all.
    ''' </summary>
    Private Sub DownloadCurrentPitcherImage(ByVal sPlayerID As String, Optional ByRef sRetURL As String = "")

        'It's possible that the current pitcher didn't change from last time, so don't spam the mlb website with downloads
        If (sPlayerID.Trim() <> "" And sLastDownloadedPitcherID.Trim() <> sPlayerID.Trim()) Then
            Me.AddMessageToLog("Download Headshot for playerID " & sPlayerID)

            'Create full filepath for character portrait
            Dim sFileName As String = sPlayerID.Trim() & ".jpg"
            ' The folder and file name are joined by plain concatenation, so ExportFolder must
            ' already end with a separator; the copy source below relies on the same thing, while
            ' DownloadImageFromURL adds its own backslash.
            Dim sCurrentPitcherFilePath As String = mySettings.ExportFolder & "pitcher.jpg"
            Dim sPlayerHeadshot As String = "https://securea.mlb.com/mlb/images/players/head_shot/" & sPlayerID.Trim() & ".jpg"
            Dim sPlayerGenericMILB As String = "http://www.milb.com/images/" & sPlayerID.Trim() & "/generic/180x270/" & sPlayerID.Trim() & ".jpg"

            ' For example, ID 123456 downloads to ExportFolder\123456.jpg and, on success, is
            ' copied over pitcher.jpg, replacing the previous pitcher's image.
            If (DownloadImageFromURL(sPlayerHeadshot, mySettings.ExportFolder, sFileName)) Then
                Me.AddMessageToLog("Download Complete")
                sRetURL = sPlayerHeadshot

                'Copy file to Current Pitcher Filepath for OBS Access
                Try
                    ' On a failed copy the pitcher is not marked as done, so the next call tries
                    ' again.
                    File.Copy((mySettings.ExportFolder & sFileName), sCurrentPitcherFilePath, True)

                Catch ex As Exception
                    Exit Sub
                End Try

                'Mark this pitcher as done already
                sLastDownloadedPitcherID = sPlayerID

            ElseIf (DownloadImageFromURL(sPlayerGenericMILB, mySettings.ExportFolder, sFileName)) Then
                Me.AddMessageToLog("Download Complete")
                sRetURL = sPlayerGenericMILB

                'Copy file to Current Pitcher Filepath for OBS Access
                Try
                    ' This is the same overwrite copy as in the first branch, and a failure here
                    ' again leaves the ID unmarked.
                    File.Copy((mySettings.ExportFolder & sFileName), sCurrentPitcherFilePath, True)

                Catch ex As Exception
                    Exit Sub
                End Try

                'Mark this pitcher as done already
                sLastDownloadedPitcherID = sPlayerID

            Else
                ' Neither URL produced a non-empty file, so the ID is not recorded and the next
                ' call for this player downloads again.
                Me.AddMessageToLog("Download Failed", True)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Performs a GET on sURL and puts the whole response body in sRetJSON. It returns True only
    ''' when no exception occurred and the body is not blank. On any failure sRetJSON keeps whatever
    ''' the caller passed in, and a blank URL returns False without making a request.
    ''' </summary>
    Private Function GetJSON(ByVal sURL As String, ByRef sRetJSON As String) As Boolean

        If (sURL.Trim() <> "") Then
            Dim bError As Boolean = False

            Try
                ' This sets TLS 1.2 on the process-wide ServicePointManager, so it applies to
                ' every later request made through it in this process, not only this one.
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

                Dim request As HttpWebRequest = DirectCast(WebRequest.Create(sURL), HttpWebRequest)

                ' Set the Method property of the request to GET.
                request.Method = "GET"
                ' Both the wait for the response and each stream read give up after 5 seconds;
                ' that surfaces as an exception and a False result.
                request.Timeout = 5000
                request.ReadWriteTimeout = 5000

                ' The inner Try catches request and read failures, and the outer one catches
                ' failures while creating the request, such as a malformed URL.
                Try
                    ' Get the response that the server has sent back.
                    Dim response As WebResponse = request.GetResponse()

                    ' Display the status.

                    Console.WriteLine(DirectCast(response, HttpWebResponse).StatusDescription)

                    ' Get the stream containing the content returned by the server.
                    Dim dataStream As Stream = response.GetResponseStream()
                    ' Open the stream using a StreamReader for easy access.
                    Dim reader As New StreamReader(dataStream)
                    ' Read the content.
                    Dim responseFromServer As String = reader.ReadToEnd()
                    reader.Close()
                    reader.Dispose()

                    ' Clean up the streams.
                    dataStream.Close()
                    dataStream = Nothing
                    response.Close()
                    request = Nothing

                    ' sRetJSON is assigned only after the full body has been read, so a failure
                    ' partway through leaves it unchanged.
                    sRetJSON = responseFromServer

                Catch ex As Exception
                    bError = True
                Finally
                    ' Runs after every attempt, successful or not, and forces a full garbage
                    ' collection each time.
                    GC.Collect()
                End Try

            Catch ex As Exception
                bError = True
            End Try

            If Not (bError) Then
                ' A whitespace-only body counts as a failure, so True always means sRetJSON holds
                ' non-blank text.
                If (sRetJSON.Trim() <> "") Then
                    GetJSON = True
                Else
                    GetJSON = False
                End If
            Else
                GetJSON = False
            End If

        Else
            GetJSON = False
        End If

    End Function

#End Region

#Region " Exports"

    ''' <summary>
    ''' Writes the combined file first and then one file per section. Each call stands alone, so a
    ''' failed write is logged inside SerializeXmlData and the remaining exports still run.
    ''' </summary>
    Private Sub ExportGameXML()

        'Combined
        Me.ExportCombinedGameXML()
        'Current Batter
        Me.Export_CurrentBatter()
        'Current Pitcher
        Me.Export_CurrentPitcher()
        'Game Status
        Me.Export_GameStatus()
        'OTS
        Me.Export_OTS()
        'Home
        Me.Export_Home()
        'Guest
        Me.Export_Guest()

    End Sub

    Private Sub ExportCombinedGameXML()
        Me.AddMessageToLog("Export Combined XML")

        ' This document holds the whole of ExportCLS; each file written below holds just one
        ' property of the same object.
        Dim sPath As String = mySettings.ExportFolder & "MLBAPI_Export.xml"
        Me.SerializeXmlData(sPath, Me.ExportCLS)

    End Sub

    ''' <summary>
    ''' If a section property is Nothing, GetType fails inside SerializeXmlData and is logged as a
    ''' serializer ctor failure, and no file is written for that section.
    ''' </summary>
    Private Sub Export_CurrentBatter()
        Me.AddMessageToLog("Export Current Batter")

        Dim sPath As String = mySettings.ExportFolder & "MLBAPI_CurrentBatter.xml"
        Me.SerializeXmlData(sPath, Me.ExportCLS.CurrentBatter)

    End Sub

    Private Sub Export_CurrentPitcher()
        Me.AddMessageToLog("Export Current Pitcher")

        Dim sPath As String = mySettings.ExportFolder & "MLBAPI_CurrentPitcher.xml"
        Me.SerializeXmlData(sPath, Me.ExportCLS.CurrentPitcher)

    End Sub

    Private Sub Export_GameStatus()
        Me.AddMessageToLog("Export Game Status")

        Dim sPath As String = mySettings.ExportFolder & "MLBAPI_GameStatus.xml"
        Me.SerializeXmlData(sPath, Me.ExportCLS.GameStatus)

    End Sub

    Private Sub Export_OTS()
        Me.AddMessageToLog("Export Out of Town Games")

        Dim sPath As String = mySettings.ExportFolder & "MLBAPI_OutOfTown.xml"
        Me.SerializeXmlData(sPath, Me.ExportCLS.OutOfTownGames)

    End Sub

    Private Sub Export_Home()
        Me.AddMessageToLog("Export Home Team")

        Dim sPath As String = mySettings.ExportFolder & "MLBAPI_Home.xml"
        Me.SerializeXmlData(sPath, Me.ExportCLS.HomeTeam)

    End Sub

    Private Sub Export_Guest()
        Me.AddMessageToLog("Export Away Team")

        Dim sPath As String = mySettings.ExportFolder & "MLBAPI_Away.xml"
        Me.SerializeXmlData(sPath, Me.ExportCLS.GuestTeam)

    End Sub

#End Region

#Region " GUI and Settings Stuff"

    Private Sub btnFindID_Click(sender As Object, e As EventArgs) Handles btnFindID.Click
        'Find Team ID
        Me.FindTeamID()

    End Sub

    ''' <summary>
    ''' Opens the team picker modally and reads its sSportID and sTeamID after it closes. Both must
    ''' be non-empty for anything to change, so a dialog that returns either one empty leaves the
    ''' text boxes and settings as they were. The text boxes get the raw values, while the settings
    ''' get trimmed ones.
    ''' </summary>
    Private Sub FindTeamID()
        Dim sSportID As String = ""
        Dim sTeamID As String = ""

        Dim frmFind As New frmFindTeamID()
        frmFind.ShowDialog(Me)
        sSportID = frmFind.sSportID
        sTeamID = frmFind.sTeamID
        'Close and destroy Find Team form
        frmFind.Close()
        frmFind.Dispose()

        If (sSportID <> "" And sTeamID <> "") Then
            'Update text boxes
            Me.txtSportID.Text = sSportID
            Me.txtTeamID.Text = sTeamID

            'Store in Settings
            Me.mySettings.SportID = sSportID.Trim()
            Me.mySettings.TeamID = sTeamID.Trim()
        End If

    End Sub

    ''' <summary>
    ''' Passes the current team and sport text to the picker before showing it, then applies the
    ''' chosen game only when it is non-empty. The settings get the trimmed value, while the text
    ''' box shows it as returned.
    ''' </summary>
    Private Sub BtnGetGamePk_Click(sender As Object, e As EventArgs) Handles BtnGetGamePk.Click
        'Find GamePK
        Dim sGamePK As String = ""

        Dim frmFind As New frmFindGamePk()
        frmFind.sTeamID = txtTeamID.Text
        frmFind.sSportID = txtSportID.Text

        frmFind.ShowDialog(Me)
        sGamePK = frmFind.sSelectedGamePk

        ' An empty selection leaves txtGamePk and the settings unchanged; the dialog is closed and
        ' disposed afterwards in either case.
        If (sGamePK <> "") Then
            'Update text boxes
            Me.txtGamePk.Text = sGamePK

            'Store in Settings
            Me.mySettings.GamePk = sGamePK.Trim()
        End If

        'Close and destroy Find GamePk form
        frmFind.Close()
        frmFind.Dispose()

    End Sub

    Private Sub btnSaveSettings_Click(sender As Object, e As EventArgs) Handles btnSaveSettings.Click
        Me.SaveSettingsXML()

    End Sub

    ''' <summary>
    ''' Copies every text box into mySettings, writes the settings file and then resets the loaded
    ''' game. Only the three single IDs are trimmed; the out-of-town IDs are stored exactly as
    ''' typed. ClearOldGame runs whatever SerializeXmlData returns, so saving always discards the
    ''' current game data.
    ''' </summary>
    Private Sub SaveSettingsXML()
        'Fill Settings Info
        'Singles
        mySettings.GamePk = txtGamePk.Text.Trim()
        mySettings.SportID = txtSportID.Text.Trim()
        mySettings.TeamID = txtTeamID.Text.Trim()

        'OOT
        mySettings.OTS_LeagueID_1 = Me.txtOTS_League_ID_1.Text
        mySettings.OTS_LeagueID_2 = Me.txtOTS_League_ID_2.Text
        mySettings.OTS_LeagueID_3 = Me.txtOTS_League_ID_3.Text
        mySettings.OTS_LeagueID_4 = Me.txtOTS_League_ID_4.Text

        mySettings.OTS_TeamID_1 = Me.txtOTS_Team_ID_1.Text
        mySettings.OTS_TeamID_2 = Me.txtOTS_Team_ID_2.Text
        mySettings.OTS_TeamID_3 = Me.txtOTS_Team_ID_3.Text
        mySettings.OTS_TeamID_4 = Me.txtOTS_Team_ID_4.Text

        'Save Settings Data
        Dim xmlPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\MLB-API"
        ' Creates the settings folder on the first save; CreateDirectory also builds any missing
        ' parent folders.
        If Not (Directory.Exists(xmlPath)) Then
            Directory.CreateDirectory(xmlPath)
        End If
        xmlPath &= "\MLBAPI_Export_Settings.xml"

        ' Goes through the temp-file-and-move path, so the existing settings file is never written
        ' to directly.
        Me.SerializeXmlData(xmlPath, mySettings)

        'Clear old game and load new one
        Me.ClearOldGame()

    End Sub

    ''' <summary>
    ''' Old headshots are removed first. A fresh clsGame then replaces ExportCLS outright,
    ''' discarding all game data held in the old instance.
    ''' </summary>
    Private Sub ClearOldGame()

        'Delete any old headshot images
        Call CleanOldHeadshots()

        Me.AddMessageToLog("Clearing all Classes..")
        'Clear Class
        Me.ExportCLS = New clsGame()

    End Sub

    ''' <summary>
    ''' Sets the label from the timer's actual Enabled value at the moment the form first appears.
    ''' </summary>
    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        'MUST HAPPEN ON SHOWN

        'Set Timer State
        If (Me.tmrReadStats.Enabled) Then
            Me.lblTimerState.Text = "Running"
        Else
            Me.lblTimerState.Text = "Stopped"
        End If

    End Sub

    ''' <summary>
    ''' Reads the file that SaveSettingsXML writes. On success it replaces mySettings with the
    ''' loaded object and pushes its IDs into the text boxes. If the file is missing, nothing
    ''' changes. Values that have no text box, such as ExportFolder, also come from the file.
    ''' </summary>
    Private Sub ReadSettingsXML()
        Dim xmlPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\MLB-API\MLBAPI_Export_Settings.xml"

        'Load Settings Data
        If (File.Exists(xmlPath)) Then

            Dim cls As New clsSettings()

            Try
                ' The serializer is built from clsSettings, so the file must have the shape that
                ' SerializeXmlData produced for mySettings.
                Dim x As New System.Xml.Serialization.XmlSerializer(cls.GetType)
                Using objStreamReader As New System.IO.StreamReader(xmlPath)
                    ' If Deserialize throws, the reader is still closed and cls is set to Nothing
                    ' below, so mySettings and the text boxes keep what they held.
                    cls = x.Deserialize(objStreamReader)
                    objStreamReader.Close()
                    objStreamReader.Dispose()
                End Using
            Catch ex As Exception
                cls = Nothing
                ' Both branches log the same header, and the exception text is added as a second
                ' entry only when it is present.
                If (ex.Message IsNot Nothing) Then
                    Me.AddMessageToLog("Settings Load Error", True)
                    Me.AddMessageToLog(ex.Message, True)
                Else
                    Me.AddMessageToLog("Settings Load Error", True)
                End If
            End Try

            If (cls IsNot Nothing) Then
                'Save out to mySettings class
                mySettings = cls

                Me.AddMessageToLog("Settings Loaded")

                Me.txtGamePk.Text = mySettings.GamePk
                Me.txtSportID.Text = mySettings.SportID
                Me.txtTeamID.Text = mySettings.TeamID

                Me.txtOTS_League_ID_1.Text = mySettings.OTS_LeagueID_1
                Me.txtOTS_League_ID_2.Text = mySettings.OTS_LeagueID_2
                Me.txtOTS_League_ID_3.Text = mySettings.OTS_LeagueID_3
                Me.txtOTS_League_ID_4.Text = mySettings.OTS_LeagueID_4

                Me.txtOTS_Team_ID_1.Text = mySettings.OTS_TeamID_1
                Me.txtOTS_Team_ID_2.Text = mySettings.OTS_TeamID_2
                Me.txtOTS_Team_ID_3.Text = mySettings.OTS_TeamID_3
                Me.txtOTS_Team_ID_4.Text = mySettings.OTS_TeamID_4

            End If

        End If

    End Sub

    ''' <summary>
    ''' Sends .jpg files in the export folder to the Recycle Bin when their last write is more than
    ''' 7 days before now; pitcher.jpg is included once it is that old. If the export folder does
    ''' not exist, nothing happens.
    ''' </summary>
    Private Sub CleanOldHeadshots()
        'Delete Headshot Files that are over 7 days old

        'Get Export folder
        If (Directory.Exists(mySettings.ExportFolder)) Then
            ' The "*.jpg" search pattern can also match longer extensions that begin with jpg, so
            ' the exact-extension check below narrows the match to .jpg only.
            For Each sFile As String In Directory.GetFiles(mySettings.ExportFolder, "*.jpg")
                'Check File Extension => must be .jpg (case agnostic)
                Dim FI As New FileInfo(sFile)
                If (FI.Extension.Trim().ToLower() = ".jpg") Then

                    'Get Age in days
                    Dim dtFileTime As DateTime = File.GetLastWriteTime(sFile)
                    ' Both instants become tick spans and are subtracted. For example, a file last
                    ' written 8.5 days ago gives TotalDays 8.5 and is removed, while one exactly
                    ' 7.0 days old is kept.
                    Dim tSpanCreated As New TimeSpan(dtFileTime.Ticks)
                    Dim tNow As New TimeSpan(Now().Ticks)
                    Dim dtDiff As TimeSpan = tNow.Subtract(tSpanCreated)

                    If (dtDiff.TotalDays > 7) Then
                        'Old file
                        Me.AddMessageToLog("Clearing Old Headshot [" & sFile & "]")
                        ' With OnlyErrorDialogs, a failed delete is reported on screen as an error
                        ' dialog.
                        My.Computer.FileSystem.DeleteFile(sFile, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                    End If

                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Downloads an image from the specified URL.
    ''' </summary>
    ''' <param name="sSRC">The image SRC (source URL).</param>
    ''' <param name="sDirectory">The local directory to save the image.</param>
    ''' <param name="sFileName">File name to save the image as.</param>
    ''' <returns>True if successful, false if not.</returns>
    Private Function DownloadImageFromURL(sSRC As String, sDirectory As String, sFileName As String) As Boolean

        ' An empty source or directory returns False before any log entry or network access.
        If (String.IsNullOrEmpty(sSRC) Or String.IsNullOrEmpty(sDirectory)) Then
            DownloadImageFromURL = False
            Exit Function
        Else

            Me.AddMessageToLog("Download Image From " & sSRC)

            ' Create the web client object
            Dim wc As WebClient = New WebClient()
            Dim bError As Boolean = False

            With wc

                'check if the save directory exists, if not, create it
                Dim di As New DirectoryInfo(sDirectory)
                ' Creates the target folder, including any missing parents, before downloading.
                If Not di.Exists Then
                    Directory.CreateDirectory(sDirectory)
                End If

                'add a backslash at the end of the directory if it doesn't exist
                'this allow for cleaner code below...
                If Not sDirectory.EndsWith("\") Then sDirectory += "\"

                Dim errStr As String = String.Empty

                'Download file
                Try
                    ' DownloadFile overwrites an existing file of the same name, so a repeat
                    ' download for the same player replaces the cached image.
                    .DownloadFile(sSRC, sDirectory + sFileName)
                Catch ex As Exception
                    bError = True
                    'handle error here
                    If ex IsNot Nothing AndAlso ex.Message IsNot Nothing Then
                        errStr = ex.Message
                    End If
                    ' Makes sure that something is logged for a failed download even when the
                    ' exception carries no message.
                    If String.IsNullOrEmpty(errStr) Then
                        errStr = "Error downloading image"
                    End If

                End Try

                'If downloaded file sizeof > 0bytes, return true
                If Not (bError) Then

                    'Catch Errors
                    Dim fi As FileInfo = Nothing

                    Try
                        fi = New FileInfo(sDirectory + sFileName)
                    Catch ex As Exception
                        bError = True

                    End Try

                    If Not (bError) Then
                        ' Success requires the file to exist and hold at least one byte; a
                        ' zero-byte result returns False without a log entry.
                        If fi.Exists And fi.Length > 0 Then
                            DownloadImageFromURL = True
                        Else
                            DownloadImageFromURL = False
                        End If
                    Else
                        DownloadImageFromURL = False
                    End If


                Else
                    If Not String.IsNullOrEmpty(errStr) Then
                        'Add error msg
                        Me.AddMessageToLog(errStr, True)
                    End If
                    'Halt Error and return false
                    DownloadImageFromURL = False
                End If

            End With

        End If

    End Function


#End Region

#Region " Log Stuff"

    ''' <summary>
    ''' Off the UI thread, this queues itself again with BeginInvoke and returns at once, and it
    ''' drops the message if the form is being disposed. On the UI thread it formats the entry as
    ''' "time&gt; [NOTE|ERROR] message", appends it, and selects it so the list scrolls to the
    ''' newest entry.
    ''' </summary>
    Public Sub AddMessageToLog(ByVal sMSG As String, Optional bError As Boolean = False)
        If Me.InvokeRequired Then
            If Not IsDisposed AndAlso Not Disposing Then
                Me.BeginInvoke(Sub() Me.AddMessageToLog(sMSG, bError))
            End If
        Else
            ' When the list holds more than 5000 entries, it is emptied before the new one is
            ' added; for example, the 5002nd message lands in an empty list.
            If (Me.lbx_Logs.Items.Count > 5000) Then
                Me.lbx_Logs.Items.Clear()
            End If
            Dim sError As String = "NOTE"
            If (bError) Then sError = "ERROR"

            ' A balloon tip is shown only for errors while the form is minimized; a non-error
            ' message while minimized blanks the balloon's text and title.
            If (bError) Then
                If (Me.WindowState = FormWindowState.Minimized) Then
                    Me.niTrayIcon.BalloonTipText = "Error Reading API - Please resolve."
                    Me.niTrayIcon.BalloonTipTitle = "Read Error"
                    niTrayIcon.ShowBalloonTip(2000)
                End If
            Else
                If (Me.WindowState = FormWindowState.Minimized) Then
                    Me.niTrayIcon.BalloonTipText = ""
                    Me.niTrayIcon.BalloonTipTitle = ""
                End If
            End If

            'Add log entry
            lbx_Logs.Items.Add(Now().ToLongTimeString() & "> [" & sError & "] " & sMSG)
            Me.lbx_Logs.SelectedIndex = (Me.lbx_Logs.Items.Count - 1)

        End If

    End Sub

#End Region

#Region " Pitcher stuff"

    ''' <summary>
    ''' Rewrites a player name in place as "First Last" in title case and returns the parts through
    ''' sLastName and sFirstName. "Last, First", with or without a space after the comma, is split
    ''' at the first comma. "First Rest" is split at the first space, so "JUAN CARLOS ORTIZ" gives
    ''' first "Juan" and last "Carlos Ortiz". A single word is only title-cased and leaves the out
    ''' parameters untouched, and null or blank input changes nothing.
    ''' </summary>
    Public Sub SplitFullNameIntoFirstLast(ByRef sName As String, Optional ByRef sLastName As String = "", Optional ByRef sFirstName As String = "")

        If (sName Is Nothing) OrElse (sName.Trim() = "") Then Exit Sub

        ' For example, "ACUNA, RONALD" splits into "ACUNA" and " RONALD"; each is lowered, trimmed
        ' and title-cased, giving sName "Ronald Acuna".
        If (sName.Contains(", ")) Then
            Dim arrNames As String() = sName.Split(New Char() {","c}, 2)

            If (arrNames IsNot Nothing) AndAlso (arrNames.Length >= 2) AndAlso (arrNames(0) IsNot Nothing) And (arrNames(1) IsNot Nothing) Then
                Dim sLast As String = ""
                Dim sFirst As String = ""

                'Change case
                sLast = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(arrNames(0).ToLower().Trim())
                sFirst = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(arrNames(1).ToLower().Trim())

                'Special Fix for Si'Ani
                If (sLast.Contains("'") Or sLast.Contains("`")) Then
                    Dim arrLast As String() = Nothing
                    If (sLast.Contains("'")) Then
                        arrLast = sLast.Split("'")
                    End If

                    If (sLast.Contains("`")) Then
                        arrLast = sLast.Split("`")
                    End If

                    If (arrLast IsNot Nothing) AndAlso (arrLast.Length >= 2) Then
                        Dim sLast1 As String = ""
                        Dim sLast2 As String = ""
                        sLast1 = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(arrLast(0).ToLower().Trim())
                        sLast2 = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(arrLast(1).ToLower().Trim())
                        sLast = sLast1 & "'" & sLast2

                    End If

                End If

                sName = sFirst & " " & sLast

                sLastName = sLast
                sFirstName = sFirst
            End If

        ElseIf (sName.Contains(",")) Then

            ' Applies the same handling as the ", " branch to names written without a space after
            ' the comma, so "ACUNA,RONALD" also yields "Ronald Acuna".
            Dim arrNames As String() = sName.Split(New Char() {","c}, 2)

            If (arrNames IsNot Nothing) AndAlso (arrNames.Length >= 2) AndAlso (arrNames(0) IsNot Nothing) And (arrNames(1) IsNot Nothing) Then
                Dim sLast As String = ""
                Dim sFirst As String = ""

                'Change case
                sLast = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(arrNames(0).ToLower().Trim())
                sFirst = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(arrNames(1).ToLower().Trim())

                'Special Fix for Si'Ani
                If (sLast.Contains("'") Or sLast.Contains("`")) Then
                    Dim arrLast As String() = Nothing
                    If (sLast.Contains("'")) Then
                        arrLast = sLast.Split("'")
                    End If

                    If (sLast.Contains("`")) Then
                        arrLast = sLast.Split("`")
                    End If

                    If (arrLast IsNot Nothing) AndAlso (arrLast.Length >= 2) Then
                        Dim sLast1 As String = ""
                        Dim sLast2 As String = ""
                        sLast1 = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(arrLast(0).ToLower().Trim())
                        sLast2 = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(arrLast(1).ToLower().Trim())
                        sLast = sLast1 & "'" & sLast2

                    End If

                End If

                sName = sFirst & " " & sLast

                sLastName = sLast
                sFirstName = sFirst
            End If

        ElseIf (sName IsNot Nothing) AndAlso (sName.Trim() <> "") Then

            ' if the player has 2 names like Ronald Acuna
            If (sName.Contains(" ")) Then
                ' In this form the first word is the first name and everything after the first
                ' space is the last name.
                Dim arrNames As String() = sName.Split(New Char() {" "c}, 2)

                If (arrNames IsNot Nothing) AndAlso (arrNames.Length >= 2) AndAlso (arrNames(0) IsNot Nothing) And (arrNames(1) IsNot Nothing) Then
                    Dim sLast As String = ""
                    Dim sFirst As String = ""

                    'Change case
                    sLast = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(arrNames(1).ToLower().Trim())
                    sFirst = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(arrNames(0).ToLower().Trim())

                    'Special Fix for Si'Ani
                    If (sLast.Contains("'") Or sLast.Contains("`")) Then
                        Dim arrLast As String() = Nothing
                        If (sLast.Contains("'")) Then
                            arrLast = sLast.Split("'")
                        End If

                        If (sLast.Contains("`")) Then
                            arrLast = sLast.Split("`")
                        End If

                        If (arrLast IsNot Nothing) AndAlso (arrLast.Length >= 2) Then
                            Dim sLast1 As String = ""
                            Dim sLast2 As String = ""
                            sLast1 = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(arrLast(0).ToLower().Trim())
                            sLast2 = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(arrLast(1).ToLower().Trim())
                            ' Here too a backtick comes back as an apostrophe.
                            sLast = sLast1 & "'" & sLast2

                        End If

                    End If

                    sName = sFirst & " " & sLast

                    sLastName = sLast
                    sFirstName = sFirst
                End If


            Else
                'Single Name
                sName = Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase(sName.ToLower().Trim())
            End If
        End If


    End Sub

#End Region

#Region " Layout Control Events"

    Private Sub btnClearLog_Click(sender As Object, e As EventArgs) Handles btnClearLog.Click
        'Clear Custom Log
        Me.lbx_Logs.Items.Clear()

    End Sub

    ''' <summary>
    ''' Refuses to toggle while bgwReadStats is running, so the timer changes state only between
    ''' runs, and the label is updated to match each change.
    ''' </summary>
    Private Sub btnToggleTimer_Click(sender As Object, e As EventArgs) Handles btnToggleTimer.Click
        'Don't allow timer to stop while processing
        If (Me.bgwReadStats.IsBusy) Then
            Me.AddMessageToLog("Cannot toggle timer while processing")
            Exit Sub
        End If

        If (Me.tmrReadStats.Enabled) Then
            Me.tmrReadStats.Stop()
            Me.tmrReadStats.Enabled = False
            Me.lblTimerState.Text = "Stopped"
        Else
            Me.tmrReadStats.Enabled = True
            Me.tmrReadStats.Start()
            Me.lblTimerState.Text = "Running"
        End If

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Opens the export folder in the shell only when the setting is non-blank and the folder
    ''' exists.
    ''' </summary>
    Private Sub btnOpenOutputDir_Click(sender As Object, e As EventArgs) Handles btnOpenOutputDir.Click

        If (Me.mySettings.ExportFolder.Trim() <> "") Then
            If (Directory.Exists(Me.mySettings.ExportFolder)) Then
                Process.Start(Me.mySettings.ExportFolder)
            End If
        End If

    End Sub

    Private Sub btnLeagueCodeHelp_Click(sender As Object, e As EventArgs) Handles btnLeagueCodeHelp.Click
        MsgBox("1 - MLB" & vbCrLf & "11 - AAA" & vbCrLf & "12 - AA" & vbCrLf & "13 - A Advanced" & vbCrLf & "14 - A" _
               & vbCrLf & "15 - Short Season A" & vbCrLf & "16 - Rookie" & vbCrLf & "17 - International (Latin America)" _
               & vbCrLf & "22 - College" & vbCrLf & "23 - Atlantic League", vbOKOnly, "League IDs")

    End Sub

    ''' <summary>
    ''' The past-game date picker can be used only while the checkbox is ticked.
    ''' </summary>
    Private Sub chkUsePastGame_CheckedChanged(sender As Object, e As EventArgs) Handles chkUsePastGame.CheckedChanged
        Me.dtpPastGame.Enabled = chkUsePastGame.Checked

    End Sub

    Private Sub gbox_logs_Enter(sender As Object, e As EventArgs) Handles gbox_logs.Enter

    End Sub

#End Region

    ''' <summary>
    ''' Serializes cls by its runtime type into xmlPath &amp; ".tmp" and then moves that file over
    ''' xmlPath; for example, "...\MLBAPI_Home.xml" is first written as "...\MLBAPI_Home.xml.tmp".
    ''' Any failed step is logged and returns False, and the temp file is deleted. A Nothing cls
    ''' fails at GetType and is reported as a serializer ctor failure.
    ''' </summary>
    Public Function SerializeXmlData(ByVal xmlPath As String, ByVal cls As Object) As Boolean

        Dim xmlSerial As Xml.Serialization.XmlSerializer = Nothing
        Dim XMLSettings As Xml.XmlWriterSettings
        Dim sTmpPath As String

        Try
            xmlSerial = New Xml.Serialization.XmlSerializer(cls.GetType)
        Catch ex As Exception
            AddMessageToLog("Save XML Failed - serializer ctor [" & xmlPath & "]", True)
            Return False
        End Try

        If xmlSerial Is Nothing Then Return False

        XMLSettings = New Xml.XmlWriterSettings()
        XMLSettings.Indent = True

        ' Write to temp file first, then publish atomically.
        sTmpPath = xmlPath & ".tmp"

        Try
            ' Using closes the writer even if Serialize throws, which lets the catch delete the
            ' temp file.
            Using XMLWriter = Xml.XmlWriter.Create(sTmpPath, XMLSettings)
                xmlSerial.Serialize(XMLWriter, cls)
                XMLWriter.Flush()
                XMLWriter.Close()
            End Using
        Catch ex As Exception
            AddMessageToLog("Save XML Failed - serialize [" & xmlPath & "]", True)
            TryDeleteFile(sTmpPath)
            Return False
        End Try

        ' Publish the temp file over the real file using the
        ' atomic replace API, with retries if OBS is reading the file.
        If PublishWithRetry(sTmpPath, xmlPath) Then
            Return True
        Else
            ' On a failed publish the temp file is removed so it does not linger beside the
            ' target.
            TryDeleteFile(sTmpPath)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Tries to move tmpPath over xmlPath up to 4 times, and a success returns at once. An error
    ''' outside the transient list fails immediately and logs its Win32 code. A transient error
    ''' sleeps and retries, and is logged only when all four attempts fail. A success after a retry
    ''' is logged as a note with the attempt number.
    ''' </summary>
    Private Function PublishWithRetry(ByVal tmpPath As String, ByVal xmlPath As String) As Boolean

        Const nMaxTries As Integer = 4
        Const nTotalLockoutMSecs As Integer = 1000 'approx. 1 second

        Dim nSleepTime As Integer = (nTotalLockoutMSecs \ 40) ' use 1/40 of the total time (about 25 msecs)
        Dim nTry As Integer = 1

        Do
            ' MOVEFILE_REPLACE_EXISTING lets the move overwrite an existing target; without it,
            ' every publish after the first would fail.
            If MoveFileExW(tmpPath, xmlPath, MOVEFILE_REPLACE_EXISTING) Then

                If (nTry > 1) Then
                    'Error resolved after a retry happened
                    AddMessageToLog("Publish XML succeeded on attempt " & nTry & " [" & xmlPath & "]")
                End If

                Return True

            End If

            ' The error code is read right after the failed move, before any other call can
            ' overwrite the last-error value.
            Dim nWin32Err As Integer = Marshal.GetLastWin32Error()

            ' Only retry for the transient lock family.
            If Not IsTransientFileError(nWin32Err) Then
                AddMessageToLog("Publish XML Failed - win32 " & nWin32Err & " [" & xmlPath & "]", True)
                Return False

            End If

            ' Reached only on the fourth transient failure in a row; the three sleeps before it
            ' add roughly 175 to 232 ms in total.
            If (nTry = nMaxTries) Then
                'Lockout occurred after all retries
                AddMessageToLog("Publish XML Failed - still locked after " & nMaxTries & " tries (win32 " & nWin32Err & ") [" & xmlPath & "]", True)
                Return False
            End If

            ' There was a transient file lock on the target file
            ' (e.g. OBS is reading it), so retry the publication
            ' after a short sleep with a little random jitter.

            'Approx sleep time before each retry:
            '  Retry 2: 25-44 msec
            '  Retry 3: 50-69 msec
            '  Retry 4 (final try): 100-119 msec

            Thread.Sleep(nSleepTime + rndPublishJitter.Next(0, 20))
            ' After each sleep the base delay doubles, going 25, 50, 100 and then 200, which is
            ' the cap.
            nSleepTime = Math.Min(nSleepTime * 2, 200) 'Cap at 200 msecs
            nTry += 1
        Loop While nTry <= nMaxTries

        Return False
    End Function

    ''' <summary>
    ''' Only the listed Win32 codes count as retryable; any other code makes PublishWithRetry fail
    ''' at once.
    ''' </summary>
    Private Shared Function IsTransientFileError(ByVal win32Err As Integer) As Boolean

        Select Case win32Err
            Case 5, 32, 33, 1175, 1176, 1177, 1224
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Deletes the file if it exists and swallows any error, so cleanup never turns an already
    ''' reported failure into an exception.
    ''' </summary>
    Private Sub TryDeleteFile(ByVal sPath As String)

        Try
            If IO.File.Exists(sPath) Then
                IO.File.Delete(sPath)
            End If
        Catch ex As Exception
            ' Best effort cleanup only - not important at this point
        End Try
    End Sub

    ''' <summary>
    ''' Writes straight to xmlPath with no temp file and no retry. It returns True only after
    ''' Serialize, Flush and Close have all completed, and a failure to build the serializer returns
    ''' False without a log entry.
    ''' </summary>
    Public Function SerializeXmlData_OLD(ByVal xmlPath As String, ByVal cls As Object) As Boolean

        Dim xmlSerial As Xml.Serialization.XmlSerializer = Nothing

        Dim bError As Boolean = False
        Dim bRetVal As Boolean = False

        Try
            xmlSerial = New Xml.Serialization.XmlSerializer(cls.GetType)

        Catch ex As Exception
            bError = True
        End Try

        If (bError = False) Then
            If (xmlSerial IsNot Nothing) Then
                Dim XMLSettings As New Xml.XmlWriterSettings()
                XMLSettings.Indent = True

                Try
                    Using XMLWriter = Xml.XmlWriter.Create(xmlPath, XMLSettings)

                        xmlSerial.Serialize(XMLWriter, cls)
                        XMLWriter.Flush()
                        XMLWriter.Close()

                        bRetVal = True

                    End Using

                Catch ex As Exception
                    AddMessageToLog("Save XML Failed [" & xmlPath & "]", True)

                End Try

            End If
        End If


        Return bRetVal

    End Function

    Private Sub btnCopyLogMSG_Click(sender As Object, e As EventArgs) Handles btnCopyLogMSG.Click
        'Copy single log msg to clipboard

        If (lbx_Logs.SelectedIndex >= 0) Then
            ' Copies the selected entry's text exactly as it is shown; with nothing selected, the
            ' click does nothing.
            Clipboard.SetText(lbx_Logs.Items(lbx_Logs.SelectedIndex))
        End If

    End Sub

    ''' <summary>
    ''' Releases the designer components on explicit disposal, and the Finally makes sure the base
    ''' form is disposed even if that step throws.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
