' Stand-in for the league's Scorebook web API, so the program can run and be tested without it.
' It answers GET on 127.0.0.1 only: baseball under /scorebook/api/, softball under
' /scorebook-softball/api/, each answer computed from that sport's part of ScorebookData.json,
' which is read again on every request. The token is ignored; what it does not know gets 404.
' Start: mono ScorebookAPI.exe PORT [DATAFILE]
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Module ScorebookAPI

    Sub Main(ByVal args As String())
        Dim sDataPath As String = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScorebookData.json"))
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("Scorebook API stand-in: http://127.0.0.1:" & args(0) & "/scorebook/api")
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim jAnswer As JObject = Nothing
            Try
                Dim sParts() As String = context.Request.Url.AbsolutePath.Trim("/"c).Split("/"c)
                Dim jSport As JObject = JObject.Parse(File.ReadAllText(sDataPath))(sParts(0))
                If jSport IsNot Nothing AndAlso sParts.Length > 2 AndAlso sParts(1) = "api" AndAlso context.Request.HttpMethod = "GET" Then
                    jAnswer = Answer(jSport, sParts.Skip(2).ToArray())
                End If
                context.Response.StatusCode = If(jAnswer Is Nothing, 404, 200)
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                context.Response.StatusCode = 500
            End Try
            Dim body() As Byte = Encoding.UTF8.GetBytes(If(jAnswer Is Nothing, "", jAnswer.ToString()))
            context.Response.ContentType = "application/json"
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' The answer for the path after "api/", or Nothing for a path, season, team or game it does not know.
    ''' </summary>
    Private Function Answer(ByVal jSport As JObject, ByVal p() As String) As JObject
        Dim seasons As JArray = jSport("seasons"), teams As JArray = jSport("teams"), games As JArray = jSport("games")
        If p.Length = 1 AndAlso p(0) = "seasons" Then
            Return New JObject From {{"seasons", New JArray(seasons.Select(Function(s) Pick(s, "id", "fullname")))}}

        ElseIf p.Length = 2 AndAlso p(0) = "teams" AndAlso Find(seasons, "id", p(1)) IsNot Nothing Then
            Dim jDivisions As New JObject
            For Each t As JToken In teams.Where(Function(x) x("seasons").Values(Of String).Contains(p(1)))
                If jDivisions(CStr(t("division"))) Is Nothing Then jDivisions(CStr(t("division"))) = New JArray
                CType(jDivisions(CStr(t("division"))), JArray).Add(Pick(t, "id", "name", "Abv"))
            Next
            Return New JObject From {{"teams", jDivisions}}

        ElseIf p.Length = 3 AndAlso p(0) = "schedule" AndAlso Team(teams, p(1), p(2)) IsNot Nothing Then
            Dim jGames As New JArray
            For Each g As JToken In games.Where(Function(x) CStr(x("season")) = p(2) AndAlso (CStr(x("home")) = p(1) OrElse CStr(x("visitor")) = p(1)))
                Dim home As JToken = Find(teams, "id", g("home")), visitor As JToken = Find(teams, "id", g("visitor"))
                jGames.Add(New JObject From {{"id", g("id")}, {"date", g("date")}, {"time", g("time")},
                    {"home_team", home("id")}, {"home_team_name", home("name")}, {"home_team_shortname", home("shortname")}, {"home_team_abv", home("Abv")},
                    {"visitor_team", visitor("id")}, {"visitor_team_name", visitor("name")}, {"visitor_team_shortname", visitor("shortname")}})
            Next
            Return New JObject From {{"schedule", New JObject From {{"games", jGames}}}}

        ElseIf p.Length = 4 AndAlso p(0) = "team" AndAlso p(2) = "roster" AndAlso Team(teams, p(1), p(3)) IsNot Nothing Then
            Dim jRoster As New JObject From {{"pitchers", New JArray}, {"catchers", New JArray}, {"infielders", New JArray}, {"outfielders", New JArray}}
            For Each pl As JToken In Players(jSport, p(1), p(3))
                CType(jRoster(Group(CStr(pl("position")))), JArray).Add(Pick(pl, "id", "position", "number", "firstname", "lastname", "bats_throws", "hometown"))
            Next
            Return New JObject From {{"teamRoster", New JObject From {{"roster", jRoster}}}}

        ElseIf p.Length = 5 AndAlso p(0) = "statistics" AndAlso p(1) = "all" AndAlso p(3) = "team" AndAlso Team(teams, p(4), p(2)) IsNot Nothing Then
            Dim jBatting As New JArray, jPitching As New JArray
            For Each pl As JToken In Players(jSport, p(4), p(2))
                If pl("batting") IsNot Nothing Then jBatting.Add(Batting(pl))
                If pl("pitching") IsNot Nothing Then jPitching.Add(Pitching(pl, CInt(jSport("innings"))))
            Next
            Return New JObject From {{"statistics", New JObject From {{"types", New JObject From {
                {"batting", New JObject From {{"stats", jBatting}}},
                {"fielding", New JObject From {{"stats", New JArray}}},
                {"pitching", New JObject From {{"stats", jPitching}}}}}}}}

        ElseIf p.Length = 2 AndAlso p(0) = "game" AndAlso Find(games, "id", p(1)) IsNot Nothing Then
            Dim g As JToken = Find(games, "id", p(1))
            Return New JObject From {{"game", New JObject From {{"id", g("id")}, {"status_code", g("status_code")}, {"probable_lineups", New JObject From {
                {"home", New JObject From {{"batters", New JArray(g("probable")("home").Select(Function(id) New JObject From {{"id", id}}))}}},
                {"visitor", New JObject From {{"batters", New JArray(g("probable")("visitor").Select(Function(id) New JObject From {{"id", id}}))}}}}}}}}

        ElseIf p.Length = 3 AndAlso p(0) = "game" AndAlso p(2) = "currentgame" Then
            ' The live game (status_code 1) whose home team has this abbreviation.
            Dim g As JToken = games.FirstOrDefault(Function(x) CInt(x("status_code")) = 1 AndAlso CStr(Find(teams, "id", x("home"))("Abv")) = p(1))
            If g Is Nothing Then Return Nothing
            Return New JObject From {{"Teams", New JObject From {
                {"Home", New JObject From {{"BattingOrder", Order(jSport, g, "home")}}},
                {"Guest", New JObject From {{"BattingOrder", Order(jSport, g, "visitor")}}}}}}
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' One side's batting order with this game's figures, its current batter and the season figures.
    ''' </summary>
    Private Function Order(ByVal jSport As JObject, ByVal g As JToken, ByVal sSide As String) As JArray
        Dim jOrder As New JArray
        For Each b As JToken In g("batting_order")(sSide)
            Dim pl As JToken = jSport("players").FirstOrDefault(Function(x) CStr(x("id")) = CStr(b("Id")) AndAlso CStr(x("season")) = CStr(g("season")))
            Dim jAll As JObject = Batting(pl)
            Dim jSeason As JObject = Pick(jAll, "AB", "H", "HR", "RBI")
            jSeason("AvgFormatted") = jAll("AVG")
            jOrder.Add(New JObject From {{"Id", b("Id")}, {"BatterSlot", b("BatterSlot")}, {"CurrentBatter", If(CStr(b("Id")) = CStr(g("current_batter")), 1, 0)},
                {"Game", Pick(b, "AB", "H", "HR")}, {"Season", jSeason}})
        Next
        Return jOrder
    End Function

    ''' <summary>
    ''' Season batting figures with AVG, OBP and SLG computed from the counting figures.
    ''' </summary>
    Private Function Batting(ByVal pl As JToken) As JObject
        Dim b As JObject = pl("batting").DeepClone()
        Dim n = Function(sKey As String) CInt(b(sKey))
        b("player_id") = pl("id")
        b("AVG") = Rate(n("H"), n("AB"))
        b("OBP") = Rate(n("H") + n("BB") + n("HBP"), n("AB") + n("BB") + n("HBP") + n("SF"))
        b("SLG") = Rate(n("H") + n("2B") + 2 * n("3B") + 3 * n("HR"), n("AB"))
        Return b
    End Function

    ''' <summary>
    ''' Season pitching figures with ERA computed over the sport's innings per game; IP "12.1" is 37 outs.
    ''' </summary>
    Private Function Pitching(ByVal pl As JToken, ByVal iInnings As Integer) As JObject
        Dim pt As JObject = pl("pitching").DeepClone()
        Dim sIP() As String = CStr(pt("IP")).Split("."c)
        Dim iOuts As Integer = CInt(sIP(0)) * 3 + If(sIP.Length > 1, CInt(sIP(1)), 0)
        pt("player_id") = pl("id")
        pt("ERA") = If(iOuts = 0, "-.--", (iInnings * 3 * CInt(pt("ER")) / iOuts).ToString("0.00", CultureInfo.InvariantCulture))
        Return pt
    End Function

    ''' <summary>
    ''' A batting rate in the usual form: 0.3333 is ".333", 1 is "1.000".
    ''' </summary>
    Private Function Rate(ByVal iNumerator As Integer, ByVal iDenominator As Integer) As String
        If iDenominator = 0 Then Return ".000"
        Dim s As String = (iNumerator / iDenominator).ToString("0.000", CultureInfo.InvariantCulture)
        Return If(s.StartsWith("0"), s.Substring(1), s)
    End Function

    Private Function Group(ByVal sPosition As String) As String
        Select Case sPosition.ToUpper
            Case "P", "RHP", "LHP" : Return "pitchers"
            Case "C" : Return "catchers"
            Case "LF", "CF", "RF", "OF" : Return "outfielders"
            Case Else : Return "infielders"
        End Select
    End Function

    Private Function Team(ByVal teams As JArray, ByVal sTeamID As String, ByVal sSeasonID As String) As JToken
        Return teams.FirstOrDefault(Function(t) CStr(t("id")) = sTeamID AndAlso t("seasons").Values(Of String).Contains(sSeasonID))
    End Function

    Private Function Players(ByVal jSport As JObject, ByVal sTeamID As String, ByVal sSeasonID As String) As IEnumerable(Of JToken)
        Return jSport("players").Where(Function(x) CStr(x("team")) = sTeamID AndAlso CStr(x("season")) = sSeasonID)
    End Function

    Private Function Find(ByVal arr As JToken, ByVal sKey As String, ByVal value As Object) As JToken
        Return arr.FirstOrDefault(Function(x) CStr(x(sKey)) = CStr(value))
    End Function

    Private Function Pick(ByVal jFrom As JToken, ByVal ParamArray names() As String) As JObject
        Dim j As New JObject
        For Each s As String In names
            If jFrom(s) IsNot Nothing Then j(s) = jFrom(s)
        Next
        Return j
    End Function

End Module
