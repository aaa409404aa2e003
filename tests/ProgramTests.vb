Imports System.Reflection

''' <summary>
''' Each test starts its own RunningApp inside a Using block, so the program has ended before the
''' next test starts it again. These tests run one after another because of the assembly attribute
''' in the harness.
''' </summary>
Public Class ProgramTests

    ''' <summary>
    ''' A saved game; its address has nothing listening, so fetching fails at once.
    ''' </summary>
    Private Shared Function SavedGame() As clsSettings
        Return New clsSettings With {.gameID = "901", .seasonID = "2026", .HomeTeamLinkID = "11", .HomeTeamABV = "LPL",
                                     .AwayTeamLinkID = "12", .APIBaseURL = "http://127.0.0.1:" & StandIn.FreePort() & "/scorebook/api"}
    End Function

    <Fact>
    Public Sub MainWindowOpens()
        Using app As New RunningApp()
            ' Run goes through Main.Invoke, so the form is read on the program's own thread, not
            ' on the test thread.
            Assert.Equal("Scorebook API Fetch", app.Run(Function() app.Main.Text))
            Assert.True(app.Run(Function() app.Main.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub SavedSettingsFillTheBoxesAndArmTheAutoStart()
        Using app As New RunningApp(SavedGame())
            Dim m As frmMain = app.Main
            ' The expected values follow the order the boxes are read in (season first, then
            ' game), not the order the settings were built in.
            Assert.Equal({"2026", "901", "11", "LPL", "12"}, app.Run(Function() {m.txtSeaonID.Text, m.txtGameID.Text, m.txtHomeID.Text, m.txtHomeABV.Text, m.txtAwayID.Text}))
            ' Loaded settings arm only the countdown; fetching waits until the countdown ends.
            Assert.True(app.Run(Function() m.tmrAutoStart.Enabled))
            Assert.False(app.Run(Function() m.tmrFetch.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub AutoStartShowsOnlyItsLastFiveSecondsThenStartsFetching()
        Using app As New RunningApp(SavedGame())
            Dim m As frmMain = app.Main
            ' OnTick is a protected member of the WinForms Timer, so it is reached by reflection.
            ' Invoking it raises Tick at once, without waiting for the interval.
            Dim onTick As MethodInfo = GetType(Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' All fifteen ticks run inside one Invoke, so no real tick of the countdown can run
            ' between them and shift the titles.
            Dim titles As String() = app.Run(Function() Enumerable.Range(1, 15).Select(Function(i)
                                                                                           onTick.Invoke(m.tmrAutoStart, {EventArgs.Empty})
                                                                                           Return m.Text
                                                                                       End Function).ToArray())
            ' Only titles that start with "Starts" are compared, so ticks with any other title
            ' drop out. The five that remain must count down from 5 to 1 in order.
            Assert.Equal({"Starts in [5] Seconds", "Starts in [4] Seconds", "Starts in [3] Seconds", "Starts in [2] Seconds", "Starts in [1] Seconds"},
                         titles.Where(Function(t) t.StartsWith("Starts")))
            ' After the last tick the title is back to the program's name.
            Assert.Equal("Scorebook API Fetch", titles.Last())
            Assert.False(app.Run(Function() m.tmrAutoStart.Enabled))
            ' Nothing listens at the saved address, so only the first request line in the log
            ' proves that fetching began.
            Assert.True(RunningApp.WaitFor(Function() app.LogLines().Any(Function(l) l.Contains("Requesting Home Roster"))))
        End Using
    End Sub

    <Theory>
    <InlineData(Nothing, "Error 101")>
    <InlineData("not xml", "Error 102")>
    Public Sub MissingOrUnreadableSettingsArmNothing(ByVal settingsText As String, ByVal sError As String)
        ' With no settings and no text, the folder holds no settings file, which gives Error 101.
        ' The text "not xml" is written as the file and cannot be deserialized, which gives Error
        ' 102.
        Using app As New RunningApp(settingsText:=settingsText)
            Assert.Contains(app.LogLines(), Function(l) l.Contains("[ERROR] ") AndAlso l.Contains(sError))
            Assert.False(app.Run(Function() app.Main.tmrAutoStart.Enabled))
            ' A failed load leaves the boxes empty as well as the countdown off.
            Assert.Equal("", app.Run(Function() app.Main.txtGameID.Text))
        End Using
    End Sub

    <Fact>
    Public Sub MessagesReachTheListAndLogFileAndClearLogEmptiesTheList()
        Using app As New RunningApp()
            app.Run(Sub()
                        app.Main.AddLogMessage("a note")
                        ' The second argument, True, marks the message as an error, which shows as
                        ' [ERROR] instead of [NOTE ].
                        app.Main.AddLogMessage("a failure", True)
                    End Sub)
            Dim lines As String() = app.LogLines()
            ' The list already starts with the Error 101 line, because no settings file was
            ' written. That is why the lines are counted from the end.
            Assert.EndsWith("> [NOTE ] a note", lines(lines.Length - 2))
            Assert.EndsWith("> [ERROR] a failure", lines.Last())
            Dim sLogFile As String = Path.Combine(app.Folder, "Log.txt")
            ' RunningApp deletes the data folder first, so Log.txt holds exactly the lines of this
            ' run, in the same order as the list.
            Assert.Equal(lines, File.ReadAllLines(sLogFile))
            app.Run(Sub() app.Main.btnClearLog.PerformClick())
            Assert.Empty(app.LogLines())
            ' Clear Log empties only the list; the file keeps every line.
            Assert.Equal(lines, File.ReadAllLines(sLogFile))
        End Using
    End Sub

    <Fact>
    Public Sub LogListStartsAgainPastAThousandLinesWhileTheFileKeepsThemAll()
        Using app As New RunningApp()
            ' The list already holds the Error 101 line.
            app.Run(Sub()
                        ' With the Error 101 line, this writes 1002 lines in all: one error plus
                        ' 1001 notes.
                        For i As Integer = 1 To 1001
                            app.Main.AddLogMessage("line " & i)
                        Next
                    End Sub)
            Assert.EndsWith("line 1001", Assert.Single(app.LogLines()))
            Assert.Equal(1002, File.ReadAllLines(Path.Combine(app.Folder, "Log.txt")).Length)
        End Using
    End Sub

    <Fact>
    Public Sub StartStopSavesTheSettingsTogglesFetchingAndStopsTheAutoStart()
        Using app As New RunningApp(SavedGame())
            ' The settings file is deleted first, so the assertion on the saved gameID proves that
            ' Start/Stop wrote the file again.
            File.Delete(app.SettingsFile)
            Dim m As frmMain = app.Main
            ' Both clicks in one call, so no fetch tick runs between them.
            Dim states As Boolean() = app.Run(Function()
                                                  m.btnStartStop.PerformClick()
                                                  Dim running As Boolean = m.tmrFetch.Enabled, countdown As Boolean = m.tmrAutoStart.Enabled
                                                  m.btnStartStop.PerformClick()
                                                  Return {running, countdown, m.tmrFetch.Enabled}
                                              End Function)
            ' The first click turns fetching on and the countdown off; the second click turns
            ' fetching off again.
            Assert.Equal({True, False, False}, states)
            Assert.Equal("901", app.SavedSettings().gameID)
        End Using
    End Sub

    <Fact>
    Public Sub CloseByTheProgramDoesNotAsk()
        Using app As New RunningApp()
            ' Exit is posted to the program's thread. If the program asked a question here, it
            ' would never end, and WaitFor would throw after 30 seconds.
            app.Main.BeginInvoke(New Action(AddressOf Application.Exit))
            RunningApp.WaitFor(Function() app.Ended, 30)
        End Using
    End Sub

    <Fact>
    Public Sub CloseByTheUserAsksAndNoKeepsTheWindow()
        Using app As New RunningApp()
            ' BeginInvoke does not wait for the close, so the test thread stays free to answer the
            ' message box that Close opens.
            app.Main.BeginInvoke(New Action(AddressOf app.Main.Close))
            app.Answer("No")
            Assert.True(app.Run(Function() app.Main.Visible))
            app.Main.BeginInvoke(New Action(AddressOf app.Main.Close))
            app.Answer("Yes")
            RunningApp.WaitFor(Function() app.Ended, 30)
        End Using
    End Sub

    <Fact>
    Public Sub OpenOutputFolderStartsExplorerWithTheProgramsFolder()
        ' An explorer.exe of the test's own, first on PATH, that records what it was given.
        Dim sBin As String = Path.Combine(Path.GetTempPath(), "sbexplorer-" & Guid.NewGuid().ToString("N"))
        Dim sRecord As String = Path.Combine(sBin, "opened.txt")
        ' The script writes to a .tmp file and then moves it, so the test never reads a record
        ' that is only half written.
        Directory.CreateDirectory(sBin)
        ' Connect is called before chmod starts another process, as the harness requires.
        RunningApp.Connect()
        File.WriteAllText(Path.Combine(sBin, "explorer.exe"), "#!/bin/sh" & vbLf & "printf '%s' ""$*"" > '" & sRecord & ".tmp' && mv '" & sRecord & ".tmp' '" & sRecord & "'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(sBin, "explorer.exe")).WaitForExit()
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The bin folder goes first on PATH, so the program starts this script and not any other
        ' explorer.exe.
        Environment.SetEnvironmentVariable("PATH", sBin & ":" & sPath)
        Try
            Using app As New RunningApp()
                app.Run(Sub() app.Main.btnOpenOutput.PerformClick())
                ' Mono's Process.Start reads the arguments as a shell would, so the backslashes are
                ' gone by the time explorer.exe runs.
                Assert.Equal((Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\ScorebookAPI").Replace("\", ""),
                             RunningApp.WaitFor(Function() If(File.Exists(sRecord), File.ReadAllText(sRecord), Nothing)))
            End Using
        Finally
            ' PATH is restored in Finally, so later tests never start the recording script.
            Environment.SetEnvironmentVariable("PATH", sPath)
        End Try
    End Sub

End Class
