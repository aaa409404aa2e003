Imports System.IO

Public Class clsLog

    Public Property LogLoc As String

    ''' <summary>
    ''' Appends the message, already stamped by the caller, as one line of the file at LogLoc.
    ''' </summary>
    Public Sub AddMSG(ByVal sMSG As String, Optional ByVal IsError As Boolean = False)
        File.AppendAllText(LogLoc, sMSG & Environment.NewLine)
    End Sub

End Class
