Public Class ScorebookApiTests
    Implements IClassFixture(Of StandIn)

    Private ReadOnly api As StandIn

    Public Sub New(ByVal api As StandIn)
        Me.api = api
    End Sub

    ''' <summary>
    ''' Controls belong to the program's thread, so the items are read there. Cast(Of String) throws
    ''' if any item is not a string.
    ''' </summary>
    Private Shared Function Items(ByVal app As RunningApp, ByVal list As ListBox) As String()
        Return app.Run(Function() list.Items.Cast(Of String).ToArray())
    End Function

    ''' <summary>
    ''' Single throws when no player or more than one player has the id, so each lookup also checks
    ''' that the id appears exactly once.
    ''' </summary>
    Private Shared Function Player(ByVal t As team, ByVal sID As String) As player
        Return t.players.Single(Function(p) p.playerid = sID)
    End Function

    <Fact>
    Public Sub NewGameClearsAndSavesEmptySettingsThenOpensFindGames()
        ' The settings are filled in so the test can see New Game clear them.
        Using app As New RunningApp(api.Game("901", "2026", "11", "LPL", "12"))
            Dim m As frmMain = app.Main
            ' OpenFindGames returns once the dialog is open, while the click that opened it is
            ' still running.
            Dim dialog As diaFindGames = app.OpenFindGames()
            ' The file is read while the dialog is still open, so the settings were cleared and
            ' saved before it opened, and only the API address survived.
            Dim saved As clsSettings = app.SavedSettings()
            Assert.Equal({"", "", "", "", ""}, {saved.gameID, saved.seasonID, saved.HomeTeamLinkID, saved.HomeTeamABV, saved.AwayTeamLinkID})
            Assert.Equal(api.BaseURL, saved.APIBaseURL)
            Assert.Equal({"", "", "", "", ""}, app.Run(Function() {m.txtSeaonID.Text, m.txtGameID.Text, m.txtHomeID.Text, m.txtHomeABV.Text, m.txtAwayID.Text}))
            Assert.False(app.Run(Function() m.tmrAutoStart.Enabled))
            app.Run(Sub() dialog.Cancel_Button.PerformClick())
            RunningApp.WaitFor(Function() app.Run(Function() dialog.IsDisposed))
            ' No game was chosen, so nothing asks to start.
            Assert.Equal(1, app.Run(Function() Application.OpenForms.Count))
        End Using
    End Sub

    <Fact>
    Public Sub FindGamesListsSeasonsTeamsAndGamesAndHandsTheChosenGameToTheMainWindow()
        Using app As New RunningApp(New clsSettings With {.APIBaseURL = api.BaseURL})
            Dim dialog As diaFindGames = app.OpenFindGames()
            ' Softball is looked at first, then baseball is chosen; the season with no name and
            ' game 903 with no time are passed over.
            app.Run(Sub()
                        dialog.rbtnSoftball.Checked = True
                        dialog.btnGetSeasons.PerformClick()
                        dialog.rbtnBaseball.Checked = True
                        dialog.btnGetSeasons.PerformClick()
                    End Sub)
            ' Only baseball seasons are listed, so the second Get Seasons replaced the softball
            ' list instead of adding to it. Each item is the season's name followed by its id.
            Assert.Equal({"2025 Summer Season   ID:[2025]", "2026 Summer Season   ID:[2026]"}, Items(app, dialog.lstSeasonIDs))
            app.Run(Sub()
                        dialog.lstSeasonIDs.SelectedIndex = 1
                        dialog.btnGetHomeTeamIDs.PerformClick()
                    End Sub)
            ' Items read division, name, id and abbreviation. Index 1 selects Lakeport Loons, id
            ' 11.
            Assert.Equal({"South  Riverton Rafters   ID:[13]   ABV:{RVR}", "North  Lakeport Loons   ID:[11]   ABV:{LPL}", "North  Pine Harbor Pikes   ID:[12]   ABV:{PHP}"},
                         Items(app, dialog.lstTeamIDs))
            app.Run(Sub()
                        dialog.lstTeamIDs.SelectedIndex = 1
                        dialog.btnGetGames.PerformClick()
                    End Sub)
            ' Both games of team 11 in season 2026 are listed, whether it plays at home or away,
            ' as date, time, visitor @ home.
            Assert.Equal({"2026-06-12 6:35 PM Pine Harbor Pikes @ Lakeport Loons  ID:[901]", "2026-06-11 6:05 PM Lakeport Loons @ Pine Harbor Pikes  ID:[902]"},
                         Items(app, dialog.lstGameIDs))
            ' Selecting a game is enough to fill the main window's game, before OK is clicked.
            ' Home and away come from the game itself: 902 is at Pine Harbor (12), not at the
            ' chosen team.
            app.Run(Sub() dialog.lstGameIDs.SelectedIndex = 1)
            Dim g As game = app.Run(Function() app.Main._game)
            Assert.Equal({"902", "2026", "12", "PHP", "11"}, {g.gameID, g.seasonID, g.hometeam.teamlinkid, g.hometeam.abv, g.awayteam.teamlinkid})
            app.Run(Sub() dialog.OK_Button.PerformClick())
            ' Answering No leaves fetching off but still saves the chosen sport, which is baseball
            ' because it was chosen last.
            app.Answer("No")
            Assert.False(app.Run(Function() app.Main.tmrFetch.Enabled))
            Assert.False(app.SavedSettings().SoftballGame)
        End Using
    End Sub

    <Fact>
    Public Sub AChosenGameIsSavedWithItsSportAndYesStartsFetching()
        Using app As New RunningApp(New clsSettings With {.APIBaseURL = api.BaseURL})
            Dim m As frmMain = app.Main
            Dim dialog As diaFindGames = app.OpenFindGames()
            app.Run(Sub()
                        dialog.rbtnSoftball.Checked = True
                        dialog.btnGetSeasons.PerformClick()
                        dialog.lstSeasonIDs.SelectedIndex = 0
                        dialog.btnGetHomeTeamIDs.PerformClick()
                        dialog.lstTeamIDs.SelectedIndex = 0
                        dialog.btnGetGames.PerformClick()
                        dialog.lstGameIDs.SelectedIndex = 0
                        dialog.OK_Button.PerformClick()
                    End Sub)
            app.Answer("Yes")
            Dim saved As clsSettings = app.SavedSettings()
            ' These values come from the softball data: the first season, team and game in each
            ' list.
            Assert.Equal({"951", "S26", "31", "BVB", "32"}, {saved.gameID, saved.seasonID, saved.HomeTeamLinkID, saved.HomeTeamABV, saved.AwayTeamLinkID})
            Assert.True(saved.SoftballGame)
            Assert.Equal({"S26", "951", "31", "BVB", "32"}, app.Run(Function() {m.txtSeaonID.Text, m.txtGameID.Text, m.txtHomeID.Text, m.txtHomeABV.Text, m.txtAwayID.Text}))
            ' Only an export of game 951 ends the wait, so Yes must have started fetching;
            ' otherwise the wait times out after 60 seconds.
            app.WaitForExport(Function(g) g.gameID = "951")
        End Using
    End Sub

    <Fact>
    Public Sub AFailedRequestLeavesTheListEmptyAndLogsAnError()
        ' FreePort stops its listener before returning, so nothing listens on that port and every
        ' request fails.
        Using app As New RunningApp(New clsSettings With {.APIBaseURL = "http://127.0.0.1:" & StandIn.FreePort() & "/scorebook/api"})
            Dim dialog As diaFindGames = app.OpenFindGames()
            app.Run(Sub() dialog.btnGetSeasons.PerformClick())
            Assert.Empty(Items(app, dialog.lstSeasonIDs))
            ' EndsWith ignores whatever stamp comes before the tag.
            Assert.Contains(app.LogLines(), Function(l) l.EndsWith("[ERROR] Error sending web request.."))
            app.Run(Sub() dialog.Cancel_Button.PerformClick())
        End Using
    End Sub

    <Fact>
    Public Sub FirstPassExportsBothRostersTheirSeasonFiguresAndTheProbableOrder()
        Using app As New RunningApp(api.Game("901", "2026", "11", "LPL", "12"))
            app.Run(Sub() app.Main.btnStartStop.PerformClick())
            ' The test waits for the first export, whichever game it holds.
            Dim g As game = app.WaitForExport(Function(x) True)
            Assert.Equal({"101", "102", "103", "104", "105", "106", "107"}, g.hometeam.players.Select(Function(p) p.playerid))
            Assert.Equal("[102]Luis Ortega", Player(g.hometeam, "102").rostername)
            Dim batting As seasonbatting = Player(g.hometeam, "102").seasonbatting
            ' .300 is 18/60 with the leading zero dropped. .467 is 28 total bases over 60 at-bats.
            Assert.Equal({"60", "18", ".300", ".368", ".467"}, {batting.ab, batting.hits, batting.avg, batting.obp, batting.slg})
            Dim pitching As pitching = Player(g.hometeam, "101").seasonpitching
            ' IP 30.1 is 30 × 3 + 1 = 91 outs. The ERA is innings per game × 3 × ER / 91.
            Assert.Equal({"30.1", "2.67", "31", "1"}, {pitching.ip, pitching.era, pitching.so, pitching.cg})
            Assert.Equal("4.21", Player(g.awayteam, "201").seasonpitching.era)
            ' Slots come from game 901's probable home lineup. 101 and 107 are on the roster but
            ' not in the lineup, so they get an empty slot.
            Assert.Equal({"1", "2", "3", "4", "5", "", ""}, {"102", "103", "104", "105", "106", "101", "107"}.Select(Function(id) Player(g.hometeam, id).batorder))
            Assert.Equal("0", Player(g.hometeam, "101").ingame)
            ' The visitors' fifth probable batter is not on their roster and is passed over.
            Assert.Equal({"201", "202", "203", "204", "205", "206"}, g.awayteam.players.Select(Function(p) p.playerid))
            ' Only four away slots are filled.
            Assert.Equal({"1", "2", "3", "4", ""}, {"202", "203", "204", "205", "206"}.Select(Function(id) Player(g.awayteam, id).batorder))
            Assert.False(g.gameStatusLive)
        End Using
    End Sub

    <Fact>
    Public Sub LivePassTakesTheCurrentBattingOrderWithGameFigures()
        Using app As New RunningApp(api.Game("902", "2026", "12", "PHP", "11"))
            app.Run(Sub() app.Main.btnStartStop.PerformClick())
            ' An export without a current batter does not match, so the wait passes over any
            ' export written before the live order arrived.
            Dim g As game = app.WaitForExport(Function(x) x.awayteam.players.Any(Function(p) p.iscurrentbatter = "1"))
            Assert.True(g.gameStatusLive)
            Dim batter As player = Player(g.awayteam, "103")
            ' The season average .347 is 25/72 = 0.3472, shown without the leading zero.
            Assert.Equal({"2", "1", "0", "72", "25", ".347"}, {batter.batorder, batter.gamebatting.ab, batter.gamebatting.hits, batter.seasonbatting.ab, batter.seasonbatting.hits, batter.seasonbatting.avg})
            ' 204 bats in slot 3 and has hit one home run in this game, but is not at bat.
            Assert.Equal({"3", "1", "0"}, {Player(g.hometeam, "204").batorder, Player(g.hometeam, "204").gamebatting.hr, Player(g.hometeam, "204").iscurrentbatter})
            ' 107 pinch-hits in slot 5, which is cleared from 106, who stays in the game.
            Assert.Equal({"5", "", "1"}, {Player(g.awayteam, "107").batorder, Player(g.awayteam, "106").batorder, Player(g.awayteam, "106").ingame})
            ' WriteDebugJSONSamples is off by default, so no sample files are written.
            Assert.Empty(Directory.GetFiles(app.Folder, "*.json"))
        End Using
    End Sub

    <Fact>
    Public Sub SoftballGameReachesTheSoftballData()
        ' BaseURL still names /scorebook/api. Getting the 3xx and 4xx players therefore shows that
        ' SoftballGame makes the program ask under the softball path.
        Dim settings As clsSettings = api.Game("951", "S26", "31", "BVB", "32")
        settings.SoftballGame = True
        Using app As New RunningApp(settings)
            app.Run(Sub() app.Main.btnStartStop.PerformClick())
            Dim g As game = app.WaitForExport(Function(x) True)
            Assert.Equal({"301", "302", "303", "304"}, g.hometeam.players.Select(Function(p) p.playerid))
            Assert.Equal({"401", "402", "403", "404"}, g.awayteam.players.Select(Function(p) p.playerid))
            ' This ERA uses the softball data's innings per game, not baseball's.
            Assert.Equal("1.40", Player(g.hometeam, "301").seasonpitching.era)
        End Using
    End Sub

    <Fact>
    Public Sub DebugSamplesAreWrittenWhenTheSettingAsks()
        Dim settings As clsSettings = api.Game("902", "2026", "12", "PHP", "11")
        settings.WriteDebugJSONSamples = True
        Using app As New RunningApp(settings)
            app.Run(Sub() app.Main.btnStartStop.PerformClick())
            Dim samples As String() = {"HomeRoster", "AwayRoster", "HomeSeasonStats", "AwaySeasonStats", "ProbableLineUps", "CurrentGame"}
            ' The wait needs all six samples, and CurrentGame can only come once game 902's live
            ' order has been fetched.
            RunningApp.WaitFor(Function() samples.All(Function(s) File.Exists(Path.Combine(app.Folder, s & ".json"))))
            ' The sample is the raw answer, whose top-level key is teamRoster.
            Assert.Contains("""teamRoster""", File.ReadAllText(Path.Combine(app.Folder, "AwayRoster.json")))
        End Using
    End Sub

End Class
