Imports System.Net
Imports MLBAPI_Translator

Public Class UnlockTests

    ''' <summary>Counts the requests made for the licence server and keeps the last one.</summary>
    Private Class LicenceRequests
        Implements IWebRequestCreate
        ''' <summary>
        ''' Made keeps every request created for the registered prefix; Create returns the same
        ''' object it stored, so the test can inspect the request after the call.
        ''' </summary>
        Public Made As New List(Of HttpWebRequest)

        Public Function Create(ByVal uri As Uri) As WebRequest Implements IWebRequestCreate.Create
            Made.Add(CType(WebRequest.CreateDefault(uri), HttpWebRequest))
            Return Made.Last()
        End Function
    End Class

    <Fact>
    Public Sub TheOnlineCheckIsRefusedAndChangesNothingAndABlankMacAsksNothing()
        Dim oRequests As New LicenceRequests()
        ' After registration, every WebRequest.Create for a URI under this prefix goes through
        ' oRequests, which is how the requests are counted.
        WebRequest.RegisterPrefix("http://licensing.example/", oRequests)
        ' The default proxy is process-wide, so it is saved here and restored in Finally to keep
        ' other tests from being routed.
        Dim oProxy As IWebProxy = WebRequest.DefaultWebProxy
        ' What http_proxy does for the program: its http requests go through the stand-in.
        WebRequest.DefaultWebProxy = New WebProxy(StandIn)
        Try
            Dim sLicense As String = "KEPT", sVersion As String = "1.0"
            Assert.False(New clsUnlock().CheckLicenseOnline(sLicense, "00-11-22-33-44-55", sVersion))
            Assert.Equal({"KEPT", "1.0"}, {sLicense, sVersion})
            Assert.Single(oRequests.Made)
            ' HaveResponse being True shows the single request got an answer before the check
            ' returned False with both strings unchanged.
            Assert.True(oRequests.Made(0).HaveResponse)

            ' A MAC of a single space gets False with no further request, so Made still holds just
            ' one.
            Assert.False(New clsUnlock().CheckLicenseOnline(sLicense, " ", sVersion))
            Assert.Single(oRequests.Made)
        Finally
            WebRequest.DefaultWebProxy = oProxy
        End Try
    End Sub

    <Fact>
    Public Sub AnUnlockCustomerIdNeedsAColon()
        Assert.False(New clsUnlock().GenerateUnlockFromCustomerID("ABC123"))
        Assert.True(New clsUnlock().GenerateUnlockFromCustomerID("ABC:123"))
    End Sub

End Class
