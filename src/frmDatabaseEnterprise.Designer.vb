<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatabaseEnterprise
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblServer = New System.Windows.Forms.Label
        Me.lblDatabase = New System.Windows.Forms.Label
        Me.lblUser = New System.Windows.Forms.Label
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.txtDatabase = New System.Windows.Forms.TextBox
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.btnCreate = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(12, 15)
        Me.lblServer.Size = New System.Drawing.Size(100, 20)
        Me.lblServer.Text = "Server :"
        '
        'lblDatabase
        '
        Me.lblDatabase.Location = New System.Drawing.Point(12, 45)
        Me.lblDatabase.Size = New System.Drawing.Size(100, 20)
        Me.lblDatabase.Text = "Database Name :"
        '
        'lblUser
        '
        Me.lblUser.Location = New System.Drawing.Point(12, 75)
        Me.lblUser.Size = New System.Drawing.Size(100, 20)
        Me.lblUser.Text = "User :"
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(12, 105)
        Me.lblPassword.Size = New System.Drawing.Size(100, 20)
        Me.lblPassword.Text = "Password :"
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(120, 12)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(220, 20)
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(120, 42)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(220, 20)
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(120, 72)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(220, 20)
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(120, 102)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(220, 20)
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(184, 140)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 25)
        Me.btnCreate.Text = "Create"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(265, 140)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.Text = "Cancel"
        '
        'frmDatabaseEnterprise
        '
        Me.AcceptButton = Me.btnCreate
        Me.ClientSize = New System.Drawing.Size(354, 177)
        Me.Controls.Add(Me.lblServer)
        Me.Controls.Add(Me.lblDatabase)
        Me.Controls.Add(Me.lblUser)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.txtServer)
        Me.Controls.Add(Me.txtDatabase)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmDatabaseEnterprise"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create Database"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
