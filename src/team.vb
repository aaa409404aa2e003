''' <summary>
''' Serializable team record whose players list starts empty, never Nothing.
''' </summary>
<Serializable()>
Public Class team

    Public players As New List(Of player)
    Public Property teamname() As String
    Public Property shortname() As String
    Public Property abv() As String
    Public Property teamlinkid() As String

End Class
