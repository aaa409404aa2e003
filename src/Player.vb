' Plain serializable containers for one player's identity and stats, with every value kept as a
' String so no number parsing happens here. A player owns one instance of each of the four stat
' classes, created as soon as the player is, so callers can set or read values such as
' seasonpitching.era without a null check. Season pitching and season batting carry full stat
' lines including rate stats, while game batting holds only at-bats, hits and home runs.
Imports Newtonsoft.Json
<Serializable()>
Public Class pitching

    Public Property ip() As String
    Public Property runs() As String
    Public Property er() As String
    Public Property hits() As String
    Public Property bb() As String
    Public Property so() As String
    Public Property era() As String
    Public Property wins() As String
    Public Property losses() As String
    Public Property bf() As String
    Public Property games() As String
    Public Property gs() As String
    Public Property cg() As String
    Public Property cgl() As String
    Public Property sho() As String
    Public Property sv() As String
    Public Property bsv() As String
    Public Property oobp() As String
    Public Property oslg() As String
    Public Property oavg() As String

End Class

<Serializable()>
Public Class seasonbatting

    Public Property ab() As String
    Public Property runs() As String
    Public Property hits() As String
    Public Property hr() As String
    Public Property rbi() As String
    Public Property bb() As String
    Public Property so() As String
    Public Property sf() As String
    Public Property sb() As String
    Public Property dp() As String
    Public Property obp() As String
    Public Property slg() As String
    ''' <summary>
    ''' Rate values such as avg, obp and slg are stored as supplied, because nothing here derives
    ''' them from the counting fields.
    ''' </summary>
    Public Property avg() As String

End Class

<Serializable()>
Public Class gamebatting

    Public Property ab() As String
    Public Property hits() As String
    Public Property hr() As String

End Class

''' <summary>
''' No feed fills this yet; it is kept so each player carries all four stat sections.
''' </summary>
<Serializable()>
Public Class gamepitching

End Class

<Serializable()>
Public Class player
    Public Property playerid() As String
    Public Property position() As String
    Public Property jersey() As String
    Public Property playername() As String
    Public Property fname() As String
    Public Property lname() As String
    Public Property bats() As String
    Public Property hometown() As String
    Public Property rostername() As String
    Public Property batorder() As String
    Public Property ingame() As String
    Public Property iscurrentbatter() As String


    ''' <summary>
    ''' These are fields rather than properties, and each is initialised inline, so a new player
    ''' never has a Nothing stat section.
    ''' </summary>
    Public seasonpitching As pitching = New pitching
    Public seasonbatting As seasonbatting = New seasonbatting
    Public gamebatting As gamebatting = New gamebatting
    Public gamepitching As gamepitching = New gamepitching

End Class
