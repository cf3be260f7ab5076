Imports System.Reflection
Imports System.Threading
Imports System.Xml.Serialization
Imports MLBAPI_Translator

' Forms are driven one test at a time, all on the one thread of OnUiThread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms as the program does: on a thread with a Windows Forms
''' synchronization context, with its own user profile and the statistics API stand-in.
''' </summary>
Public Module Program

    Private ReadOnly oStandIn As New Lazy(Of String)(
        Function()
            Dim oPort As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            oPort.Start()
            Dim iPort As Integer = CType(oPort.LocalEndpoint, Net.IPEndPoint).Port
            oPort.Stop()
            StatsApi.StatsApi.Start("http://*:" & iPort & "/", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            Return "http://127.0.0.1:" & iPort
        End Function)

    ''' <summary>The stand-in's address; it is started on first use.</summary>
    Public ReadOnly Property StandIn As String
        Get
            Return oStandIn.Value
        End Get
    End Property

    ''' <summary>
    ''' A new local data folder for this process, with the default export folder and a settings
    ''' file pointing at the stand-in. Returns the export folder.
    ''' </summary>
    Public Function NewProfile() As String
        Dim sHome As String = Path.Combine(Path.GetTempPath(), "mlbapi-test-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", sHome)
        Dim sExport As String = Path.Combine(sHome, "ObraVia", "tmpStatCrew")
        Directory.CreateDirectory(sExport)
        Directory.CreateDirectory(Path.Combine(sHome, "ObraVia", "MLB-API"))
        Using oWriter As New StreamWriter(SettingsFile())
            Call New XmlSerializer(GetType(clsSettings)).Serialize(oWriter, New clsSettings With {.StatsAPI_URL = StandIn})
        End Using
        Return sExport & "/"
    End Function

    Public Function SettingsFile() As String
        Return Path.Combine(Environment.GetEnvironmentVariable("XDG_DATA_HOME"), "ObraVia", "MLB-API", "MLBAPI_Export_Settings.xml")
    End Function

    ''' <summary>
    ''' Runs the test body on the one thread that shows the program's windows: under Mono every
    ''' Windows Forms synchronization context posts to the thread that used the first one. The
    ''' windows are disposed afterwards, so each test gets a new default instance of frmMain.
    ''' </summary>
    Public Sub OnUiThread(ByVal body As Action)
        Dim oFailure As Runtime.ExceptionServices.ExceptionDispatchInfo = Nothing
        Dim oDone As New ManualResetEventSlim()
        oWork.Add(
            Sub()
                Try
                    body()
                Catch ex As Exception
                    oFailure = Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex)
                End Try
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    f.Hide()
                    f.Dispose()
                Next
                oDone.Set()
            End Sub)
        oDone.Wait()
        If oFailure IsNot Nothing Then oFailure.Throw()
    End Sub

    Private ReadOnly oWork As New Concurrent.BlockingCollection(Of Action)()
    Private ReadOnly tUi As Thread = StartUiThread()

    Private Function StartUiThread() As Thread
        Dim tStart As New Thread(
            Sub()
                SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                For Each body As Action In oWork.GetConsumingEnumerable()
                    body()
                Next
            End Sub)
        tStart.IsBackground = True
        tStart.SetApartmentState(ApartmentState.STA)
        tStart.Start()
        Return tStart
    End Function

    ''' <summary>The main window as the program's start creates it, shown.</summary>
    Public Function StartMain() As frmMain
        Dim oMain As frmMain = Global.MLBAPI_Translator.My.MyProject.Forms.frmMain
        oMain.Show()
        Application.DoEvents()
        Return oMain
    End Function

    ''' <summary>Pumps the window messages until the condition holds; False after the timeout.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal iSeconds As Integer = 20) As Boolean
        Dim dtUntil As Date = Now.AddSeconds(iSeconds)
        Do Until condition()
            If Now > dtUntil Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Runs open, which shows a modal window, and calls stepDone on a timer inside that window's
    ''' loop until it returns True.
    ''' </summary>
    Public Sub WhileModal(ByVal open As Action, ByVal stepDone As Func(Of Boolean))
        Dim tmrStep As New Windows.Forms.Timer With {.Interval = 50}
        Dim dtUntil As Date = Now.AddSeconds(30)
        AddHandler tmrStep.Tick,
            Sub()
                If stepDone() Then
                    tmrStep.Stop()
                ElseIf Now > dtUntil Then
                    tmrStep.Stop()
                    For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                        f.Close()
                    Next
                End If
            End Sub
        tmrStep.Start()
        open()
        tmrStep.Stop()
    End Sub

    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).FirstOrDefault()
    End Function

    ''' <summary>The open message box, if any (under Mono a form of its own).</summary>
    Public Function MessageBoxForm() As Form
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
    End Function

    Public Function MessageText(ByVal oBox As Form) As String
        Return CStr(oBox.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oBox))
    End Function

    Public Sub Answer(ByVal oBox As Form, ByVal sButton As String)
        oBox.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sButton).PerformClick()
    End Sub

    ''' <summary>Runs open, answers the message box it shows with sButton, and returns that box.</summary>
    Public Function Answered(ByVal open As Action, ByVal sButton As String) As Form
        Dim oAnswered As Form = Nothing
        WhileModal(open,
            Function()
                oAnswered = MessageBoxForm()
                If oAnswered Is Nothing Then Return False
                Answer(oAnswered, sButton)
                Return True
            End Function)
        Return oAnswered
    End Function

    ''' <summary>Calls one of the program's private methods.</summary>
    Public Function Invoke(ByVal o As Object, ByVal sName As String, ParamArray args As Object()) As Object
        Return o.GetType().GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(o, args)
    End Function

    Public Function Logs(ByVal oMain As frmMain) As List(Of String)
        Return oMain.lbx_Logs.Items.Cast(Of String).ToList()
    End Function

End Module
