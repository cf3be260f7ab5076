Imports System.Management
Imports System.Net
Imports System.IO
Imports System.ComponentModel
''' <summary>
''' Class for Unlock Codes and Warranty Codes
''' </summary>
''' <remarks></remarks>
Public Class clsUnlock


    ''' <summary>
    ''' Event for if there is an error when trying to generate a license
    ''' </summary>
    ''' <param name="msg">Error Message</param>
    ''' <remarks></remarks>
    Public Event LicenseGenerationError(ByVal msg As String)

    ''' <summary>
    ''' Event for Warranty Updates.  Used rather then get/set information 
    ''' because process is asynchronous
    ''' </summary>
    ''' <param name="sHardwareDate">Hardware Date</param>
    ''' <param name="sSoftwareDate">Software Date</param>
    ''' <param name="sLicense">The License Key</param>
    ''' <remarks></remarks>
    Public Event WarrantyUpdate(ByVal sHardwareDate As String, ByVal sSoftwareDate As String, ByVal sLicense As String)

    ''' <summary>
    ''' Checks license against all MACs on Network Cards
    ''' </summary>
    ''' <param name="iKey">The License Key</param>
    ''' <returns>True if license matches a MAC</returns>
    ''' <remarks></remarks>
    Public Function Validate_UnlockAgainstAllMACs(ByVal iKey As Integer) As Boolean
        ' A MAC matches when the sum of the character codes of its trimmed, upper-cased text
        ' equals the key; for example the text 0A gives 48 + 65 = 113. Keys of zero or less are
        ' rejected without querying the adapters.
        Dim bReturn As Boolean = False

        If iKey > 0 Then
            ' Starts as an empty array; GetMACs replaces it with separator-free MAC strings, or
            ' leaves it unchanged and returns False when no adapter qualifies.
            Dim sMACArray(-1) As String
            If GetMACs(sMACArray) Then
                If Not sMACArray Is Nothing Then
                    For Each sMAC As String In sMACArray
                        If (Not sMAC Is Nothing) And sMAC.Trim <> "" Then
                            Dim iMAC As Integer = 0
                            For Each sChar As Char In sMAC.Trim.ToUpper
                                iMAC += Asc(sChar)
                            Next
                            If iMAC = iKey Then
                                bReturn = True
                                ' Returns on the first matching adapter, so the remaining adapters
                                ' are not examined.
                                Return bReturn
                            End If
                        End If
                    Next

                    'no match found
                    bReturn = False
                Else
                    'No MACs found
                    bReturn = False
                End If
            End If
        Else
            bReturn = False
        End If

        Return bReturn
    End Function


    ''' <summary>
    ''' Get a Unique GUID of the combined Processor ID and HHD ID
    ''' </summary>
    ''' <param name="sGUID">The Output GUID value</param>
    ''' <returns>True is GUID generated successfully</returns>
    ''' <remarks></remarks>
    Public Function getCpuID(ByRef sGUID As String) As Boolean
        ' The identifier is the first processor's UniqueId, or its ProcessorId when UniqueId is
        ' Nothing, with braces removed, followed by the C drive volume serial from getHDDID, all
        ' upper-cased.
        Dim bReturn As Boolean = False
        Dim sCPUID As String = ""

        'Get CPU ID
        Dim moSearch As New ManagementObjectSearcher
        Dim moReturnCol As ManagementObjectCollection = Nothing
        Dim moReturn As ManagementObject = New ManagementObject

        Dim bHadMACError As Boolean = False

        Try
            ' Any failure running the WMI query returns False and leaves sGUID as the caller
            ' passed it.
            moSearch = New ManagementObjectSearcher("Select * From Win32_Processor")
            moReturnCol = moSearch.Get()
        Catch ex As Exception
            Return False
        End Try

        If bHadMACError = False Then

            ' Only the first processor object is used: both branches below return, so a first
            ' object with no usable ID gives False even if later processors have one.
            For Each moReturn In moReturnCol

                Dim tmpStr As String = ""

                Try

                    ' A UniqueId that is present but empty does not fall through to ProcessorId;
                    ' the ElseIf is only reached when UniqueId itself is Nothing.
                    If moReturn("UniqueId") Is Nothing = False Then
                        If moReturn("UniqueId").ToString <> "" Then
                            tmpStr = moReturn("UniqueId").ToString
                        End If
                    ElseIf moReturn("ProcessorId") Is Nothing = False Then
                        If moReturn("ProcessorId").ToString <> "" Then
                            tmpStr = moReturn("ProcessorId").ToString
                        End If
                    End If

                Catch ex As Exception
                End Try

                tmpStr = tmpStr.Replace("{", "")
                tmpStr = tmpStr.Replace("}", "")

                If tmpStr.Trim <> "" Then
                    'Get HDD ID
                    Dim sHDDID As String = getHDDID()
                    ' If getHDDID fails it returns an empty string, so the result is then just the
                    ' processor part and success is still reported.
                    sGUID = tmpStr.Trim.ToUpper & sHDDID.Trim.ToUpper
                    Return True
                Else
                    sGUID = ""
                    Return False
                End If

            Next

            'Shouldn't get here
            sGUID = ""
            Return False

        End If

        Return bReturn
    End Function

    ''' <summary>
    ''' Get a HDD Unique Identifier
    ''' </summary>
    ''' <returns>The unique identifier if successful or empty string if not</returns>
    ''' <remarks></remarks>
    Public Function getHDDID() As String
        ' Reads the VolumeSerialNumber of logical disk C: through WMI; any failure, including a
        ' missing property, yields an empty string rather than an exception.
        Dim sDrive As String = "C" 'this is the C drive, the main drive. if you want another drive, for example d just put the letter d instead of c
        Dim sHDD_ID As String = ""

        Try

            ' The object path selects the disk by its DeviceID key, here the drive letter followed
            ' by a colon in quotes.
            Dim disk As New ManagementObject("win32_logicaldisk.deviceid=""" + sDrive + ":""")
            disk.Get()
            sHDD_ID = disk("VolumeSerialNumber").ToString.ToUpper.Trim

        Catch ex As Exception
            sHDD_ID = ""
        End Try

        Return sHDD_ID

    End Function

    ''' <summary>
    ''' Converts the Customer ID to the Unlock Code
    ''' </summary>
    ''' <param name="sCustomerID">The Customer ID</param>
    ''' <returns>True if successful</returns>
    ''' <remarks></remarks>
    Public Function GenerateUnlockFromCustomerID(ByVal sCustomerID As String) As Boolean
        ' The return value reports only whether the ID passed the checks below: False for Nothing
        ' or when no colon is present, True otherwise.
        Dim bReturn As Boolean = False

        ''documentation
        'A = 65
        'B = 66
        'C = 67
        'D = 68
        'E = 69
        'F = 70
        'G = 71
        'H = 72
        'I = 73
        'J = 74
        'K = 75
        'L = 76
        'M = 77
        'N = 78
        'O = 79
        'P = 80
        'Q = 81
        'R = 82
        'S = 83
        'T = 84
        'U = 85
        'V = 86
        'W = 87
        'X = 88
        'Y = 89
        'Z = 90

        'Numbers
        '0 = 48
        '1 = 49,
        '2 = 50
        '3 = 51
        '4 = 52
        '5 = 53
        '6 = 54
        '7 = 55
        '8 = 56
        '9 = 57

        If sCustomerID Is Nothing = False Then

            If sCustomerID.Contains(":") = False Then
                Return False
            End If

            If sCustomerID <> Nothing Then


                Dim sParts(-1) As String
                ' Each colon-separated part, upper-cased, contributes the code of its first
                ' character; for example AB:CD sums 65 + 67 = 132.
                sParts = sCustomerID.ToUpper.Split(":")
                Dim lTotal As Integer = 0
                Dim lCount As Integer = 0
                Dim lChar As Integer = 0
                For lCount = 0 To sParts.Length - 1
                    lTotal = lTotal + Asc(sParts(lCount))
                Next
                lCount = 0
                Erase sParts

                Return True
            Else
                Return False
            End If
        End If


        Return bReturn

    End Function

    ''' <summary>
    ''' Get all the mac addresses for this system
    ''' </summary>
    ''' <param name="returnMACs">Array of MAC addresses</param>
    ''' <returns>True if successful</returns>
    ''' <remarks></remarks>
    Public Function GetMACs(ByRef returnMACs() As String) As Boolean
        ' Queries every WMI Win32_NetworkAdapter, keeps the MAC of each adapter that reports both
        ' a MAC and a description, and strips separators so the results match the form used by
        ' Validate_UnlockAgainstAllMACs and the check-in requests.
        Dim bReturn As Boolean = False
        'Get MAC Address
        Dim moSearch As New ManagementObjectSearcher
        Dim moReturnCol As ManagementObjectCollection = Nothing
        Dim moReturn As ManagementObject = New ManagementObject

        Dim bHadMACError As Boolean = False

        Try
            ' A query failure returns False without touching returnMACs.
            moSearch = New ManagementObjectSearcher("Select * From Win32_NetworkAdapter")
            moReturnCol = moSearch.Get()
        Catch ex As Exception
            Return False
        End Try

        If bHadMACError = False Then

            Dim sMACs() As String = Nothing
            Dim lCount As Integer = 0
            For Each moReturn In moReturnCol

                ' Both properties must be present, since the filter below reads Description and
                ' the list stores MACAddress.
                If moReturn("MACAddress") Is Nothing = False AndAlso moReturn("Description") Is Nothing = False Then
                    'Test for VPN to weed out possible additional VPN connections
                    If moReturn("Description").ToString.Trim.ToUpper.Contains("RAS") = False Then
                        'Create MAC List
                        ReDim Preserve sMACs(lCount)
                        ' The array is grown before the read, but lCount only advances on success,
                        ' so a failed read leaves a slot that the next adapter overwrites; a
                        ' trailing slot may stay Nothing, which the cleanup loop allows for.
                        Try
                            sMACs(lCount) = moReturn("MACAddress").ToString
                            lCount += 1
                        Catch ex As Exception

                        End Try

                    End If
                End If

            Next

            'Kill
            moSearch.Dispose()
            moSearch = Nothing
            ' moReturn is the last enumerated adapter, or the object created at its declaration if
            ' the query returned none, so there is an instance to dispose.
            moReturn.Dispose()
            moReturn = Nothing

            Dim sChar As String = ""
            If sMACs Is Nothing = False Then

                For lCount = 0 To sMACs.Length - 1
                    If sMACs(lCount) Is Nothing = False Then
                        ' Colons, hyphens and dots are removed, so 00:1A:2B:3C:4D:5E becomes
                        ' 001A2B3C4D5E.
                        sChar = sMACs(lCount).Replace(":", "")
                        sChar = sChar.Replace("-", "")
                        sChar = sChar.Replace(".", "")
                        sMACs(lCount) = sChar
                    End If
                Next

                lCount = 0
                sChar = vbNullString

                ' returnMACs is replaced only here; when no adapter qualified the function returns
                ' False and the caller's array is left as it was.
                returnMACs = sMACs
                Return True
            Else
                Return False
            End If

        End If

        Return bReturn
    End Function


    ''' <summary>
    ''' Changed to not retrun Shell Key and Customer ID but return if a key was found.
    ''' </summary>
    ''' <param name="sLicense">The output License Key</param>
    ''' <param name="sMAC">MAC of Machine</param>
    ''' <param name="sProdVersion">Product Version</param>
    ''' <returns>True if Check In was successful</returns>
    ''' <remarks></remarks>
    Public Function CheckLicenseOnline(ByRef sLicense As String, ByVal sMAC As String, _
                                       ByRef sProdVersion As String) As Boolean
        ' Posts the trimmed, upper-cased MAC as a form-encoded request to the licensing server,
        ' then reads the reply with IsLicenseFound; it returns True only when a non-empty license
        ' comes back.
        Dim bReturn As Boolean = False

        ' A blank MAC returns before any network work is started.
        If sMAC.Trim = "" Then
            Return False
        End If

        Dim sURL As String = "http://licensing.example/lic/license-check.php"
        Dim _WebRequest As WebRequest

        Dim bHadMACError As Boolean = False

        Try
            _WebRequest = WebRequest.Create(sURL)
        Catch ex As Exception
            Return False
        End Try

        If bHadMACError = False Then
            _WebRequest.PreAuthenticate = True
            Dim credentials As New NetworkCredential("<license-user>", "<license-password>")
            _WebRequest.Credentials = credentials
            _WebRequest.Method = "POST"

            Dim sFirstName As String = ""
            ' sFirstName is always empty at this point, so the name field is always sent as EMPTY.
            If sFirstName.Trim = "" Then
                sFirstName = "EMPTY"
            End If

            ' For a MAC of 001a2b3c4d5e the body becomes id=001A2B3C4D5E&name=EMPTY.
            Dim sPOST As String = "id=" + sMAC.Trim.ToUpper + "&name=" + sFirstName
            Dim byteData As Byte() = System.Text.Encoding.UTF8.GetBytes(sPOST)

            ' ContentLength must be set from the encoded byte count before GetRequestStream is
            ' called, because the request headers are fixed once the stream is opened.
            _WebRequest.ContentLength = byteData.Length
            _WebRequest.ContentType = "application/x-www-form-urlencoded"

            Dim postStream As Stream

            Try
                ' Connection failures surface when opening the request stream; they return False
                ' with both outputs unchanged.
                postStream = _WebRequest.GetRequestStream()
            Catch ex As Exception
                Dim sMsg As String = ex.Message
                _WebRequest = Nothing
                sPOST = Nothing
                byteData = Nothing
                Return False
            End Try

            If bHadMACError = False Then
                postStream.Write(byteData, 0, byteData.Length)
                postStream.Close()

                Try

                    ' GetResponse raises for HTTP error status codes as well as network failures,
                    ' and both land in the Catch below and return False.
                    Dim myWebResponse As WebResponse = _WebRequest.GetResponse()
                    Console.WriteLine(CType(myWebResponse, HttpWebResponse).StatusDescription)

                    ' Gets the stream associated with the response.
                    postStream = myWebResponse.GetResponseStream()
                    Dim readStream As New StreamReader(postStream)
                    Dim sRsp As String = readStream.ReadToEnd()
                    readStream.Close()
                    readStream.Dispose()
                    postStream.Close()

                    postStream = Nothing
                    myWebResponse.Close()
                    _WebRequest = Nothing

                    Dim sLicenseLocal As String = ""
                    Dim sVersion As String = ""
                    ' IsLicenseFound writes into the two locals only when matching lines exist, so
                    ' empty strings here mean the reply had no usable entry or reported an error.
                    IsLicenseFound(sRsp, sLicenseLocal, sVersion)

                    If sVersion.Trim <> "" Then
                        ' The version is copied back even when no license was found, so a caller
                        ' can learn the current version from a False result.
                        sProdVersion = sVersion
                    End If

                    If sLicenseLocal.Trim <> "" Then
                        ' sLicense is left as passed in unless the reply carried a license.
                        sLicense = sLicenseLocal
                        Return True
                    End If

                Catch ex As Exception
                    Dim sMsg As String = ex.Message
                    postStream.Close()
                    _WebRequest = Nothing
                    sPOST = Nothing
                    byteData = Nothing
                    postStream.Close()
                    Return False
                End Try

                If bHadMACError = False AndAlso Not postStream Is Nothing Then
                    postStream.Close()
                End If

            End If

        End If

        ' Reached when the reply had no license line, so the result stays False.
        Return bReturn
    End Function

    ''' <summary>
    ''' Processes the response from the licensing server
    ''' </summary>
    ''' <param name="sRsp">The web Response from the server</param>
    ''' <param name="sHardware">The Output hardware date</param>
    ''' <param name="sSoftware">The output Software date</param>
    ''' <param name="sLicense">The output License Key</param>
    ''' <returns>True if the warranty check was processed successfully</returns>
    ''' <remarks></remarks>
    Private Function IsWarrantyFound(ByVal sRsp As String, ByRef sHardware As String, ByRef sSoftware As String, _
                                     ByRef sLicense As String) As Boolean
        ' Parses the check-in reply as upper-cased KEY=VALUE lines, with HTML BR tags also treated
        ' as line breaks; each line is trimmed before testing so stray whitespace does not affect
        ' matching.
        If sRsp.Trim = "" Then
            Return False
        End If

        ' Any occurrence of ERROR anywhere in the reply, in any letter case, rejects the whole
        ' reply even when valid lines are also present.
        If sRsp.Trim.ToUpper.Contains("ERROR") Then
            Return False
        End If

        Dim sLines(-1) As String
        sLines = sRsp.Trim.ToUpper.Replace("<BR>", vbCrLf).Trim.ToUpper.Split(vbCrLf)
        sRsp = vbNullString
        Dim sItems(-1) As String
        For Each sLine As String In sLines
            'Check
            If sLine.Trim.ToUpper.Contains("HARDWARE_EXPIRES") Then
                ' Exactly two parts are required, so a value that itself contains an equals sign
                ' is ignored; for example HARDWARE_EXPIRES=X1 gives X1.
                sItems = sLine.Trim.ToUpper.Split("=")
                If Not sItems Is Nothing AndAlso sItems.Length = 2 AndAlso (Not sItems(1) Is Nothing) AndAlso sItems(1).Trim <> "" Then
                    sHardware = sItems(1).Trim.ToUpper
                End If
            ElseIf sLine.Trim.ToUpper.Contains("SOFTWARE_EXPIRES") Then
                sItems = sLine.Trim.ToUpper.Split("=")
                If Not sItems Is Nothing AndAlso sItems.Length = 2 AndAlso (Not sItems(1) Is Nothing) AndAlso sItems(1).Trim <> "" Then
                    sSoftware = sItems(1).Trim.ToUpper
                End If
            ElseIf sLine.Trim.ToUpper.Contains("LICENSE") Then
                sItems = sLine.Trim.ToUpper.Split("=")
                If Not sItems Is Nothing AndAlso sItems.Length = 2 AndAlso (Not sItems(1) Is Nothing) AndAlso sItems(1).Trim <> "" Then
                    sLicense = sItems(1).Trim.ToUpper
                    ' Returns as soon as a license value is found, so expiry lines after the
                    ' license line are not read; outputs not seen stay as the caller passed them.
                    Return True
                End If
            End If


        Next

        ' No usable license line gives False, though sHardware or sSoftware may already have been
        ' set.
        Return False

    End Function

    ''' <summary>
    ''' Same line parsing as IsWarrantyFound, but it scans every line and later matches overwrite
    ''' earlier ones; the two checks are independent, so one line containing both words can feed
    ''' both outputs.
    ''' </summary>
    Private Sub IsLicenseFound(ByVal sRsp As String, ByRef sLicense As String, ByRef sProductVersion As String)
        If (sRsp.Trim = "") Then
            Return
        End If

        If sRsp.Trim.ToUpper.Contains("ERROR") Then
            Return
        End If

        Dim sLines(-1) As String
        sLines = sRsp.Trim.ToUpper.Replace("<BR>", vbCrLf).Trim.ToUpper.Split(vbCrLf)
        sRsp = vbNullString
        Dim sItems(-1) As String
        For Each sLine As String In sLines
            'Check


            If sLine.Trim.ToUpper.Contains("LICENSE") Then
                sItems = sLine.Trim.ToUpper.Split("=")
                If Not sItems Is Nothing AndAlso sItems.Length = 2 AndAlso (Not sItems(1) Is Nothing) AndAlso sItems(1).Trim <> "" Then
                    sLicense = sItems(1).Trim.ToUpper

                End If
            End If

            If sLine.Trim.ToUpper.Contains("VERSION") Then
                sItems = sLine.Trim.ToUpper.Split("=")
                If Not sItems Is Nothing AndAlso sItems.Length = 2 AndAlso (Not sItems(1) Is Nothing) AndAlso sItems(1).Trim <> "" Then
                    sProductVersion = sItems(1).Trim.ToUpper

                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' One worker instance serves every CallHome call; its DoWork and RunWorkerCompleted handlers
    ''' carry a check-in through to the WarrantyUpdate event.
    ''' </summary>
    Private WithEvents bgCheckInWorker As New BackgroundWorker
    Public Sub CallHome()
        ' A call while a check-in is running or being cancelled is ignored rather than queued,
        ' since RunWorkerAsync throws on a busy worker.
        If bgCheckInWorker.IsBusy = False And bgCheckInWorker.CancellationPending = False Then
            bgCheckInWorker.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread, trying each local MAC in turn against the check-in service and
    ''' stopping at the first reply that carries a license; e.Result holds the outcome string for
    ''' the completed handler.
    ''' </summary>
    Private Sub bgCheckInWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgCheckInWorker.DoWork
        Dim sMacs(-1) As String
        Me.GetMACs(sMacs)

        If sMacs Is Nothing = False Then
            ' A reply without a license, or a failure while reading the reply, records an error
            ' result and moves on to the next MAC, while a failure to create the request or open
            ' its stream ends the loop at once.
            For Each sMac As String In sMacs
                If String.IsNullOrEmpty(sMac) = False Then

                    Dim sNewURL As String = "http://licensing.example/lic/check-in.php"
                    Dim oWeb As WebRequest = Nothing

                    Dim bHadError As Boolean = False
                    Try
                        oWeb = WebRequest.Create(sNewURL)
                    Catch ex As Exception
                        If ex.Message Is Nothing = False Then
                            e.Result = "[ERROR] Web Error: Creating Request" & ex.Message.ToString
                        End If
                        bHadError = True
                    End Try

                    If bHadError = True OrElse oWeb Is Nothing Then
                        Exit For
                    End If

                    oWeb.PreAuthenticate = True
                    Dim credentials As New NetworkCredential("<license-user>", "<license-password>")
                    oWeb.Credentials = credentials
                    oWeb.Method = "POST"

                    ' Unlike CheckLicenseOnline, this request sends the running application's
                    ' product version instead of a name.
                    Dim sPOST As String = "id=" + sMac.Trim.ToUpper + "&version=" + Application.ProductVersion
                    Dim byteData As Byte() = System.Text.Encoding.UTF8.GetBytes(sPOST)

                    oWeb.ContentType = "application/x-www-form-urlencoded"
                    oWeb.ContentLength = byteData.Length

                    Dim myPostData As Stream = Nothing
                    Try
                        myPostData = oWeb.GetRequestStream()
                    Catch ex As Exception
                        oWeb = Nothing
                        sPOST = Nothing
                        byteData = Nothing
                        If ex.Message Is Nothing = False Then
                            e.Result = "[ERROR] Web Error Getting Stream" & ex.Message.ToString
                        Else
                            e.Result = "[ERROR] Web Error Getting Stream"
                        End If
                        bHadError = True
                    End Try

                    If bHadError = True OrElse myPostData Is Nothing Then
                        Exit For
                    End If

                    myPostData.Write(byteData, 0, byteData.Length)
                    myPostData.Close()

                    Try

                        Dim myWebResponse As WebResponse = oWeb.GetResponse()
                        Console.WriteLine(CType(myWebResponse, HttpWebResponse).StatusDescription)

                        ' Gets the stream associated with the response.
                        myPostData = myWebResponse.GetResponseStream()
                        Dim readStream As New StreamReader(myPostData)
                        Dim sRsp As String = readStream.ReadToEnd()
                        readStream.Close()
                        readStream.Dispose()
                        myPostData.Close()

                        myWebResponse.Close()
                        oWeb = Nothing


                        'Get License
                        Dim sHardware As String = ""
                        Dim sSoftware As String = ""
                        Dim sLicense As String = ""
                        ' Success is encoded as [SUCCESS],Hardware=..,Software=..,License=.. for
                        ' RunWorkerCompleted to split on commas and equals signs, so a value
                        ' containing either character would not survive that round trip.
                        If IsWarrantyFound(sRsp, sHardware, sSoftware, sLicense) = True Then
                            Dim sSuccess As String = ""
                            sSuccess &= "[SUCCESS],"
                            sSuccess &= "Hardware=" & sHardware.ToUpper & ","
                            sSuccess &= "Software=" & sSoftware.ToUpper & ","
                            sSuccess &= "License=" & sLicense.ToUpper
                            e.Result = sSuccess
                            sSuccess = vbNullString
                            Exit For 'stop, found it
                        Else
                            'error
                            e.Result = "[ERROR] - " & sRsp.Trim.ToUpper
                        End If
                    Catch ex As Exception
                        myPostData.Close()
                        oWeb = Nothing
                        sPOST = Nothing
                        byteData = Nothing
                        If ex.Message Is Nothing = False Then
                            e.Result = "[ERROR] Web Error: Reading Response" & ex.Message.ToString
                        Else
                            e.Result = "[ERROR] Web Error: Reading Response"
                        End If
                    End Try


                    myPostData.Close()

                End If
            Next


        End If

    End Sub

    ''' <summary>
    ''' Downloads an image asynchronously into a temporary file under the user's local application
    ''' data folder, creating the folder if needed; GetUpgradeImageComplete later copies it to
    ''' upgrade.jpg.
    ''' </summary>
    Private Function GetUpgradeImage() As Boolean
        Dim sPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad"
        If Directory.Exists(sPath) = False Then
            Directory.CreateDirectory(sPath)
        End If
        sPath &= "\tmpupgrade.jpg"

        ' Only starting the download is inside the Try; errors during the transfer arrive through
        ' the completion handler's e.Error instead.
        Dim wc As New WebClient
        Try
            If wc Is Nothing = False Then
                AddHandler wc.DownloadFileCompleted, AddressOf GetUpgradeImageComplete
                wc.DownloadFileAsync(New Uri("http://licensing.example/upgrade.jpg"), sPath)
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Copies the temporary file over upgrade.jpg only when the download finished without
    ''' cancellation or error and the file is over 10 bytes, so an interrupted or empty download
    ''' never replaces the existing image; copy failures are ignored.
    ''' </summary>
    Private Sub GetUpgradeImageComplete(ByVal s As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        If Not e Is Nothing AndAlso (e.Cancelled = False And e.Error Is Nothing) Then
            Dim sPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\tmpupgrade.jpg"
            Dim sNewPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\Launchpad\upgrade.jpg"
            If File.Exists(sPath) Then
                Dim oInfo As New FileInfo(sPath)
                If oInfo IsNot Nothing Then
                    If oInfo.Length > 10 Then
                        Try
                            File.Copy(sPath, sNewPath, True)
                        Catch ex As Exception

                        End Try
                    End If
                    oInfo = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs after DoWork ends and turns its result string back into WarrantyUpdate arguments. Error
    ''' results raise the event only for the server's zero-records reply, passing empty dates and a
    ''' marker in place of the license; other errors raise nothing.
    ''' </summary>
    Private Sub bgCheckInWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgCheckInWorker.RunWorkerCompleted
        Dim sMsg As String = e.Result.ToString

        Dim sHardware As String = ""
        Dim sSoftware As String = ""
        Dim sLicense As String = ""

        If sMsg.Trim.ToUpper.Contains("[ERROR]") = True Then
            'Check for 0 Result
            If sMsg.Trim.ToUpper.Contains("0 RECORDS FOUND") = True Then
                RaiseEvent WarrantyUpdate(sHardware, sSoftware, "[ERROR] 0 RECORDS")
            End If

        ElseIf (Not sMsg = "") And sMsg.Contains(",") And sMsg.Contains("[SUCCESS]") Then
            ' For example [SUCCESS],Hardware=H1,Software=S1,License=L1 splits into four parts; the
            ' [SUCCESS] part matches no key and each other part yields the text after its single
            ' equals sign.
            Dim sParts() As String = sMsg.Split(",")
            If Not sParts Is Nothing Then
                ' With fewer than three parts the parsing is skipped, but the event below is still
                ' raised with empty strings.
                If sParts.Length > 2 Then
                    For Each sPart As String In sParts
                        'determine type
                        If sPart.ToUpper.Contains("HARDWARE") Then
                            'Hardware
                            Dim sRightParts() As String = sPart.ToUpper.Split("=")
                            If Not sRightParts Is Nothing Then
                                If sRightParts.Length = 2 Then
                                    sHardware = sRightParts(1).ToUpper.Trim
                                End If
                            End If
                        ElseIf sPart.ToUpper.Contains("SOFTWARE") Then
                            'Soft
                            Dim sRightParts() As String = sPart.ToUpper.Split("=")
                            If Not sRightParts Is Nothing Then
                                If sRightParts.Length = 2 Then
                                    sSoftware = sRightParts(1).ToUpper.Trim
                                End If
                            End If
                        ElseIf sPart.ToUpper.Contains("LICENSE") Then
                            Dim sRightParts() As String = sPart.ToUpper.Split("=")
                            If Not sRightParts Is Nothing Then
                                If sRightParts.Length = 2 Then
                                    sLicense = sRightParts(1).ToUpper.Trim
                                End If
                            End If
                        End If
                    Next
                End If

                ' The values arrive upper-cased and trimmed, and any key missing from the result
                ' is passed as an empty string.
                RaiseEvent WarrantyUpdate(sHardware, sSoftware, sLicense)
            End If

        End If


    End Sub

End Class
