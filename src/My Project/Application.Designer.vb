Namespace My
    Partial Friend Class MyApplication
        ''' <summary>
        ''' The default instance of frmMain is the main window, so diaFindGames reaches this same
        ''' window through frmMain.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Scorebook_API_Fetch.frmMain
        End Sub
    End Class
End Namespace
