' Polls a web statistics API for one selected game and keeps a home and away roster with season,
' lineup and live batting data in the shared _game object. After each update it writes that object
' to an XML export file. Saved XML settings fill _game on load, and an optional countdown then
' starts polling. The find-game button clears everything, lets a dialog supply a new game, and
' saves it back. Each fetch tick runs request methods that download JSON and pass it to parse
' methods, which upsert players by id into the team lists. Rosters must be loaded before season
' stats and lineups, because those later steps only touch players already in the lists.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Net.Http
Imports Newtonsoft.Json.Linq

''' <summary>
''' Form that owns the settings, the game model and both timers. Fetching, parsing and exporting all
''' run through the async timer handler, whose continuations resume on the form's thread.
''' </summary>
Public Class frmMain

    '-------------------------------------------------------------------------------------------------
    ' Global 
    '-------------------------------------------------------------------------------------------------
    Private sSettingPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\ScorebookAPI"
    ''' <summary>
    ''' Same folder as the settings. Load appends the export file name, and ExportGameXML overwrites
    ''' that file on each write.
    ''' </summary>
    Private sExportPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\ScorebookAPI"
    ''' <summary>
    ''' Stays a folder path. The request methods append a fixed JSON file name to it when debug
    ''' samples are enabled.
    ''' </summary>
    Private sSamplePath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\ScorebookAPI"
    ''' <summary>
    ''' Already a full file path. Load hands it to the log writer before settings loading can log
    ''' anything.
    ''' </summary>
    Private sLogPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\ScorebookAPI\Log.txt"
    ''' <summary>
    ''' Replaced as a whole when a settings file deserializes. Its fields are copied into _game on
    ''' load and refilled from _game after a game is picked.
    ''' </summary>
    Public mySettings As New clsSettings
    Private LOG As New clsLog
    ''' <summary>
    ''' Shared model that every parser writes into and ExportGameXML serializes. btnFindGameID
    ''' replaces it with a new instance, which discards all players.
    ''' </summary>
    Public _game As New game
    ''' <summary>
    ''' Remaining auto-start ticks. It counts down from 15 and is never reset, so the countdown runs
    ''' once per program start.
    ''' </summary>
    Private iAutoStartCountDown = 15
    ''' <summary>
    ''' Second of the minute (0 to 59) of the last handled fetch. The value -1 means nothing has
    ''' been fetched yet, and it makes the next tick do the full roster, stats and lineup load.
    ''' </summary>
    Private iLastUpdateSecond As Integer = -1

    ''' <summary>
    ''' One client shared by every request for the life of the process, built by the function below
    ''' during shared initialization.
    ''' </summary>
    Private Shared ReadOnly _http As HttpClient = CreateHttpClient()
    Private Shared Function CreateHttpClient() As HttpClient
        ' Sets the process-wide protocol setting to TLS 1.2 before the client is built. A request
        ' that runs past the 30-second timeout ends in an exception, which SendHTTPWebRequest
        ' turns into an empty result.
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        Return New HttpClient() With {
            .Timeout = TimeSpan.FromSeconds(30)
        }
    End Function

    ''' <summary>
    ''' Creates the settings folder, finishes the file paths, then copies saved settings into _game
    ''' and the text boxes. The auto-start countdown begins only if the settings file exists and
    ''' deserializes. Otherwise the user must pick a game or press start.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If Not Directory.Exists(sSettingPath) Then Directory.CreateDirectory(sSettingPath)
        ' Order matters here. The folder check must run on the bare folder, and
        ' ReadGlobProgramSettings reads sSettingPath, so the file name has to be appended before
        ' that call.
        sSettingPath = sSettingPath & "\ScorebookSettings.xml"
        sExportPath = sExportPath & "\SB_BSE_Export.xml"
        LOG.LogLoc = sLogPath
        'check for global settings
        If ReadGlobProgramSettings() Then

            '  load data
            _game.awayteam.teamlinkid = mySettings.AwayTeamLinkID
            ' Team names go into _game so the export carries them, but no text box shows them.
            _game.awayteam.teamname = mySettings.AwayTeamName
            txtAwayID.Text = _game.awayteam.teamlinkid
            _game.gameID = mySettings.gameID
            txtGameID.Text = _game.gameID
            _game.hometeam.teamlinkid = mySettings.HomeTeamLinkID
            txtHomeID.Text = _game.hometeam.teamlinkid
            _game.hometeam.teamname = mySettings.HomeTeamName
            _game.hometeam.abv = mySettings.HomeTeamABV
            txtHomeABV.Text = _game.hometeam.abv
            _game.seasonID = mySettings.seasonID
            txtSeaonID.Text = _game.seasonID

            ' Once the countdown reaches zero, auto-start hands off to tmrFetch, unless the
            ' start/stop or find-game button disables it first.
            tmrAutoStart.Enabled = True
            AddLogMessage("Previous Settings Loaded. Starting AutoStart Timer..")
        End If

    End Sub

    Private Sub btnOpenOutput_Click(sender As Object, e As EventArgs) Handles btnOpenOutput.Click
        ' The folder path is built again here rather than taken from sSettingPath or sExportPath,
        ' because after Load those fields end in file names.
        Process.Start("explorer.exe", Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\ObraVia\ScorebookAPI")
    End Sub

    Private Sub btnClearLog_Click(sender As Object, e As EventArgs) Handles btnClearLog.Click
        ' Clears only the on-screen list. Lines already written to the log file stay.
        lstLog.Items.Clear()
    End Sub

    Private Sub btnStartStop_Click(sender As Object, e As EventArgs) Handles btnStartStop.Click
        ' Saves current settings, then flips polling on or off. Pressing it during the countdown
        ' also switches auto-start off, so the countdown cannot enable fetching again afterwards.
        SaveToSettings()
        tmrFetch.Enabled = Not tmrFetch.Enabled
        If tmrAutoStart.Enabled Then tmrAutoStart.Enabled = False
        AddLogMessage("Running = " & tmrFetch.Enabled.ToString)
    End Sub

    ''' <summary>
    ''' Asks for confirmation only when the close reason's name contains "user", that is, when the
    ''' user closes the window. Other reasons close without a prompt. Answering No cancels the close
    ''' so polling keeps running.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e IsNot Nothing Then
            If e.CloseReason <> CloseReason.None Then
                If e.CloseReason.ToString.ToLower.Contains("user") Then
                    Dim closeResult = MessageBox.Show("Are you sure you want to close? " &
                                  "App should be running to read stats.",
                                  "Confirm Close", MessageBoxButtons.YesNo)
                    If (closeResult = DialogResult.Cancel) Or (closeResult = DialogResult.No) Then
                        e.Cancel = True
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub tmrAutoStart_Tick(sender As Object, e As EventArgs) Handles tmrAutoStart.Tick
        ' Each tick lowers the countdown by one. Starting from 15, ticks one to nine change
        ' nothing visible. Tick ten shows "Starts in [5] Seconds" and tick fourteen shows [1].
        ' Tick fifteen reaches 0, restores the title, stops this timer and enables tmrFetch.
        iAutoStartCountDown += -1
        If iAutoStartCountDown <= 5 And iAutoStartCountDown > 0 Then
            Me.Text = "Starts in [" & iAutoStartCountDown.ToString & "] Seconds"
        ElseIf iAutoStartCountDown <= 0 Then
            tmrAutoStart.Enabled = False
            Me.Text = "Scorebook API Fetch"
            tmrFetch.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Each message goes to both the on-screen list and the log file. It gets a short-time stamp
    ''' and a [NOTE ] or [ERROR] tag padded to the same width. The list is cleared once it holds
    ''' more than 1000 lines: it grows to 1001, then restarts with just the new line. The file is
    ''' not trimmed here.
    ''' </summary>
    Public Sub AddLogMessage(sMSG As String, Optional ByVal IsError As Boolean = False)
        '  limit to 1k lines
        If lstLog.Items.Count > 1000 Then
            lstLog.Items.Clear()
        End If
        Dim sLogMSG As String = Format(Now(), "Short Time") & " > "
        If IsError Then
            sLogMSG = sLogMSG & "[ERROR] " & sMSG
        Else
            sLogMSG = sLogMSG & "[NOTE ] " & sMSG
        End If
        lstLog.Items.Add(sLogMSG)
        ' Selecting the newest item scrolls the list so the latest message stays in view.
        lstLog.SelectedIndex = lstLog.Items.Count - 1
        '  write to log file
        LOG.AddMSG(sLogMSG, IsError)
    End Sub

    ''' <summary>
    ''' Loads mySettings from the settings file and reports success. It returns False when the file
    ''' is missing (logged as error 101). It also returns False when opening or deserializing
    ''' throws, logging the exception text and then error 102. A file that deserializes to Nothing
    ''' keeps the previous mySettings but still returns True.
    ''' </summary>
    Public Function ReadGlobProgramSettings() As Boolean
        Dim myDeserializedSettings As New clsSettings
        Dim reader As System.IO.StreamReader = Nothing
        Dim bHasError As Boolean = False

        If File.Exists(sSettingPath) Then
            Try
                ' The serializer is built from clsSettings' runtime type, so the file must match
                ' that class's public members. SaveToSettings writes it with the same type.
                Dim xmlS As XmlSerializer =
                New XmlSerializer(myDeserializedSettings.GetType)
                reader = New System.IO.StreamReader(sSettingPath)
                ' Deserialize returns Object, and the assignment relies on implicit conversion to
                ' clsSettings.
                myDeserializedSettings = xmlS.Deserialize(reader)
                If myDeserializedSettings IsNot Nothing Then
                    mySettings = myDeserializedSettings
                End If
                reader.Close()
                reader.Dispose()
            Catch ex As Exception
                ' The null-conditional close covers a failure in the StreamReader constructor
                ' itself, while reader is still Nothing.
                reader?.Close()
                If ex.Message IsNot Nothing Then
                    AddLogMessage("Error Deserializing Settings: " & ex.Message.ToString, True)
                Else
                    AddLogMessage("Error Deserializing Settings: ", True)
                End If
                bHasError = True
            End Try
            If bHasError Then AddLogMessage("modGlobals->ReadGlobProgramSettings Error 102 - Error reading settings file", True)
        Else
            AddLogMessage("modGlobals->ReadGlobProgramSettings Error 101 - Settings File does not exist", True)
            bHasError = True
        End If
        reader = Nothing
        myDeserializedSettings = Nothing
        Return Not bHasError
    End Function
    '-------------------------------------------------------------------------------------------------
    ' Control Section  
    '-------------------------------------------------------------------------------------------------
    Private Sub SaveToSettings()
        ' Writes mySettings as held in memory. The text boxes are not read back, so only what Load
        ' or the find-game flow put into mySettings is stored.
        SerializeXmlData(sSettingPath, mySettings)
    End Sub

    Private Sub btnFindGameID_Click(sender As Object, e As EventArgs) Handles btnFindGameID.Click
        ' Stops both timers, wipes _game, the settings and the text boxes, and saves the blank
        ' settings before showing the picker. Because the saved file is already empty, closing the
        ' picker without a choice leaves no game for the next start to auto-run.
        tmrAutoStart.Enabled = False
        tmrFetch.Enabled = False
        AddLogMessage(" ")
        AddLogMessage("Clear Values..")
        _game = New game
        mySettings.AwayTeamLinkID = String.Empty
        mySettings.AwayTeamName = String.Empty
        mySettings.gameID = String.Empty
        mySettings.HomeTeamLinkID = String.Empty
        mySettings.HomeTeamName = String.Empty
        mySettings.HomeTeamABV = String.Empty
        mySettings.seasonID = String.Empty
        ' Resetting to -1 makes the next fetch tick treat the game as new and run the full roster,
        ' stats and lineup load.
        iLastUpdateSecond = -1
        txtAwayID.Text = String.Empty
        txtHomeID.Text = String.Empty
        txtHomeABV.Text = String.Empty
        txtGameID.Text = String.Empty
        txtSeaonID.Text = String.Empty
        SaveToSettings()

        Dim dlgFindGames = New diaFindGames()
        dlgFindGames.ShowDialog(Me)
        ' _game was replaced with an empty instance above, so both IDs are non-empty only if they
        ' were set while the dialog was open. Only then are the choices and the dialog's softball
        ' flag copied into settings and saved. VB's And evaluates both sides.
        If Not String.IsNullOrEmpty(_game.gameID) And Not String.IsNullOrEmpty(_game.seasonID) Then
            mySettings.SoftballGame = dlgFindGames._SelectedSportSoftball
            mySettings.AwayTeamLinkID = _game.awayteam.teamlinkid
            mySettings.AwayTeamName = _game.awayteam.teamname
            txtAwayID.Text = _game.awayteam.teamlinkid
            mySettings.gameID = _game.gameID
            txtGameID.Text = _game.gameID

            mySettings.HomeTeamLinkID = _game.hometeam.teamlinkid
            txtHomeID.Text = _game.hometeam.teamlinkid
            mySettings.HomeTeamName = _game.hometeam.teamname
            mySettings.HomeTeamABV = _game.hometeam.abv
            txtHomeABV.Text = _game.hometeam.abv
            mySettings.seasonID = _game.seasonID
            txtSeaonID.Text = _game.seasonID
            SaveToSettings()
        End If
        ' ShowDialog does not dispose the form when it closes, so it is closed and disposed here,
        ' after its softball flag has been read.
        dlgFindGames.Close()
        dlgFindGames.Dispose()

        ' Only gameID is checked here. Confirming starts tmrFetch at once, while the auto-start
        ' timer stays off.
        If Not String.IsNullOrEmpty(_game.gameID) Then
            If MsgBox("Start?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                tmrFetch.Start()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Parses a roster response and upserts each listed player into the home team. The four
    ''' position groups are read in order. A player listed in more than one group is upserted again,
    ''' and later groups overwrite earlier fields. A group absent from the JSON is skipped. Any
    ''' exception logs its message and ends the whole method, so players after a bad entry are not
    ''' processed.
    ''' </summary>
    Private Sub ProcessHomeTeamRoster(ByVal sJSON As String)
        Dim json As JObject = Nothing
        AddLogMessage("Process Home Roster...")
        '---------------------------------------------
        Dim bHasError As Boolean
        Dim sError As String = ""
        Try
            json = JObject.Parse(sJSON)
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    sError = ex.Message
                End If
            End If
            bHasError = True
        End Try
        '---------------------------------------------
        If bHasError Then
            AddLogMessage(sError, True)
            Exit Sub
        End If
        '---------------------------------------------
        'rosters
        Dim jsonRosterPath As New List(Of String)
        jsonRosterPath.Add("$.teamRoster.roster.pitchers")
        jsonRosterPath.Add("$.teamRoster.roster.catchers")
        jsonRosterPath.Add("$.teamRoster.roster.infielders")
        jsonRosterPath.Add("$.teamRoster.roster.outfielders")
        Dim sRosterPath As String = String.Empty
        '-----------------------------------------------
        For Each sRosterPath In jsonRosterPath
            ' Comparing a string with Nothing in VB treats Nothing as an empty string, so this
            ' skips only empty path entries.
            If sRosterPath <> Nothing Then
                Dim arrRoster As JArray = Nothing
                Try
                    ' SelectToken returns Nothing when the path is absent, and the null check
                    ' below skips that group. A token that is not an array makes the cast throw,
                    ' which aborts the method.
                    arrRoster = CType(json.SelectToken(sRosterPath), JArray)
                Catch ex As Exception
                    If ex IsNot Nothing Then
                        If ex.Message IsNot Nothing Then
                            sError = ex.Message
                        End If
                    End If
                    bHasError = True
                End Try
                If bHasError Then
                    AddLogMessage(sError, True)
                    Exit Sub
                End If
                If (arrRoster IsNot Nothing) Then
                    If arrRoster.Count > 0 Then
                        Dim I As Integer = 0
                        Dim iCt As Integer = arrRoster.Count - 1
                        For I = 0 To iCt
                            Try
                                Dim player As JObject = Nothing
                                ' Each element is reparsed from its text into a standalone JObject
                                ' before its fields are read. An element that is not an object
                                ' throws here.
                                player = JObject.Parse(arrRoster(I).ToString)
                                ' Removes only leading and trailing braces from each value's text.
                                ' Plain scalar values pass through unchanged.
                                Dim sTrimChars() As Char = New Char() {"{"c, "}"c}
                                Dim rPlayer As New player
                                ' An entry without an id key yields Nothing and is skipped
                                ' silently, and so is an empty id.
                                rPlayer.playerid = CType(player.SelectToken("id"), String)
                                If rPlayer.playerid IsNot Nothing Then
                                    If Not String.IsNullOrEmpty(rPlayer.playerid) Then
                                        rPlayer.playerid = CType(player.SelectToken("id"), String)
                                        ' Every one of these keys must exist. A missing key gives
                                        ' Nothing from SelectToken, ToString then throws, and the
                                        ' catch logs it and ends processing of the whole response.
                                        rPlayer.position = player.SelectToken("position").ToString.Trim(sTrimChars)
                                        rPlayer.jersey = player.SelectToken("number").ToString.Trim(sTrimChars)
                                        rPlayer.fname = player.SelectToken("firstname").ToString.Trim(sTrimChars)
                                        rPlayer.lname = player.SelectToken("lastname").ToString.Trim(sTrimChars)
                                        rPlayer.bats = player.SelectToken("bats_throws").ToString.Trim(sTrimChars)
                                        rPlayer.hometown = player.SelectToken("hometown").ToString.Trim(sTrimChars)
                                        ' Derived display names. For example, id 45 with firstname
                                        ' First and lastname Last gives playername "First Last"
                                        ' and rostername "[45]First Last".
                                        rPlayer.playername = rPlayer.fname & " " & rPlayer.lname
                                        rPlayer.rostername = "[" & rPlayer.playerid & "]" & rPlayer.playername
                                        HomeRoster_AddOrUpdate(rPlayer)
                                    End If
                                End If
                            Catch ex As Exception
                                bHasError = True
                                If ex IsNot Nothing Then
                                    If ex.Message IsNot Nothing Then
                                        sError = ex.Message
                                    End If
                                End If
                            End Try
                            If bHasError Then
                                AddLogMessage(sError, True)
                                Exit Sub
                            End If

                        Next

                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Upserts by exact, case-sensitive playerid. An existing entry is updated field by field
    ''' rather than replaced, so its batting order, in-game flag and stats survive a roster refresh.
    ''' A new id appends the passed object itself.
    ''' </summary>
    Private Sub HomeRoster_AddOrUpdate(ByVal rosterPlayer As player)
        If _game IsNot Nothing Then
            If _game.hometeam IsNot Nothing Then
                AddLogMessage("HomeRoster_AddOrUpdate " & rosterPlayer.rostername)
                Dim bHasPlayer As Boolean
                Try
                    ' Any exception from the lookup counts as "not found", which sends the player
                    ' to the add branch.
                    bHasPlayer = _game.hometeam.players.Any(Function(p) p.playerid = rosterPlayer.playerid)
                Catch ex As Exception
                    bHasPlayer = False
                End Try
                If bHasPlayer Then
                    Dim index As Integer = _game.hometeam.players.FindIndex(Function(p) p.playerid = rosterPlayer.playerid)
                    If index >= 0 Then
                        AddLogMessage("Update " & rosterPlayer.rostername & " " & rosterPlayer.playerid)
                        _game.hometeam.players(index).bats = rosterPlayer.bats
                        _game.hometeam.players(index).fname = rosterPlayer.fname
                        _game.hometeam.players(index).hometown = rosterPlayer.hometown
                        _game.hometeam.players(index).jersey = rosterPlayer.jersey
                        _game.hometeam.players(index).lname = rosterPlayer.lname
                        _game.hometeam.players(index).playername = rosterPlayer.playername
                        _game.hometeam.players(index).position = rosterPlayer.position
                        _game.hometeam.players(index).rostername = rosterPlayer.rostername
                    End If
                Else
                    AddLogMessage("Add " & rosterPlayer.rostername & " " & rosterPlayer.playerid)
                    _game.hometeam.players.Add(rosterPlayer)
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Away counterpart of ProcessHomeTeamRoster. It reads the same four paths with the same
    ''' required keys, feeds AwayRoster_AddOrUpdate, and stops at the first error.
    ''' </summary>
    Private Sub ProcessAwayTeamRoster(ByVal sJSON As String)
        Dim json As JObject = Nothing
        AddLogMessage("Process Away Roster...")
        '---------------------------------------------
        Dim bHasError As Boolean
        Dim sError As String = ""
        Try
            json = JObject.Parse(sJSON)
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    sError = ex.Message
                End If
            End If
            bHasError = True
        End Try
        '---------------------------------------------
        If bHasError Then
            AddLogMessage(sError, True)
            Exit Sub
        End If
        '---------------------------------------------
        'rosters
        Dim jsonRosterPath As New List(Of String)
        jsonRosterPath.Add("$.teamRoster.roster.pitchers")
        jsonRosterPath.Add("$.teamRoster.roster.catchers")
        jsonRosterPath.Add("$.teamRoster.roster.infielders")
        jsonRosterPath.Add("$.teamRoster.roster.outfielders")
        Dim sRosterPath As String = String.Empty
        '-----------------------------------------------
        For Each sRosterPath In jsonRosterPath
            If sRosterPath <> Nothing Then
                Dim arrRoster As JArray = Nothing
                Try
                    arrRoster = CType(json.SelectToken(sRosterPath), JArray)
                Catch ex As Exception
                    If ex IsNot Nothing Then
                        If ex.Message IsNot Nothing Then
                            sError = ex.Message
                        End If
                    End If
                    bHasError = True
                End Try
                If bHasError Then
                    AddLogMessage(sError, True)
                    Exit Sub
                End If
                If (arrRoster IsNot Nothing) Then
                    If arrRoster.Count > 0 Then
                        Dim I As Integer = 0
                        Dim iCt As Integer = arrRoster.Count - 1
                        For I = 0 To iCt
                            Try
                                Dim player As JObject = Nothing
                                player = JObject.Parse(arrRoster(I).ToString)
                                Dim sTrimChars() As Char = New Char() {"{"c, "}"c}
                                Dim rPlayer As New player
                                rPlayer.playerid = CType(player.SelectToken("id"), String)
                                If rPlayer.playerid IsNot Nothing Then
                                    If Not String.IsNullOrEmpty(rPlayer.playerid) Then
                                        rPlayer.playerid = CType(player.SelectToken("id"), String)
                                        rPlayer.position = player.SelectToken("position").ToString.Trim(sTrimChars)
                                        rPlayer.jersey = player.SelectToken("number").ToString.Trim(sTrimChars)
                                        rPlayer.bats = player.SelectToken("bats_throws").ToString.Trim(sTrimChars)
                                        rPlayer.hometown = player.SelectToken("hometown").ToString.Trim(sTrimChars)
                                        rPlayer.fname = player.SelectToken("firstname").ToString.Trim(sTrimChars)
                                        rPlayer.lname = player.SelectToken("lastname").ToString.Trim(sTrimChars)
                                        rPlayer.playername = rPlayer.fname & " " & rPlayer.lname
                                        rPlayer.rostername = "[" & rPlayer.playerid & "]" & rPlayer.playername
                                        AwayRoster_AddOrUpdate(rPlayer)
                                    End If
                                End If
                            Catch ex As Exception
                                bHasError = True
                                If ex IsNot Nothing Then
                                    If ex.Message IsNot Nothing Then
                                        sError = ex.Message
                                    End If
                                End If
                            End Try
                            If bHasError Then
                                AddLogMessage(sError, True)
                                Exit Sub
                            End If

                        Next

                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same upsert as HomeRoster_AddOrUpdate, applied to the away list. A playerid match copies the
    ''' descriptive fields into the existing entry; otherwise the player is appended.
    ''' </summary>
    Private Sub AwayRoster_AddOrUpdate(ByVal rosterPlayer As player)
        If _game IsNot Nothing Then
            If _game.awayteam IsNot Nothing Then
                AddLogMessage("AwayRoster_AddOrUpdate " & rosterPlayer.rostername)
                Dim bHasPlayer As Boolean
                Try
                    bHasPlayer = _game.awayteam.players.Any(Function(p) p.playerid = rosterPlayer.playerid)
                Catch ex As Exception
                    bHasPlayer = False
                End Try
                If bHasPlayer Then
                    Dim index As Integer = _game.awayteam.players.FindIndex(Function(p) p.playerid = rosterPlayer.playerid)
                    If index >= 0 Then
                        AddLogMessage("Update " & rosterPlayer.rostername & " " & rosterPlayer.playerid)
                        _game.awayteam.players(index).bats = rosterPlayer.bats
                        _game.awayteam.players(index).fname = rosterPlayer.fname
                        _game.awayteam.players(index).hometown = rosterPlayer.hometown
                        _game.awayteam.players(index).jersey = rosterPlayer.jersey
                        _game.awayteam.players(index).lname = rosterPlayer.lname
                        _game.awayteam.players(index).playername = rosterPlayer.playername
                        _game.awayteam.players(index).position = rosterPlayer.position
                        _game.awayteam.players(index).rostername = rosterPlayer.rostername
                    End If
                Else
                    AddLogMessage("Add " & rosterPlayer.rostername & " " & rosterPlayer.playerid)
                    _game.awayteam.players.Add(rosterPlayer)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Parses a season statistics response for the home team. Each batting or pitching entry
    ''' becomes a temporary player holding only an id and one stats block. That block is merged into
    ''' the roster entry with the same id. Stats for ids not already on the roster are ignored, so
    ''' this must run after ProcessHomeTeamRoster.
    ''' </summary>
    Private Sub ProcessHomeTeamSeasonStats(ByVal sJSON As String)
        Dim json As JObject = Nothing
        AddLogMessage("Process Home Batting Seasonal Stats...")
        '---------------------------------------------
        Dim bHasError As Boolean
        Dim sError As String = ""
        Try
            json = JObject.Parse(sJSON)
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    sError = ex.Message
                End If
            End If
            bHasError = True
        End Try
        '---------------------------------------------
        If bHasError Then
            AddLogMessage(sError, True)
            Exit Sub
        End If
        '---------------------------------------------
        'rosters
        Dim jsonRosterPath As New List(Of String)
        jsonRosterPath.Add("$.statistics.types.batting.stats")
        jsonRosterPath.Add("$.statistics.types.fielding.stats")
        jsonRosterPath.Add("$.statistics.types.pitching.stats")
        '-----------------------------------------------
        For Each sRosterPath In jsonRosterPath
            If sRosterPath <> Nothing Then
                Dim arrRoster As JArray = Nothing
                Try
                    arrRoster = CType(json.SelectToken(sRosterPath), JArray)
                Catch ex As Exception
                    If ex IsNot Nothing Then
                        If ex.Message IsNot Nothing Then
                            sError = ex.Message
                        End If
                    End If
                    bHasError = True
                End Try
                If bHasError Then
                    AddLogMessage(sError, True)
                    Exit Sub
                End If
                If (arrRoster IsNot Nothing) Then
                    If arrRoster.Count > 0 Then
                        Dim I As Integer = 0
                        Dim iCt As Integer = arrRoster.Count - 1
                        For I = 0 To iCt
                            Try
                                Dim player As JObject = Nothing
                                player = JObject.Parse(arrRoster(I).ToString)
                                Dim sTrimChars() As Char = New Char() {"{"c, "}"c}
                                ' The path text decides how an entry is read: "batting" maps the
                                ' batting keys and "pitching" maps the pitching keys.
                                If sRosterPath.ToLower.Contains("batting") Then
                                    Dim rPlayer As New player
                                    ' Stats entries use the player_id key, not the roster's id
                                    ' key. Only a missing key is skipped. An empty id still
                                    ' reaches the merge, where it finds no match unless a roster
                                    ' entry has an empty id.
                                    rPlayer.playerid = CType(player.SelectToken("player_id"), String)
                                    If rPlayer.playerid IsNot Nothing Then
                                        rPlayer.playerid = CType(player.SelectToken("player_id"), String)
                                        ' All thirteen batting keys are required, and K is stored
                                        ' as strikeouts. A missing key throws and ends the method,
                                        ' so later players and the pitching array stay unread.
                                        rPlayer.seasonbatting.ab = (player.SelectToken("AB").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.runs = player.SelectToken("R").ToString.Trim(sTrimChars)
                                        rPlayer.seasonbatting.hits = player.SelectToken("H").ToString.Trim(sTrimChars)
                                        rPlayer.seasonbatting.hr = (player.SelectToken("HR").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.rbi = (player.SelectToken("RBI").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.bb = (player.SelectToken("BB").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.so = (player.SelectToken("K").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.sf = (player.SelectToken("SF").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.sb = (player.SelectToken("SB").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.dp = (player.SelectToken("DP").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.obp = (player.SelectToken("OBP").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.slg = (player.SelectToken("SLG").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.avg = (player.SelectToken("AVG").ToString.Trim(sTrimChars))

                                        HomeRoster_AddOrUpdate_Batting(rPlayer)
                                    End If
                                ElseIf sRosterPath.ToLower.Contains("fielding") Then
                                ElseIf sRosterPath.ToLower.Contains("pitching") Then
                                    Dim rPlayer As New player
                                    rPlayer.playerid = CType(player.SelectToken("player_id"), String)
                                    If rPlayer.playerid IsNot Nothing Then
                                        rPlayer.playerid = CType(player.SelectToken("player_id"), String)
                                        ' All fifteen pitching keys are required, and a missing
                                        ' one aborts in the same way. Values stay as trimmed text,
                                        ' so figures such as IP or ERA are never converted to
                                        ' numbers.
                                        rPlayer.seasonpitching.wins = (player.SelectToken("W").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.losses = player.SelectToken("L").ToString.Trim(sTrimChars)
                                        rPlayer.seasonpitching.ip = player.SelectToken("IP").ToString.Trim(sTrimChars)
                                        rPlayer.seasonpitching.runs = player.SelectToken("R").ToString.Trim(sTrimChars)
                                        rPlayer.seasonpitching.er = player.SelectToken("ER").ToString.Trim(sTrimChars)
                                        rPlayer.seasonpitching.hits = (player.SelectToken("H").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.bb = (player.SelectToken("BB").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.so = (player.SelectToken("K").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.bf = (player.SelectToken("BF").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.games = (player.SelectToken("G").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.gs = (player.SelectToken("GS").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.cg = (player.SelectToken("CG").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.sho = (player.SelectToken("SHO").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.sv = (player.SelectToken("SV").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.era = (player.SelectToken("ERA").ToString.Trim(sTrimChars))
                                        HomeRoster_AddOrUpdate_Pitching(rPlayer)
                                    End If
                                End If
                            Catch ex As Exception
                                bHasError = True
                                If ex IsNot Nothing Then
                                    If ex.Message IsNot Nothing Then
                                        sError = ex.Message
                                    End If
                                End If
                            End Try
                            If bHasError Then
                                AddLogMessage(sError, True)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Replaces the matching roster entry's whole seasonbatting block with the parsed one. Ids with
    ''' no roster entry are logged and dropped.
    ''' </summary>
    Private Sub HomeRoster_AddOrUpdate_Batting(ByVal rosterPlayer As player)
        If _game IsNot Nothing Then
            If _game.hometeam IsNot Nothing Then
                AddLogMessage("HomeRoster_AddOrUpdate_Batting " & rosterPlayer.playerid)
                Dim bHasPlayer As Boolean
                Try
                    bHasPlayer = _game.hometeam.players.Any(Function(p) p.playerid = rosterPlayer.playerid)
                Catch ex As Exception
                    bHasPlayer = False
                End Try
                If bHasPlayer Then
                    Dim index As Integer = _game.hometeam.players.FindIndex(Function(p) p.playerid = rosterPlayer.playerid)
                    If index >= 0 Then
                        AddLogMessage("Update SeaBattting " & rosterPlayer.rostername & " " & rosterPlayer.playerid)
                        _game.hometeam.players(index).seasonbatting = rosterPlayer.seasonbatting

                    End If
                Else
                    AddLogMessage("PlayerID " & rosterPlayer.playerid & " Not in Roster.. Ignore")
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Same as the batting merge but swaps in the seasonpitching block, leaving the entry's batting
    ''' data untouched.
    ''' </summary>
    Private Sub HomeRoster_AddOrUpdate_Pitching(ByVal rosterPlayer As player)
        If _game IsNot Nothing Then
            If _game.hometeam IsNot Nothing Then
                AddLogMessage("HomeRoster_AddOrUpdate_Pitching " & rosterPlayer.playerid)
                Dim bHasPlayer As Boolean
                Try
                    bHasPlayer = _game.hometeam.players.Any(Function(p) p.playerid = rosterPlayer.playerid)
                Catch ex As Exception
                    bHasPlayer = False
                End Try
                If bHasPlayer Then
                    Dim index As Integer = _game.hometeam.players.FindIndex(Function(p) p.playerid = rosterPlayer.playerid)
                    If index >= 0 Then
                        AddLogMessage("Update SeaPitching" & rosterPlayer.rostername & " " & rosterPlayer.playerid)
                        _game.hometeam.players(index).seasonpitching = rosterPlayer.seasonpitching

                    End If
                Else
                    AddLogMessage("PlayerID " & rosterPlayer.playerid & " Not in Roster.. Ignore")
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Away counterpart of ProcessHomeTeamSeasonStats. It uses the same paths and key requirements,
    ''' also depends on the roster being loaded first, and merges through the away batting and
    ''' pitching methods.
    ''' </summary>
    Private Sub ProcessAwayTeamSeasonStats(ByVal sJSON As String)
        Dim json As JObject = Nothing
        AddLogMessage("Process Away  Seasonal Stats...")
        '---------------------------------------------
        Dim bHasError As Boolean
        Dim sError As String = ""
        Try
            json = JObject.Parse(sJSON)
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    sError = ex.Message
                End If
            End If
            bHasError = True
        End Try
        '---------------------------------------------
        If bHasError Then
            AddLogMessage(sError, True)
            Exit Sub
        End If
        '---------------------------------------------
        'rosters
        Dim jsonRosterPath As New List(Of String)
        jsonRosterPath.Add("$.statistics.types.batting.stats")
        jsonRosterPath.Add("$.statistics.types.fielding.stats")
        jsonRosterPath.Add("$.statistics.types.pitching.stats")
        '-----------------------------------------------
        For Each sRosterPath In jsonRosterPath
            If sRosterPath <> Nothing Then
                Dim arrRoster As JArray = Nothing
                Try
                    arrRoster = CType(json.SelectToken(sRosterPath), JArray)
                Catch ex As Exception
                    If ex IsNot Nothing Then
                        If ex.Message IsNot Nothing Then
                            sError = ex.Message
                        End If
                    End If
                    bHasError = True
                End Try
                If bHasError Then
                    AddLogMessage(sError, True)
                    Exit Sub
                End If
                If (arrRoster IsNot Nothing) Then
                    If arrRoster.Count > 0 Then
                        Dim I As Integer = 0
                        Dim iCt As Integer = arrRoster.Count - 1
                        For I = 0 To iCt
                            Try
                                Dim player As JObject = Nothing
                                player = JObject.Parse(arrRoster(I).ToString)
                                Dim sTrimChars() As Char = New Char() {"{"c, "}"c}
                                If sRosterPath.ToLower.Contains("batting") Then
                                    Dim rPlayer As New player
                                    rPlayer.playerid = CType(player.SelectToken("player_id"), String)
                                    If rPlayer.playerid IsNot Nothing Then
                                        rPlayer.playerid = CType(player.SelectToken("player_id"), String)
                                        rPlayer.seasonbatting.ab = (player.SelectToken("AB").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.runs = player.SelectToken("R").ToString.Trim(sTrimChars)
                                        rPlayer.seasonbatting.hits = player.SelectToken("H").ToString.Trim(sTrimChars)
                                        rPlayer.seasonbatting.hr = (player.SelectToken("HR").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.rbi = (player.SelectToken("RBI").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.bb = (player.SelectToken("BB").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.so = (player.SelectToken("K").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.sf = (player.SelectToken("SF").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.sb = (player.SelectToken("SB").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.dp = (player.SelectToken("DP").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.obp = (player.SelectToken("OBP").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.slg = (player.SelectToken("SLG").ToString.Trim(sTrimChars))
                                        rPlayer.seasonbatting.avg = (player.SelectToken("AVG").ToString.Trim(sTrimChars))

                                        AwayRoster_AddOrUpdate_Batting(rPlayer)
                                    End If
                                ElseIf sRosterPath.ToLower.Contains("fielding") Then
                                ElseIf sRosterPath.ToLower.Contains("pitching") Then
                                    Dim rPlayer As New player
                                    rPlayer.playerid = CType(player.SelectToken("player_id"), String)
                                    If rPlayer.playerid IsNot Nothing Then
                                        rPlayer.playerid = CType(player.SelectToken("player_id"), String)
                                        rPlayer.seasonpitching.wins = (player.SelectToken("W").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.losses = player.SelectToken("L").ToString.Trim(sTrimChars)
                                        rPlayer.seasonpitching.ip = player.SelectToken("IP").ToString.Trim(sTrimChars)
                                        rPlayer.seasonpitching.runs = player.SelectToken("R").ToString.Trim(sTrimChars)
                                        rPlayer.seasonpitching.er = player.SelectToken("ER").ToString.Trim(sTrimChars)
                                        rPlayer.seasonpitching.hits = (player.SelectToken("H").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.bb = (player.SelectToken("BB").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.so = (player.SelectToken("K").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.bf = (player.SelectToken("BF").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.games = (player.SelectToken("G").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.gs = (player.SelectToken("GS").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.cg = (player.SelectToken("CG").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.sho = (player.SelectToken("SHO").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.sv = (player.SelectToken("SV").ToString.Trim(sTrimChars))
                                        rPlayer.seasonpitching.era = (player.SelectToken("ERA").ToString.Trim(sTrimChars))
                                        AwayRoster_AddOrUpdate_Pitching(rPlayer)
                                    End If
                                End If
                            Catch ex As Exception
                                bHasError = True
                                If ex IsNot Nothing Then
                                    If ex.Message IsNot Nothing Then
                                        sError = ex.Message
                                    End If
                                End If
                            End Try
                            If bHasError Then
                                AddLogMessage(sError, True)
                                Exit Sub
                            End If
                        Next
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Swaps the matching away roster entry's seasonbatting block for the parsed one. Unknown ids
    ''' are only logged.
    ''' </summary>
    Private Sub AwayRoster_AddOrUpdate_Batting(ByVal rosterPlayer As player)
        If _game IsNot Nothing Then
            If _game.awayteam IsNot Nothing Then
                AddLogMessage("AwayRoster_AddOrUpdate_Batting " & rosterPlayer.playerid)
                Dim bHasPlayer As Boolean
                Try
                    bHasPlayer = _game.awayteam.players.Any(Function(p) p.playerid = rosterPlayer.playerid)
                Catch ex As Exception
                    bHasPlayer = False
                End Try
                If bHasPlayer Then
                    Dim index As Integer = _game.awayteam.players.FindIndex(Function(p) p.playerid = rosterPlayer.playerid)
                    If index >= 0 Then
                        AddLogMessage("Update SeaBatting " & rosterPlayer.rostername & " " & rosterPlayer.playerid)
                        _game.awayteam.players(index).seasonbatting = rosterPlayer.seasonbatting

                    End If
                Else
                    AddLogMessage("PlayerID " & rosterPlayer.playerid & " Not in Roster.. Ignore")
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Swaps the matching away roster entry's seasonpitching block for the parsed one. Unknown ids
    ''' are only logged.
    ''' </summary>
    Private Sub AwayRoster_AddOrUpdate_Pitching(ByVal rosterPlayer As player)
        If _game IsNot Nothing Then
            If _game.awayteam IsNot Nothing Then
                AddLogMessage("AwayRoster_AddOrUpdate_Pitching " & rosterPlayer.playerid)
                Dim bHasPlayer As Boolean
                Try
                    bHasPlayer = _game.awayteam.players.Any(Function(p) p.playerid = rosterPlayer.playerid)
                Catch ex As Exception
                    bHasPlayer = False
                End Try
                If bHasPlayer Then
                    Dim index As Integer = _game.awayteam.players.FindIndex(Function(p) p.playerid = rosterPlayer.playerid)
                    If index >= 0 Then
                        AddLogMessage("Update SeaPitching " & rosterPlayer.rostername & " " & rosterPlayer.playerid)
                        _game.awayteam.players(index).seasonpitching = rosterPlayer.seasonpitching

                    End If
                Else
                    AddLogMessage("PlayerID " & rosterPlayer.playerid & " Not in Roster.. Ignore")
                End If

            End If
        End If

    End Sub


    ''' <summary>
    ''' Marks every home player as out of the lineup: no batting slot, ingame "0" and not the
    ''' current batter. The lineup parsers call this first, so anyone absent from the newest lineup
    ''' shows as out of the game in the export.
    ''' </summary>
    Private Sub HomeLineUp_UnassignBattOrder()

        If _game IsNot Nothing Then
            If _game.hometeam IsNot Nothing Then
                If _game.hometeam.players IsNot Nothing Then
                    If _game.hometeam.players.Count > 0 Then
                        AddLogMessage("HomeLineUp_UnassignBattOrder...")
                        Dim I As Integer = 0
                        Dim iCt As Integer = _game.hometeam.players.Count - 1
                        For I = 0 To iCt
                            If Not _game.hometeam.players(I) Is Nothing Then
                                _game.hometeam.players(I).batorder = ""
                                _game.hometeam.players(I).ingame = "0"
                                _game.hometeam.players(I).iscurrentbatter = ""
                            End If
                        Next
                    End If
                End If
            End If
        End If


    End Sub


    ''' <summary>
    ''' Resets the home lineup, then reads up to nine probable batters and gives each one the slot
    ''' index plus one. The reset runs before parsing, so an unparsable response leaves every home
    ''' player unassigned.
    ''' </summary>
    Private Sub ProcessProbableLineUpsHome(ByVal sJSON As String)
        '  reset all players
        HomeLineUp_UnassignBattOrder()


        '---------------------------------------------
        Dim json As JObject = Nothing
        AddLogMessage("Process Probable Home LineUps...")
        '---------------------------------------------
        Dim bHasError As Boolean
        Dim sError As String = ""
        Try
            json = JObject.Parse(sJSON)
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    sError = ex.Message
                End If
            End If
            bHasError = True
        End Try
        '---------------------------------------------
        If bHasError Then
            AddLogMessage(sError, True)
            Exit Sub
        End If
        '---------------------------------------------
        'rosters
        Dim ibatter As Integer = 0
        ' There are nine fixed slots: batters[0] becomes slot 1 and batters[8] becomes slot 9. A
        ' missing index makes SelectToken return Nothing. The resulting exception is swallowed, so
        ' a shorter list just fills fewer slots.
        For ibatter = 0 To 8
            Dim sJsonTeamPath As String = "$.game.probable_lineups.home.batters[#].id"
            sJsonTeamPath = sJsonTeamPath.Replace("#", ibatter.ToString)
            Dim sTrimChars() As Char = New Char() {"{"c, "}"c}
            Dim sSelect As String = Nothing
            Try
                sSelect = json.SelectToken(sJsonTeamPath).ToString.Trim(sTrimChars)
                If Not String.IsNullOrEmpty(sSelect.Trim) Then
                    UpdateProbableLineUp("home", sSelect, ibatter + 1)
                End If
            Catch ex As Exception

            End Try

        Next
    End Sub

    ''' <summary>
    ''' Away counterpart of HomeLineUp_UnassignBattOrder, clearing slot, in-game flag and
    ''' current-batter flag on every away player.
    ''' </summary>
    Private Sub AwayLineUp_UnassignBattOrder()

        If _game IsNot Nothing Then
            If _game.awayteam IsNot Nothing Then
                If _game.awayteam.players IsNot Nothing Then
                    If _game.awayteam.players.Count > 0 Then
                        AddLogMessage("AwayLineUp_UnassignBattOrder...")
                        Dim I As Integer = 0
                        Dim iCt As Integer = _game.awayteam.players.Count - 1
                        For I = 0 To iCt
                            If Not _game.awayteam.players(I) Is Nothing Then
                                _game.awayteam.players(I).batorder = ""
                                _game.awayteam.players(I).ingame = "0"
                                _game.awayteam.players(I).iscurrentbatter = ""
                            End If
                        Next
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Same as ProcessProbableLineUpsHome, but it reads the visitor batters and updates the away
    ''' team.
    ''' </summary>
    Private Sub ProcessProbableLineUpsAway(ByVal sJSON As String)
        '  reset all players
        AwayLineUp_UnassignBattOrder()
        '---------------------------------------------
        Dim json As JObject = Nothing
        AddLogMessage("Process Probable Away LineUps...")
        '---------------------------------------------
        Dim bHasError As Boolean
        Dim sError As String = ""
        Try
            json = JObject.Parse(sJSON)
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    sError = ex.Message
                End If
            End If
            bHasError = True
        End Try
        '---------------------------------------------
        If bHasError Then
            AddLogMessage(sError, True)
            Exit Sub
        End If
        '---------------------------------------------
        'rosters
        Dim ibatter As Integer = 0
        For ibatter = 0 To 8
            Dim sJsonTeamPath As String = "$.game.probable_lineups.visitor.batters[#].id"
            sJsonTeamPath = sJsonTeamPath.Replace("#", ibatter.ToString)
            Dim sTrimChars() As Char = New Char() {"{"c, "}"c}
            Dim sSelect As String = Nothing
            Try
                sSelect = json.SelectToken(sJsonTeamPath).ToString.Trim(sTrimChars)
                If Not String.IsNullOrEmpty(sSelect.Trim) Then
                    UpdateProbableLineUp("away", sSelect, ibatter + 1)
                End If
            Catch ex As Exception

            End Try

        Next

    End Sub


    ''' <summary>
    ''' Sets bStatus from game.status_code. Exactly 1 gives True, and any other non-negative integer
    ''' gives False. A missing, non-numeric or negative code leaves bStatus as it was, and so does a
    ''' parse failure. Examples: "1" gives True, "3" gives False, "-1" leaves it unchanged.
    ''' </summary>
    Private Sub ProcessProbableLineUpsStatus(ByVal sJSON As String, ByRef bStatus As Boolean)
        Dim json As JObject = Nothing
        AddLogMessage("Process Game Status...")
        '---------------------------------------------
        Dim bHasError As Boolean
        Dim sError As String = ""
        Try
            json = JObject.Parse(sJSON)
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    sError = ex.Message
                End If
            End If
            bHasError = True
        End Try
        '---------------------------------------------
        If bHasError Then
            AddLogMessage(sError, True)
            Exit Sub
        End If
        '---------------------------------------------
        'rosters
        Dim sJsonTeamPath As String = "$.game.status_code"
        Dim sTrimChars() As Char = New Char() {"{"c, "}"c}
        Dim sSelect As String = Nothing
        Try
            sSelect = json.SelectToken(sJsonTeamPath).ToString.Trim(sTrimChars)
            If Not String.IsNullOrEmpty(sSelect.Trim) Then
                If IsNumeric(sSelect) Then
                    Dim iTmp As Integer = -1
                    Try
                        iTmp = CInt(sSelect)
                    Catch ex As Exception
                        iTmp = -1
                    End Try
                    ' The first = assigns and the second compares, so bStatus receives the Boolean
                    ' result of iTmp = 1.
                    If iTmp >= 0 Then bStatus = iTmp = 1
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Gives the batting slot to every home or away player whose trimmed, case-insensitive id
    ''' matches sPlayerID, and marks each one as in the game. Callers pass an Integer slot, which VB
    ''' converts to text, so 3 becomes "3". Any team name other than home or away does nothing.
    ''' </summary>
    Private Sub UpdateProbableLineUp(ByVal sTeam As String, ByVal sPlayerID As String, ByVal sBatOrder As String)
        If Not (String.IsNullOrEmpty(sPlayerID) Or String.IsNullOrEmpty(sBatOrder) Or String.IsNullOrEmpty(sTeam)) Then
            If sTeam.Trim.ToLower = "home" Then
                If _game IsNot Nothing Then
                    If _game.hometeam IsNot Nothing Then
                        If _game.hometeam.players IsNot Nothing Then
                            If _game.hometeam.players.Count > 0 Then
                                Dim I As Integer = 0
                                Dim iCt As Integer = _game.hometeam.players.Count - 1
                                For I = 0 To iCt
                                    If Not _game.hometeam.players(I) Is Nothing Then
                                        If _game.hometeam.players(I).playerid.Trim.ToLower = sPlayerID.Trim.ToLower Then
                                            AddLogMessage("Assign BatOrder Pos " & sBatOrder & " To " & sPlayerID & " " & _game.hometeam.players(I).rostername)
                                            _game.hometeam.players(I).batorder = sBatOrder
                                            _game.hometeam.players(I).ingame = "1"
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            ElseIf sTeam.Trim.ToLower = "away" Then
                If _game IsNot Nothing Then
                    If _game.awayteam IsNot Nothing Then
                        If _game.awayteam.players IsNot Nothing Then
                            If _game.awayteam.players.Count > 0 Then
                                Dim I As Integer = 0
                                Dim iCt As Integer = _game.awayteam.players.Count - 1
                                For I = 0 To iCt
                                    If Not _game.awayteam.players(I) Is Nothing Then
                                        If _game.awayteam.players(I).playerid.Trim.ToLower = sPlayerID.Trim.ToLower Then
                                            AddLogMessage("Assign BatOrder Pos " & sBatOrder & " To " & sPlayerID & " " & _game.awayteam.players(I).rostername)
                                            _game.awayteam.players(I).batorder = sBatOrder
                                            _game.awayteam.players(I).ingame = "1"
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the away lineup, then reads the live batting order of the Guest team. It writes the
    ''' slot, current-batter flag and game and season batting figures onto matching players. Unlike
    ''' the probable-lineup parsers, only the initial JSON parse is guarded here. Later exceptions
    ''' propagate to the fetch tick's handler.
    ''' </summary>
    Private Sub ProcessCurrentGameLineUpsAway(ByVal sJSON As String)
        '  reset all players
        AwayLineUp_UnassignBattOrder()
        '---------------------------------------------
        Dim json As JObject = Nothing
        AddLogMessage("Process Current Game Away LineUps...")
        '---------------------------------------------
        Dim bHasError As Boolean
        Dim sError As String = ""
        Try
            json = JObject.Parse(sJSON)
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    sError = ex.Message
                End If
            End If
            bHasError = True
        End Try
        '---------------------------------------------
        If bHasError Then
            AddLogMessage(sError, True)
            Exit Sub
        End If

        Dim sTrimChars() As Char = New Char() {"{"c, "}"c}

        '---------------------------------------------
        'rosters

        Dim arrBattingOrder As JArray = CType(json.SelectToken("$.Teams.Guest.BattingOrder"), JArray)

        If (arrBattingOrder IsNot Nothing) Then
            If arrBattingOrder.Count > 0 Then
                Dim I As Integer = 0
                Dim iCt As Integer = arrBattingOrder.Count - 1
                For I = 0 To iCt
                    Dim player As JObject = JObject.Parse(arrBattingOrder(I).ToString)

                    Dim sPlayerID As String = CType(player.SelectToken("Id"), String)
                    Dim sBatSlot As String = CType(player.SelectToken("BatterSlot"), String)
                    Dim sCurrentBatter As String = CType(player.SelectToken("CurrentBatter"), String)
                    ' Dotted paths read the nested Game and Season objects. A missing value yields
                    ' Nothing, which is passed on and stored as is.
                    Dim sAtBats As String = CType(player.SelectToken("Game.AB"), String)
                    Dim sHits As String = CType(player.SelectToken("Game.H"), String)
                    Dim sHR As String = CType(player.SelectToken("Game.HR"), String)
                    Dim sseaHR As String = CType(player.SelectToken("Season.HR"), String)
                    Dim sseaH As String = CType(player.SelectToken("Season.H"), String)
                    Dim sseaAB As String = CType(player.SelectToken("Season.AB"), String)
                    Dim sseaRBI As String = CType(player.SelectToken("Season.RBI"), String)
                    Dim sseaAVG As String = CType(player.SelectToken("Season.AvgFormatted"), String)

                    ' An entry lacking Id or BatterSlot makes Trim throw here, which ends this
                    ' method partway through the list. VB's And evaluates both sides.
                    If Not sPlayerID.Trim = "" And Not sBatSlot.Trim = "" Then

                        ' Clearing the slot from anyone who already holds it keeps each slot on at
                        ' most one player. If two entries both give slot 3, the later one ends up
                        ' with it.
                        FindExistingBatOrder("away", sBatSlot)
                        UpdateCurrentGameLineUp("away", sPlayerID, sBatSlot, sCurrentBatter, sAtBats, sHits, sHR, sseaHR, sseaH, sseaAB, sseaRBI, sseaAVG)
                    End If

                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Home counterpart of ProcessCurrentGameLineUpsAway, reading the batting order under
    ''' $.Teams.Home.
    ''' </summary>
    Private Sub ProcessCurrentGameLineUpsHome(ByVal sJSON As String)
        '  reset all players
        HomeLineUp_UnassignBattOrder()
        '---------------------------------------------
        Dim json As JObject = Nothing
        AddLogMessage("Process Current Game Home LineUps...")
        '---------------------------------------------
        Dim bHasError As Boolean
        Dim sError As String = ""
        Try
            json = JObject.Parse(sJSON)
        Catch ex As Exception
            If ex IsNot Nothing Then
                If ex.Message IsNot Nothing Then
                    sError = ex.Message
                End If
            End If
            bHasError = True
        End Try
        '---------------------------------------------
        If bHasError Then
            AddLogMessage(sError, True)
            Exit Sub
        End If

        Dim sTrimChars() As Char = New Char() {"{"c, "}"c}

        '---------------------------------------------
        'rosters

        Dim arrBattingOrder As JArray = CType(json.SelectToken("$.Teams.Home.BattingOrder"), JArray)

        If (arrBattingOrder IsNot Nothing) Then
            If arrBattingOrder.Count > 0 Then
                Dim I As Integer = 0
                Dim iCt As Integer = arrBattingOrder.Count - 1
                For I = 0 To iCt
                    Dim player As JObject = JObject.Parse(arrBattingOrder(I).ToString)

                    Dim sPlayerID As String = CType(player.SelectToken("Id"), String)
                    Dim sBatSlot As String = CType(player.SelectToken("BatterSlot"), String)
                    Dim sCurrentBatter As String = CType(player.SelectToken("CurrentBatter"), String)
                    Dim sAtBats As String = CType(player.SelectToken("Game.AB"), String)
                    Dim sHits As String = CType(player.SelectToken("Game.H"), String)
                    Dim sHR As String = CType(player.SelectToken("Game.HR"), String)
                    Dim sseaHR As String = CType(player.SelectToken("Season.HR"), String)
                    Dim sseaH As String = CType(player.SelectToken("Season.H"), String)
                    Dim sseaAB As String = CType(player.SelectToken("Season.AB"), String)
                    Dim sseaRBI As String = CType(player.SelectToken("Season.RBI"), String)
                    Dim sseaAVG As String = CType(player.SelectToken("Season.AvgFormatted"), String)

                    ' A throw here also skips ProcessCurrentGameLineUpsAway, because
                    ' RequestCurrentGame calls it only after this method returns.
                    If Not sPlayerID.Trim = "" And Not sBatSlot.Trim = "" Then

                        FindExistingBatOrder("home", sBatSlot)
                        UpdateCurrentGameLineUp("home", sPlayerID, sBatSlot, sCurrentBatter, sAtBats, sHits, sHR, sseaHR, sseaH, sseaAB, sseaRBI, sseaAVG)
                    End If

                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Like UpdateProbableLineUp, but it also stores the current-batter flag and this game's AB, H
    ''' and HR. It overwrites five season fields: HR, H, AB, RBI and the formatted average. Season
    ''' fields not passed here, such as OBP or SLG, keep the values from the season stats fetch.
    ''' </summary>
    Private Sub UpdateCurrentGameLineUp(ByVal sTeam As String, ByVal sPlayerID As String, ByVal sBatOrder As String, ByVal sCurrentBatter As String,
    ByVal sAtBats As String, ByVal sHits As String, ByVal sHR As String,
    ByVal seaHR As String, ByVal seaH As String, ByVal seaAB As String, ByVal seaRBI As String, ByVal seaAVG As String)
        If Not (String.IsNullOrEmpty(sPlayerID) Or String.IsNullOrEmpty(sBatOrder) Or String.IsNullOrEmpty(sTeam)) Then
            If sTeam.Trim.ToLower = "home" Then
                If _game IsNot Nothing Then
                    If _game.hometeam IsNot Nothing Then
                        If _game.hometeam.players IsNot Nothing Then
                            If _game.hometeam.players.Count > 0 Then
                                Dim I As Integer = 0
                                Dim iCt As Integer = _game.hometeam.players.Count - 1
                                For I = 0 To iCt
                                    If Not _game.hometeam.players(I) Is Nothing Then
                                        If _game.hometeam.players(I).playerid.Trim.ToLower = sPlayerID.Trim.ToLower Then
                                            AddLogMessage("Assign BatOrder Pos " & sBatOrder & " To " & sPlayerID & " " & _game.hometeam.players(I).rostername)
                                            _game.hometeam.players(I).batorder = sBatOrder
                                            _game.hometeam.players(I).ingame = "1"
                                            _game.hometeam.players(I).iscurrentbatter = sCurrentBatter
                                            _game.hometeam.players(I).gamebatting.ab = sAtBats
                                            _game.hometeam.players(I).gamebatting.hits = sHits
                                            _game.hometeam.players(I).gamebatting.hr = sHR

                                            _game.hometeam.players(I).seasonbatting.hr = seaHR
                                            _game.hometeam.players(I).seasonbatting.hits = seaH
                                            _game.hometeam.players(I).seasonbatting.ab = seaAB
                                            _game.hometeam.players(I).seasonbatting.rbi = seaRBI
                                            _game.hometeam.players(I).seasonbatting.avg = seaAVG

                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            ElseIf sTeam.Trim.ToLower = "away" Then
                If _game IsNot Nothing Then
                    If _game.awayteam IsNot Nothing Then
                        If _game.awayteam.players IsNot Nothing Then
                            If _game.awayteam.players.Count > 0 Then
                                Dim I As Integer = 0
                                Dim iCt As Integer = _game.awayteam.players.Count - 1
                                For I = 0 To iCt
                                    If Not _game.awayteam.players(I) Is Nothing Then
                                        If _game.awayteam.players(I).playerid.Trim.ToLower = sPlayerID.Trim.ToLower Then
                                            AddLogMessage("Assign BatOrder Pos " & sBatOrder & " To " & sPlayerID & " " & _game.awayteam.players(I).rostername)
                                            _game.awayteam.players(I).batorder = sBatOrder
                                            _game.awayteam.players(I).ingame = "1"
                                            _game.awayteam.players(I).iscurrentbatter = sCurrentBatter
                                            _game.awayteam.players(I).gamebatting.ab = sAtBats
                                            _game.awayteam.players(I).gamebatting.hits = sHits
                                            _game.awayteam.players(I).gamebatting.hr = sHR
                                            _game.awayteam.players(I).seasonbatting.hr = seaHR
                                            _game.awayteam.players(I).seasonbatting.hits = seaH
                                            _game.awayteam.players(I).seasonbatting.ab = seaAB
                                            _game.awayteam.players(I).seasonbatting.rbi = seaRBI
                                            _game.awayteam.players(I).seasonbatting.avg = seaAVG

                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Clears batorder on every player of the named team who holds sBatOrder, using exact string
    ''' comparison. It returns -1 when there is nothing to scan. Both callers ignore the result.
    ''' </summary>
    Private Function FindExistingBatOrder(ByVal sTeam As String, ByVal sBatOrder As String) As Integer
        If String.IsNullOrEmpty(sTeam) Or String.IsNullOrEmpty(sBatOrder) Then
            Return -1
        ElseIf _game Is Nothing Then
            Return -1
        ElseIf sTeam.Trim.ToLower = "home" Then
            If _game.hometeam Is Nothing OrElse _game.hometeam.players Is Nothing OrElse _game.hometeam.players.Count <= 0 Then
                Return -1
            Else
                Dim I As Integer = 0
                Dim iCt As Integer = _game.hometeam.players.Count - 1
                For I = 0 To iCt
                    If Not _game.hometeam.players(I) Is Nothing Then
                        If _game.hometeam.players(I).batorder = sBatOrder Then
                            AddLogMessage("FindExistingBatOrder: Existing BatOrder found in HomeTeam at index " & I.ToString & " Player: " & _game.hometeam.players(I).playername & " ->Clear")
                            _game.hometeam.players(I).batorder = String.Empty
                        End If
                    End If
                Next

            End If
        ElseIf sTeam.Trim.ToLower = "away" Then
            If _game.awayteam Is Nothing OrElse _game.awayteam.players Is Nothing OrElse _game.awayteam.players.Count <= 0 Then
                Return -1
            Else
                Dim I As Integer = 0
                Dim iCt As Integer = _game.awayteam.players.Count - 1
                For I = 0 To iCt
                    If Not _game.awayteam.players(I) Is Nothing Then
                        If _game.awayteam.players(I).batorder = sBatOrder Then
                            AddLogMessage("FindExistingBatOrder: Existing BatOrder found in AwayTeam at index " & I.ToString & " Player: " & _game.awayteam.players(I).playername & " ->Clear")
                            _game.awayteam.players(I).batorder = String.Empty
                        End If
                    End If
                Next
            End If
        End If
    End Function


    ''' <summary>
    ''' Overwrites the export file with the whole _game graph, players and stats included. It runs
    ''' after each fetch step that may have changed the model.
    ''' </summary>
    Private Sub ExportGameXML()
        AddLogMessage("Exporting XML..")
        SerializeXmlData(sExportPath, _game)
    End Sub

    ''' <summary>
    ''' Writes any object XmlSerializer can handle to xmlPath as indented XML. It returns True only
    ''' if serialization and the flush complete. If no serializer can be built for the type, the
    ''' error is logged and nothing is written. An error during serialization is logged after the
    ''' file has already been created. An exception from XmlWriter.Create itself is not caught here
    ''' and reaches the caller.
    ''' </summary>
    Public Function SerializeXmlData(ByVal xmlPath As String, ByVal cls As Object) As Boolean
        '---------------------------------------------------------------
        Dim xmlS As XmlSerializer = Nothing
        Dim bHasError As Boolean = False
        Dim bIsSerialized As Boolean = False
        Try
            xmlS = New XmlSerializer(cls.GetType)
        Catch ex As Exception
            bHasError = True
            AddLogMessage("Error Serializing Data", True)
            If ex.Message IsNot Nothing Then
                AddLogMessage(ex.Message, True)
            End If
        End Try
        '---------------------------------------------------------------
        If Not bHasError Then
            If xmlS IsNot Nothing Then
                Dim XMLsetting As New XmlWriterSettings
                XMLsetting.Indent = True
                ' Create replaces any existing file, and the Using block disposes the writer even
                ' when Serialize throws.
                Using XmlW As XmlWriter = XmlWriter.Create(xmlPath, XMLsetting)
                    Try
                        xmlS.Serialize(XmlW, cls)
                        'Flush the output stream  
                        XmlW.Flush()
                        'Close the file handle 
                        XmlW.Close()
                        ' Set only after Serialize, Flush and Close all finish, so a failure in
                        ' any of them leaves the result False.
                        bIsSerialized = True
                    Catch ex As Exception
                        AddLogMessage("Serializing Failed", True)
                        If ex.Message IsNot Nothing Then
                            AddLogMessage(ex.Message, True)
                        End If
                    End Try
                End Using
            End If
        End If
        '---------------------------------------------------------------
        If bIsSerialized Then AddLogMessage("Save Success")
        '---------------------------------------------------------------
        Return bIsSerialized
    End Function

    ''' <summary>
    ''' Drives polling. The timer is stopped for the whole tick so awaited requests cannot overlap
    ''' with another tick, and Finally restarts it even after an error. The first tick after a game
    ''' is chosen (iLastUpdateSecond = -1) loads rosters, then season stats, then probable lineups.
    ''' That order matters because stats and lineups only update players already listed. Later ticks
    ''' act at most once per clock second.
    ''' </summary>
    Private Async Sub tmrFetch_Tick(sender As Object, e As EventArgs) Handles tmrFetch.Tick
        tmrFetch.Stop()
        Try
            ' Both IDs are needed. Without them the tick does nothing and the timer simply
            ' restarts.
            If (Not String.IsNullOrEmpty(mySettings.gameID) And Not String.IsNullOrEmpty(mySettings.seasonID)) Then

                ' Get the current time and timestamp
                Dim currentTime As DateTime = Now()
                Dim timeOfDay As TimeSpan = currentTime.TimeOfDay()
                ' Seconds of the wall clock, 0 to 59. The schedule below is keyed to this value,
                ' not to elapsed time since the last fetch.
                Dim iSecond As Integer = timeOfDay.Seconds
                If iLastUpdateSecond = -1 Then
                    Await RequestHomeTeamRoster()
                    Await RequestAwayTeamRoster()
                    Await RequestHomeTeamSeasonStats()
                    Await RequestAwayTeamSeasonStats()
                    Await RequestProbableLineUps()
                    ExportGameXML()
                    iLastUpdateSecond = iSecond
                ElseIf iSecond <> iLastUpdateSecond Then
                    ' Seconds never exceed 59, so Mod 60 = 0 means second 0, once a minute. At
                    ' 10:15:00, for example, a game not yet live rechecks probable lineups, which
                    ' also update the live flag. A live game only rechecks its status at that
                    ' moment.
                    If iSecond Mod 60 = 0 Then
                        If Not _game.gameStatusLive Then
                            Await RequestProbableLineUps()
                        Else
                            Await RequestGameStatus()
                        End If

                        ExportGameXML()
                    ElseIf iSecond Mod 10 = 0 Then
                        If _game.gameStatusLive Then
                            Await RequestCurrentGame()
                            ExportGameXML()
                        End If
                    End If
                End If
                ' Recording the handled second stops a later tick in the same second from
                ' repeating the same requests.
                iLastUpdateSecond = iSecond

            End If
        Catch ex As Exception
            ' Exceptions end up here from parsers without their own catch, from sample-file writes
            ' and from exporting. The rest of this tick's steps are skipped.
            AddLogMessage("Error during fetch cycle..", True)
            If ex.Message IsNot Nothing Then
                AddLogMessage(ex.Message, True)
            End If


        Finally
            tmrFetch.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the roster URL from the base URL and the home team and season IDs, then fetches it.
    ''' On a non-empty body it optionally saves the raw JSON and parses it into the home roster. An
    ''' empty result, which SendHTTPWebRequest returns for any failure, is only logged.
    ''' </summary>
    Private Async Function RequestHomeTeamRoster() As Task
        AddLogMessage("Requesting Home Roster...")
        Dim sURL As String = mySettings.APIBaseURL & "/team/[TEAMLINKID]/roster/[SEASONID]?token=YOUR_API_TOKEN"
        sURL = sURL.Replace("[TEAMLINKID]", _game.hometeam.teamlinkid)
        sURL = sURL.Replace("[SEASONID]", _game.seasonID)
        If mySettings.SoftballGame Then
            ' Replace is case-sensitive and applies to the whole URL, base URL included. Every
            ' occurrence of that segment is rewritten to its softball form.
            sURL = sURL.Replace("scorebook", "scorebook-softball")
        End If
        ' Only the part before "?" is logged, keeping the query string and its token out of the
        ' list and the log file.
        AddLogMessage(sURL.Split("?"c)(0))
        Dim sResult As String = Await SendHTTPWebRequest(sURL)
        If Not String.IsNullOrEmpty(sResult) Then
            AddLogMessage("Success")
            If mySettings.WriteDebugJSONSamples Then
                ' Overwrites the same sample file each time. A write failure throws out to the
                ' fetch tick's handler and skips the parse.
                File.WriteAllText(sSamplePath & "\HomeRoster.json", sResult)
            End If
            ProcessHomeTeamRoster(sResult)
            If _game IsNot Nothing Then
                If _game.hometeam IsNot Nothing Then
                    If _game.hometeam.players IsNot Nothing Then
                        AddLogMessage("Home Roster Length " & _game.hometeam.players.Count)
                    End If
                End If
            End If
        Else
            AddLogMessage("Error Getting Roster", True)
        End If

    End Function

    ''' <summary>
    ''' Away counterpart of RequestHomeTeamRoster, using the away team link ID and its own sample
    ''' file name.
    ''' </summary>
    Private Async Function RequestAwayTeamRoster() As Task
        AddLogMessage("Requesting Away Roster...")
        Dim sURL As String = mySettings.APIBaseURL & "/team/[TEAMLINKID]/roster/[SEASONID]?token=YOUR_API_TOKEN"
        sURL = sURL.Replace("[TEAMLINKID]", _game.awayteam.teamlinkid)
        sURL = sURL.Replace("[SEASONID]", _game.seasonID)
        If mySettings.SoftballGame Then
            sURL = sURL.Replace("scorebook", "scorebook-softball")
        End If
        AddLogMessage(sURL.Split("?"c)(0))
        Dim sResult As String = Await SendHTTPWebRequest(sURL)
        If Not String.IsNullOrEmpty(sResult) Then
            AddLogMessage("Success")
            If mySettings.WriteDebugJSONSamples Then
                File.WriteAllText(sSamplePath & "\AwayRoster.json", sResult)
            End If
            ProcessAwayTeamRoster(sResult)
            If _game IsNot Nothing Then
                If _game.awayteam IsNot Nothing Then
                    If _game.awayteam.players IsNot Nothing Then
                        AddLogMessage("Away Roster Length " & _game.awayteam.players.Count)
                    End If
                End If
            End If
        Else
            AddLogMessage("Error Getting Away Roster", True)
        End If

    End Function


    ''' <summary>
    ''' Fetches the home team's season statistics and merges them into the roster. Call it after the
    ''' home roster is loaded, since unknown player ids are ignored.
    ''' </summary>
    Private Async Function RequestHomeTeamSeasonStats() As Task
        AddLogMessage("Requesting Home Season Stats...")
        Dim sURL As String = mySettings.APIBaseURL & "/statistics/all/[SEASONID]/team/[TEAMLINKID]?token=YOUR_API_TOKEN"
        sURL = sURL.Replace("[TEAMLINKID]", _game.hometeam.teamlinkid)
        sURL = sURL.Replace("[SEASONID]", _game.seasonID)
        If mySettings.SoftballGame Then
            sURL = sURL.Replace("scorebook", "scorebook-softball")
        End If
        AddLogMessage(sURL.Split("?"c)(0))
        Dim sResult As String = Await SendHTTPWebRequest(sURL)
        If Not String.IsNullOrEmpty(sResult) Then
            AddLogMessage("Success")
            If mySettings.WriteDebugJSONSamples Then
                File.WriteAllText(sSamplePath & "\HomeSeasonStats.json", sResult)
            End If
            ProcessHomeTeamSeasonStats(sResult)

        Else
            AddLogMessage("Error Getting Roster", True)
        End If

    End Function

    ''' <summary>
    ''' Away counterpart of RequestHomeTeamSeasonStats, merging into the away roster.
    ''' </summary>
    Private Async Function RequestAwayTeamSeasonStats() As Task
        AddLogMessage("Requesting Away Season Stats...")
        Dim sURL As String = mySettings.APIBaseURL & "/statistics/all/[SEASONID]/team/[TEAMLINKID]?token=YOUR_API_TOKEN"
        sURL = sURL.Replace("[TEAMLINKID]", _game.awayteam.teamlinkid)
        sURL = sURL.Replace("[SEASONID]", _game.seasonID)
        If mySettings.SoftballGame Then
            sURL = sURL.Replace("scorebook", "scorebook-softball")
        End If
        AddLogMessage(sURL.Split("?"c)(0))
        Dim sResult As String = Await SendHTTPWebRequest(sURL)
        If Not String.IsNullOrEmpty(sResult) Then
            AddLogMessage("Success")
            If mySettings.WriteDebugJSONSamples Then
                File.WriteAllText(sSamplePath & "\AwaySeasonStats.json", sResult)
            End If
            ProcessAwayTeamSeasonStats(sResult)

        Else
            AddLogMessage("Error Getting Roster", True)
        End If

    End Function


    ''' <summary>
    ''' One game response feeds three parsers: the home lineup, the away lineup and the live status
    ''' flag. The fetch tick uses that flag to switch to the current-game feed.
    ''' </summary>
    Private Async Function RequestProbableLineUps() As Task
        AddLogMessage("Requesting Probable LineUps...")
        Dim sURL As String = mySettings.APIBaseURL & "/game/[GAMEID]?token=YOUR_API_TOKEN"
        sURL = sURL.Replace("[GAMEID]", _game.gameID)
        If mySettings.SoftballGame Then
            sURL = sURL.Replace("scorebook", "scorebook-softball")
        End If
        AddLogMessage(sURL.Split("?"c)(0))
        Dim sResult As String = Await SendHTTPWebRequest(sURL)
        If Not String.IsNullOrEmpty(sResult) Then
            AddLogMessage("Success")
            If mySettings.WriteDebugJSONSamples Then
                File.WriteAllText(sSamplePath & "\ProbableLineUps.json", sResult)
            End If
            ProcessProbableLineUpsHome(sResult)
            ProcessProbableLineUpsAway(sResult)
            '  check if game started.

            ProcessProbableLineUpsStatus(sResult, _game.gameStatusLive)
            AddLogMessage("Game Status " & _game.gameStatusLive.ToString)
        Else
            AddLogMessage("Error Getting Roster", True)
        End If
    End Function


    ''' <summary>
    ''' Reads only the live flag from the same game endpoint, once a minute while the game is live.
    ''' If the status code stops being 1, the next minute goes back to probable lineups. No sample
    ''' file is written here.
    ''' </summary>
    Private Async Function RequestGameStatus() As Task
        AddLogMessage("Requesting Game Status...")
        Dim sURL As String = mySettings.APIBaseURL & "/game/[GAMEID]?token=YOUR_API_TOKEN"
        sURL = sURL.Replace("[GAMEID]", _game.gameID)
        If mySettings.SoftballGame Then
            sURL = sURL.Replace("scorebook", "scorebook-softball")
        End If
        AddLogMessage(sURL.Split("?"c)(0))
        Dim sResult As String = Await SendHTTPWebRequest(sURL)
        If Not String.IsNullOrEmpty(sResult) Then
            AddLogMessage("Success")
            ProcessProbableLineUpsStatus(sResult, _game.gameStatusLive)
            AddLogMessage("Game Status " & _game.gameStatusLive.ToString)
        Else
            AddLogMessage("Error Getting Game Status", True)
        End If
    End Function

    ''' <summary>
    ''' The current-game endpoint is keyed by the home team abbreviation, not the game ID. The
    ''' softball rewrite runs before the abbreviation is inserted, so only the template text is
    ''' rewritten. Home is parsed before away.
    ''' </summary>
    Private Async Function RequestCurrentGame() As Task
        AddLogMessage("Requesting Current Game...")
        Dim sURL As String = mySettings.APIBaseURL & "/game/[ABV]/currentgame?token=YOUR_API_TOKEN"
        If mySettings.SoftballGame Then
            sURL = sURL.Replace("scorebook", "scorebook-softball")
        End If
        sURL = sURL.Replace("[ABV]", _game.hometeam.abv)
        AddLogMessage(sURL.Split("?"c)(0))
        Dim sResult As String = Await SendHTTPWebRequest(sURL)
        If Not String.IsNullOrEmpty(sResult) Then
            AddLogMessage("Success")
            If mySettings.WriteDebugJSONSamples Then
                File.WriteAllText(sSamplePath & "\CurrentGame.json", sResult)
            End If
            ProcessCurrentGameLineUpsHome(sResult)
            ProcessCurrentGameLineUpsAway(sResult)
        Else
            AddLogMessage("Error Getting Roster", True)
        End If

    End Function

    '-------------------------------------------------------------------------------------------------
    ' String Web Request
    '-------------------------------------------------------------------------------------------------
    Private Async Function SendHTTPWebRequest(sURL As String) As Task(Of String)
        ' Returns the body only for status 200. Any other status, including other 2xx codes, gives
        ' an empty string. Any exception, such as the 30-second timeout, also gives an empty
        ' string, and every caller treats that as failure.
        AddLogMessage("Sending HTTP request..")

        Try

            ' Make the HTTP request and get the response content
            Using response As Net.Http.HttpResponseMessage = Await _http.GetAsync(sURL)
                If response.StatusCode = System.Net.HttpStatusCode.OK Then
                    Dim responseContent As String = Await response.Content.ReadAsStringAsync
                    Return responseContent
                Else
                    Return String.Empty
                End If
            End Using
        Catch ex As Exception
            AddLogMessage("Error sending web request..", True)
            If ex.Message IsNot Nothing Then
                AddLogMessage(ex.Message, True)
            End If
            Return String.Empty
        End Try
    End Function

End Class
