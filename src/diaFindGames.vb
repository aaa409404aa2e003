' A dialog that walks the user through choosing a season, then a home team, then a game, each
' fetched as JSON from a scorebook web API whose address starts at frmMain.mySettings.APIBaseURL.
' Each Get button builds a URL, fetches it through SendHTTPWebRequest, and hands the body to a
' List method that fills a list box with rows carrying the ID in square brackets. Each list's
' selection handler parses that ID back out of the row text into a public field. Teams need a
' selected season and games need both a season and a home team. Picking a game writes the matching
' game object straight into frmMain._game.
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class diaFindGames
    ''' <summary>
    ''' Filled by the selection handlers and kept across requests; a new Get does not reset them, so
    ''' an earlier choice stays in effect until another row is picked.
    ''' </summary>
    Public _SelectedSeasonID As String = ""
    Public _SelectedHomeID As String = ""
    Public _SelectedHomeABV As String = ""
    Public _SelectedAwayID As String = ""
    Public _SelectedGameID As String = ""
    Public _SelectedSportSoftball As Boolean = False
    ''' <summary>
    ''' Holds one game per row of lstGameIDs in the same order, because the game selection handler
    ''' looks games up by the list's selected index.
    ''' </summary>
    Dim AvailableGames As New List(Of game)

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnGetSeasons_Click(sender As Object, e As EventArgs) Handles btnGetSeasons.Click
        ' The list is cleared before the request, so a failed request or unparsable reply leaves
        ' it empty rather than showing stale seasons.
        lstSeasonIDs.Items.Clear()
        Dim sJSON As String = ""
        Dim sURL As String = frmMain.mySettings.APIBaseURL & "/seasons"
        ' The softball scorebook uses the same paths on a host with "-softball" added. The flag
        ' follows the sport of the latest request.
        _SelectedSportSoftball = rbtnSoftball.Checked
        If rbtnSoftball.Checked Then
            ' Replace changes every occurrence of "scorebook" in the URL; a base URL without that
            ' word is left unchanged and the softball choice has no effect on the host.
            sURL = sURL.Replace("scorebook", "scorebook-softball")
        End If
        ' AndAlso skips parsing when the request failed or returned an empty body.
        If SendHTTPWebRequest(sURL, sJSON) AndAlso Not String.IsNullOrEmpty(sJSON) Then
            ListSeasonIDs(sJSON)
        End If
    End Sub

    Private Sub ListSeasonIDs(ByVal sJSON As String)
        Dim jDocument As JObject = Nothing

        ' A parse failure is swallowed and leaves jDocument as Nothing; a top-level JSON array
        ' also fails here, because JObject.Parse needs an object.
        Try
            jDocument = JObject.Parse(sJSON)
        Catch ex As Exception 'could not parse string as JSON.
        End Try
        If jDocument Is Nothing Then Exit Sub
        Dim jtSeasons As JArray = jDocument.SelectToken("$.seasons")
        If Not jtSeasons Is Nothing AndAlso jtSeasons.Count > 0 Then
            Dim sList As New List(Of String)
            Dim nCount As Integer = 0
            For nCount = 0 To jtSeasons.Count - 1
                Dim jSeason As JObject = JObject.Parse(jtSeasons(nCount).ToString)
                ' JToken's string conversion yields Nothing for a missing key, and Trim turns
                ' Nothing into an empty string, so the test below needs no separate null check.
                Dim Season_name As String = jSeason.SelectToken("fullname")
                Dim Season_id As String = jSeason.SelectToken("id")
                ' Seasons with a missing or blank name or ID are skipped.
                If Trim(Season_name) <> "" And Trim(Season_id) <> "" Then
                    ' The bracketed ID is what lstSeasonIDs_SelectedIndexChanged parses; for
                    ' example, "Spring League" with id 42 becomes "Spring League   ID:[42]".
                    sList.Add(Season_name & "   ID:[" & Season_id & "]")
                End If
            Next
            ' Rows are sorted on their full text, so seasons appear in name order.
            sList.Sort()
            Dim sData As String = ""
            For Each sData In sList
                lstSeasonIDs.Items.Add(sData)
            Next
        End If
    End Sub

    Private Sub lstSeasonIDs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSeasonIDs.SelectedIndexChanged
        If lstSeasonIDs.Items.Count > 0 AndAlso lstSeasonIDs.SelectedIndex >= 0 Then
            Dim sSelectedRow As String = ""
            sSelectedRow = lstSeasonIDs.SelectedItem.ToString
            Dim nStartposition As Integer = -1
            ' Only the first "[" and first "]" are used. For "Spring League   ID:[42]" they sit at
            ' 19 and 22, giving Substring(20, 2) = "42"; a row without brackets gives -1 for both
            ' and the selection is ignored.
            nStartposition = sSelectedRow.IndexOf("[")
            Dim nEndPosition As Integer = -1
            nEndPosition = sSelectedRow.IndexOf("]")
            If nEndPosition > nStartposition Then
                Dim sSeasonID As String = sSelectedRow.Substring(nStartposition + 1, nEndPosition - nStartposition - 1)
                _SelectedSeasonID = sSeasonID
                lblSelectedSeasonID.Text = "Selected SeasonID " & _SelectedSeasonID
            End If
        End If
    End Sub

    Private Sub btnGetHomeTeamIDs_Click(sender As Object, e As EventArgs) Handles btnGetHomeTeamIDs.Click
        lstTeamIDs.Items.Clear()
        ' Without a selected season no request is sent, and the list simply stays empty.
        If Not String.IsNullOrEmpty(_SelectedSeasonID) Then
            Dim sURL As String = frmMain.mySettings.APIBaseURL & "/teams/[SID]"
            sURL = sURL.Replace("[SID]", _SelectedSeasonID)
            _SelectedSportSoftball = rbtnSoftball.Checked
            If rbtnSoftball.Checked Then
                sURL = sURL.Replace("scorebook", "scorebook-softball")
            End If

            Dim sJSON As String = ""
            If SendHTTPWebRequest(sURL, sJSON) AndAlso Not String.IsNullOrEmpty(sJSON) Then
                ListHomeTeamIDs(sJSON)
            End If
        End If
    End Sub

    Private Sub ListHomeTeamIDs(ByVal sJSON As String)
        Dim jDocument As JObject = Nothing

        Try
            jDocument = JObject.Parse(sJSON)
        Catch ex As Exception 'could not parse string as JSON.
        End Try
        If jDocument Is Nothing Then Exit Sub
        ' The reply's "teams" value is an object keyed by division name, each holding an array of
        ' teams; DirectCast raises an exception if "teams" is present but not an object.
        Dim jTeams As JObject = DirectCast(jDocument.SelectToken("$.teams"), JObject)
        If Not jTeams Is Nothing Then
            Dim divList As List(Of String) = jTeams.Properties().Select(Function(p) p.Name).ToList()
            For Each division As String In divList
                If Not String.IsNullOrEmpty(division) Then
                    ' Bracket-quoting the division name lets names with spaces or dots be used as
                    ' a path step.
                    Dim jpath As String = "$.teams.['" & division & "']"
                    Dim jTeamIDs As JArray = DirectCast(jDocument.SelectToken(jpath), JArray)
                    If Not jTeamIDs Is Nothing AndAlso jTeamIDs.Count > 0 Then
                        Dim sList As New List(Of String)
                        Dim nCount As Integer = 0
                        For nCount = 0 To jTeamIDs.Count - 1
                            Dim jTeam As JObject = JObject.Parse(jTeamIDs(nCount).ToString)
                            ' The null-conditional plus If() turns a missing key into an empty
                            ' string, so the Trim calls below cannot hit Nothing.
                            Dim team_name As String = If(jTeam.SelectToken("name")?.ToString(), "")
                            Dim team_id As String = If(jTeam.SelectToken("id")?.ToString(), "")
                            Dim team_abv As String = If(jTeam.SelectToken("Abv")?.ToString(), "")
                            If team_name.Trim <> "" And team_id.Trim <> "" Then
                                ' For example "North  Tigers   ID:[7]   ABV:{TIG}"; the ID goes in
                                ' square brackets and the abbreviation in braces so the selection
                                ' handler can pull out each one.
                                sList.Add(division & "  " & team_name & "   ID:[" & team_id & "]   ABV:{" & team_abv & "}")
                            End If
                        Next
                        ' Sorting happens per division, so divisions keep the order of the JSON
                        ' properties and only the teams within each are alphabetical.
                        sList.Sort()
                        For Each sData As String In sList
                            lstTeamIDs.Items.Add(sData)
                        Next
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub lstTeamIDs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstTeamIDs.SelectedIndexChanged
        If lstTeamIDs.Items.Count > 0 AndAlso lstTeamIDs.SelectedIndex >= 0 Then
            Dim sSelectedRow As String = ""
            sSelectedRow = lstTeamIDs.SelectedItem.ToString
            Dim nStartposition As Integer = -1
            nStartposition = sSelectedRow.IndexOf("[")
            Dim nEndPosition As Integer = -1
            nEndPosition = sSelectedRow.IndexOf("]")
            If nEndPosition > nStartposition Then
                Dim sTeamID As String = sSelectedRow.Substring(nStartposition + 1, nEndPosition - nStartposition - 1)
                _SelectedHomeID = sTeamID
            End If

            ' The abbreviation is extracted on its own; if a row's braces are unusable,
            ' _SelectedHomeABV keeps its previous value while the ID may still change.
            nStartposition = -1
            nStartposition = sSelectedRow.IndexOf("{")
            nEndPosition = -1
            nEndPosition = sSelectedRow.IndexOf("}")
            If nEndPosition > nStartposition Then
                Dim sTeamABV As String = sSelectedRow.Substring(nStartposition + 1, nEndPosition - nStartposition - 1)
                _SelectedHomeABV = sTeamABV
            End If
            ' The label is refreshed even when no ID could be extracted, showing whatever
            ' _SelectedHomeID already held.
            lblSelectedTeamID.Text = "Selected HomeTeamID " & _SelectedHomeID
        End If
    End Sub

    Private Sub btnGetGames_Click(sender As Object, e As EventArgs) Handles btnGetGames.Click
        lstGameIDs.Items.Clear()
        ' Clearing AvailableGames along with the list keeps index positions in step for the next
        ' load.
        AvailableGames.Clear()
        If Not String.IsNullOrEmpty(_SelectedSeasonID) AndAlso Not String.IsNullOrEmpty(_SelectedHomeID) Then
            Dim sURL As String = frmMain.mySettings.APIBaseURL & "/schedule/[HID]/[SID]"
            sURL = sURL.Replace("[HID]", _SelectedHomeID)
            sURL = sURL.Replace("[SID]", _SelectedSeasonID)
            _SelectedSportSoftball = rbtnSoftball.Checked
            If rbtnSoftball.Checked Then
                sURL = sURL.Replace("scorebook", "scorebook-softball")
            End If

            Dim sJSON As String = ""
            If SendHTTPWebRequest(sURL, sJSON) AndAlso Not String.IsNullOrEmpty(sJSON) Then
                ListGameIDs(sJSON)
            End If
        End If

    End Sub

    Private Sub ListGameIDs(ByVal sJSON As String)
        Dim jDocument As JObject = Nothing

        Try
            jDocument = JObject.Parse(sJSON)
        Catch ex As Exception 'could not parse string as JSON.
        End Try
        If jDocument Is Nothing Then Exit Sub
        ' Games are read from the "games" array inside the "schedule" object.
        Dim jGames As JArray = jDocument.SelectToken("$.schedule.games")
        If Not jGames Is Nothing AndAlso jGames.Count > 0 Then
            Dim sList As New List(Of String)
            Dim nCount As Integer = 0
            For nCount = 0 To jGames.Count - 1
                Dim jGame As JObject = JObject.Parse(jGames(nCount).ToString)
                Dim game_vteam_name As String = jGame.SelectToken("visitor_team_name")
                Dim game_vteam_shortname As String = jGame.SelectToken("visitor_team_shortname")
                Dim game_vteam_id As String = jGame.SelectToken("visitor_team")
                Dim game_hteam_name As String = jGame.SelectToken("home_team_name")
                Dim game_hteam_shortname As String = jGame.SelectToken("home_team_shortname")
                Dim game_hteam_abv As String = jGame.SelectToken("home_team_abv")
                Dim game_hteam_id As String = jGame.SelectToken("home_team")
                Dim game_date As String = jGame.SelectToken("date")
                Dim game_time As String = jGame.SelectToken("time")
                Dim game_id As String = jGame.SelectToken("id")
                ' A game needs visitor name, home name, id, date and time; short names, team IDs
                ' and the abbreviation may still be Nothing on the stored game.
                If Trim(game_vteam_name) <> "" And Trim(game_hteam_name) <> "" And Trim(game_id) <> "" And Trim(game_date) <> "" And Trim(game_time) <> "" Then
                    Dim oGame As New game
                    oGame.gameID = game_id
                    With oGame
                        .awayteam.shortname = game_vteam_shortname
                        .awayteam.teamname = game_vteam_name
                        .awayteam.teamlinkid = game_vteam_id
                        .hometeam.shortname = game_hteam_shortname
                        .hometeam.teamname = game_hteam_name
                        .hometeam.teamlinkid = game_hteam_id
                        .hometeam.abv = game_hteam_abv
                    End With
                    ' A game is added to AvailableGames only together with its row below, which
                    ' keeps list index and game index matching.
                    AvailableGames.Add(oGame)

                    ' Rows are not sorted, unlike seasons and teams, so list order stays the
                    ' server order that AvailableGames mirrors.
                    Dim sGame As String = game_date & " " & game_time & " " & game_vteam_name & " @ " & game_hteam_name & "  ID:[" & game_id & "]"
                    sList.Add(sGame)
                End If
            Next
            Dim sData As String = ""
            For Each sData In sList
                ' The built row always contains "  ID:[", so this check never drops one and
                ' alignment with AvailableGames holds.
                If Not sData Is Nothing AndAlso Not String.IsNullOrEmpty(sData) Then
                    lstGameIDs.Items.Add(sData)
                End If
            Next
        End If
    End Sub

    Private Sub lstGameIDs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstGameIDs.SelectedIndexChanged
        If lstGameIDs.Items.Count > 0 AndAlso lstGameIDs.SelectedIndex >= 0 Then
            ' Guards against a selected index that has no matching game.
            If AvailableGames IsNot Nothing AndAlso AvailableGames.Count > lstGameIDs.SelectedIndex Then
                ' The choice takes effect on frmMain as soon as a row is selected, before OK;
                ' Cancel only closes the dialog and does not undo it.
                frmMain._game = AvailableGames(lstGameIDs.SelectedIndex)
                frmMain._game.seasonID = _SelectedSeasonID
                lblSelectedGameID.Text = "Selected Game ID " & frmMain._game.gameID
            End If
        End If
    End Sub

    Private Function SendHTTPWebRequest(ByVal sURL As String, ByRef sResponse As String) As Boolean
        ' ServicePointManager is process-wide, so this sets TLS 1.2 for later connections in the
        ' whole application, not just this request.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim oWebReq As HttpWebRequest
        ' Create runs before the Try, so an exception from a malformed URL is not logged here and
        ' propagates to the button handler.
        oWebReq = WebRequest.Create(sURL)
        oWebReq.Method = "GET"
        Try
            ' GetResponse throws a WebException for error status codes, so those go to the Catch;
            ' the Else branch only sees other non-error codes.
            Using oWebResp As HttpWebResponse = oWebReq.GetResponse
                If oWebResp.StatusCode = HttpStatusCode.OK Then
                    Using streamResponse As Stream = oWebResp.GetResponseStream()
                        Using streamRead As New StreamReader(streamResponse)
                            sResponse = streamRead.ReadToEnd()
                        End Using
                    End Using
                    Return True
                Else
                    sResponse = ""
                    Return False
                End If
            End Using
        Catch e As Exception
            ' On any failure the generic message is logged first, then the exception text, and the
            ' function reports False without changing sResponse.
            frmMain.AddLogMessage("Error sending web request..", True)
            If Not e.Message Is Nothing Then
                frmMain.AddLogMessage(e.Message, True)
            End If
            Return False
        End Try
    End Function

End Class
