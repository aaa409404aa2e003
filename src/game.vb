<Serializable()>
Public Class game

    Public Property gameID() As String
    Public Property seasonID() As String
    ''' <summary>
    ''' Passed ByRef to ProcessProbableLineUpsStatus, so it is a field rather than a property.
    ''' </summary>
    Public gameStatusLive As Boolean

    ''' <summary>
    ''' Created with the game, so team fields can be set without a null check.
    ''' </summary>
    Public hometeam As New team
    Public awayteam As New team

End Class
