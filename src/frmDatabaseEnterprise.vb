''' <summary>
''' Creates the database and its tables on the server that the user names and saves the connection.
''' Returns Yes when both are created; Cancel returns No.
''' </summary>
Public Class frmDatabaseEnterprise

    Private Sub frmDatabaseEnterprise_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The create script names the database, so the name the tables go into starts as that one.
        txtDatabase.Text = gStrDatabaseName
    End Sub

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Dim ErrorMessage As String = ""
        Dim ConnectionString As String = ""

        If CreateDatabaseForEnterprise(ErrorMessage, txtServer.Text, txtDatabase.Text, txtUser.Text, txtPassword.Text) AndAlso _
           CreateTablesForEnterprise(ErrorMessage, ConnectionString, txtServer.Text, txtDatabase.Text, txtUser.Text, txtPassword.Text) Then
            g_strConnectionString = ConnectionString
            clsAppConfigSettings.WriteSetting("ConnectionString", ConnectionString)
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        Else
            MsgBox("Failed to create Database !" & vbCrLf & ErrorMessage, MsgBoxStyle.Exclamation, "Create New Database")
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub

End Class
