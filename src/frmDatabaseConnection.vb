''' <summary>
''' Edits the saved database connection. Save returns Yes once the connection is tested and saved;
''' Cancel returns No.
''' </summary>
Public Class frmDatabaseConnection

    Public Sub New(ByVal strSoftwareVersion As String)
        InitializeComponent()
        ' The window title gains the software version passed in, after " - ".
        Me.Text = Me.Text & " - " & strSoftwareVersion
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim strConnection As String = "Data Source=" & txtServer.Text & ";Initial Catalog=" & txtDatabase.Text & _
            ";Persist Security Info=True;User ID=" & txtUser.Text & ";Password=" & txtPassword.Text

        ' The global and the saved setting change only after a test connection succeeds; on
        ' failure the dialog stays open with the old values kept.
        If clsGeneralMethods.ConnectToDatabase(strConnection) Then
            g_strConnectionString = strConnection
            clsAppConfigSettings.WriteSetting("ConnectionString", strConnection)
            ' Setting DialogResult closes the dialog when it is shown modally.
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        Else
            MsgBox("Can not connect to the database with these settings !", MsgBoxStyle.Exclamation, "Database Connection")
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel answers No, not Cancel, so callers test for Yes.
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub

End Class
