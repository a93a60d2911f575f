''' <summary>
''' Tells the user that the program must restart; the button restarts it.
''' </summary>
Public Class frmRestartScreen

    Private Sub btnRestart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestart.Click
        Application.Restart()
    End Sub

End Class
