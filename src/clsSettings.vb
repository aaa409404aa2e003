Public Class clsSettings

    Public Property gameID As String
    Public Property seasonID As String

    Public Property HomeTeamLinkID As String
    Public Property HomeTeamName As String
    Public Property HomeTeamABV As String
    Public Property AwayTeamLinkID As String
    Public Property AwayTeamName As String

    ''' <summary>
    ''' SoftballGame and WriteDebugJSONSamples both start False and stay so unless set.
    ''' </summary>
    Public Property SoftballGame As Boolean = False
    Public Property WriteDebugJSONSamples As Boolean = False

    ''' <summary>
    ''' Every request is built on this address; softball swaps "scorebook" for "scorebook-softball".
    ''' </summary>
    Public Property APIBaseURL As String = "https://scorebook.northwoodsleague.com/api"

End Class
