Imports System.Collections.Concurrent
Imports System.Threading
Imports System.Xml.Serialization

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program started as its users start it, through its entry point, and driven from the test
''' thread through the main window's Invoke.
''' </summary>
Public NotInheritable Class RunningApp
    Implements IDisposable

    ''' <summary>
    ''' One thread runs the program for every test in turn, since Mono's WinForms hands every await
    ''' back to the first thread that made a control.
    ''' </summary>
    Private Shared ReadOnly starts As New BlockingCollection(Of Action)
    Public ReadOnly Folder As String
    Public ReadOnly Main As frmMain
    Private ReadOnly exited As New ManualResetEventSlim
    Private ReadOnly ui As SynchronizationContext

    Shared Sub New()
        ' Set once, before any thread of the program runs: setenv races with the program's getenv.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Path.GetTempPath(), "sbtest-" & Guid.NewGuid().ToString("N")))
        Dim connected As New ManualResetEventSlim
        Dim uiThread As New Thread(Sub()
                                       ' The first control connects the thread to the display.
                                       Call New Control().Dispose()
                                       connected.Set()
                                       For Each start As Action In starts.GetConsumingEnumerable()
                                           start()
                                       Next
                                   End Sub) With {.IsBackground = True}
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.Start()
        connected.Wait()
    End Sub

    ''' <summary>
    ''' Connects the program's thread to the display. Called before a test starts another process,
    ''' since a child process can break a connection that is being made.
    ''' </summary>
    Public Shared Sub Connect()
    End Sub

    Public ReadOnly Property SettingsFile As String
        Get
            Return Path.Combine(Folder, "ScorebookSettings.xml")
        End Get
    End Property

    ''' <summary>
    ''' Starts the program on an empty data folder of the tests' own, so a user's settings are never
    ''' touched, with the given settings file, or given text in its place.
    ''' </summary>
    Public Sub New(Optional ByVal settings As clsSettings = Nothing, Optional ByVal settingsText As String = Nothing)
        Folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ObraVia", "ScorebookAPI")
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Directory.CreateDirectory(Folder)
        If settings IsNot Nothing Then
            Using w As New StreamWriter(SettingsFile)
                Dim serializer As New XmlSerializer(GetType(clsSettings))
                serializer.Serialize(w, settings)
            End Using
        ElseIf settingsText IsNot Nothing Then
            File.WriteAllText(SettingsFile, settingsText)
        End If
        starts.Add(Sub()
                       Try
                           GetType(frmMain).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
                       Finally
                           exited.Set()
                       End Try
                   End Sub)
        ' Mono gives a form its handle before Load and names the form's thread only after Load, and
        ' until then Invoke runs on the calling thread.
        Main = WaitFor(Function() Application.OpenForms.OfType(Of frmMain).FirstOrDefault(Function(f) f.IsHandleCreated AndAlso f.InvokeRequired AndAlso Not f.IsDisposed))
        ui = Run(Function() SynchronizationContext.Current)
    End Sub

    Public Function Run(Of T)(ByVal f As Func(Of T)) As T
        Return CType(Main.Invoke(f), T)
    End Function

    Public Sub Run(ByVal a As Action)
        Main.Invoke(a)
    End Sub

    ''' <summary>
    ''' Polls until f gives something other than Nothing or False, for at most the given seconds.
    ''' </summary>
    Public Shared Function WaitFor(Of T)(ByVal f As Func(Of T), Optional ByVal seconds As Integer = 60) As T
        Dim deadline As DateTime = DateTime.Now.AddSeconds(seconds)
        Do
            Dim v As T = f()
            If Not EqualityComparer(Of T).Default.Equals(v, Nothing) Then Return v
            If DateTime.Now > deadline Then Throw New TimeoutException("condition not met in " & seconds & " s")
            Thread.Sleep(50)
        Loop
    End Function

    ''' <summary>
    ''' Waits for a window of the given kind that the program opens on its own thread.
    ''' </summary>
    Public Function WaitForWindow(Of TForm As Form)(Optional ByVal match As Func(Of TForm, Boolean) = Nothing) As TForm
        Return WaitFor(Function() Run(Function() Application.OpenForms.OfType(Of TForm).FirstOrDefault(Function(f) match Is Nothing OrElse match(f))))
    End Function

    ''' <summary>
    ''' Answers the program's message box with the button of that text.
    ''' </summary>
    Public Sub Answer(ByVal sButton As String)
        Dim box As Form = WaitForWindow(Of Form)(Function(f) f.GetType().Name = "MessageBoxForm")
        Run(Sub() box.Controls.OfType(Of Button).First(Function(b) b.Text = sButton).PerformClick())
        ' Until the box is hidden, its own loop may still run what the test sends next.
        WaitFor(Function() Run(Function() Not box.Visible))
    End Sub

    ''' <summary>
    ''' Clicks New Game without waiting for it, and returns the Find Games dialog it opens.
    ''' </summary>
    Public Function OpenFindGames() As diaFindGames
        Main.BeginInvoke(New Action(AddressOf Main.btnFindGameID.PerformClick))
        Return WaitForWindow(Of diaFindGames)()
    End Function

    Public Function SavedSettings() As clsSettings
        Using r As New StreamReader(SettingsFile)
            Return New XmlSerializer(GetType(clsSettings)).Deserialize(r)
        End Using
    End Function

    ''' <summary>
    ''' Waits for SB_BSE_Export.xml to hold a game that matches, read on the program's thread so
    ''' that it is never read half written.
    ''' </summary>
    Public Function WaitForExport(ByVal match As Func(Of game, Boolean)) As game
        Dim sExport As String = Path.Combine(Folder, "SB_BSE_Export.xml")
        Return WaitFor(Function() Run(Function()
                                          If Not File.Exists(sExport) Then Return Nothing
                                          Using r As New StreamReader(sExport)
                                              Dim g As game = New XmlSerializer(GetType(game)).Deserialize(r)
                                              Return If(match(g), g, Nothing)
                                          End Using
                                      End Function))
    End Function

    Public Function LogLines() As String()
        Return Run(Function() Main.lstLog.Items.Cast(Of String).ToArray())
    End Function

    Public ReadOnly Property Ended As Boolean
        Get
            Return exited.IsSet
        End Get
    End Property

    ''' <summary>
    ''' Ends the program. Mono sends Exit's quit message to the main window, and it is lost when the
    ''' window is already gone by then, so a later try sends it to no window.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim tries As Integer = 0
        WaitFor(Function()
                    tries += 1
                    If exited.IsSet Then
                        Return True
                    ElseIf tries = 1 Then
                        ui.Post(Sub(state) Application.Exit(), Nothing)
                    Else
                        ui.Post(Sub(state)
                                    Global.Scorebook_API_Fetch.My.MyProject.Application.ApplicationContext.MainForm = Nothing
                                    Application.ExitThread()
                                End Sub, Nothing)
                    End If
                    Return exited.Wait(2000)
                End Function, 30)
    End Sub

End Class

''' <summary>
''' The stand-in Scorebook API from stubs/, started on a free loopback port for the tests that use it.
''' </summary>
Public NotInheritable Class StandIn
    Implements IDisposable

    Public ReadOnly BaseURL As String
    Private ReadOnly server As Process

    Public Sub New()
        RunningApp.Connect()
        Dim port As Integer = FreePort()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScorebookAPI.exe")
        server = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Its first line comes once it listens.
        server.StandardOutput.ReadLine()
        BaseURL = "http://127.0.0.1:" & port & "/scorebook/api"
    End Sub

    Public Shared Function FreePort() As Integer
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
    End Function

    Public Function Game(ByVal sGameID As String, ByVal sSeasonID As String, ByVal sHomeID As String, ByVal sHomeABV As String, ByVal sAwayID As String) As clsSettings
        Return New clsSettings With {.gameID = sGameID, .seasonID = sSeasonID, .HomeTeamLinkID = sHomeID, .HomeTeamABV = sHomeABV,
                                     .AwayTeamLinkID = sAwayID, .APIBaseURL = BaseURL}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
    End Sub

End Class
