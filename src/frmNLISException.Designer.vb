<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNLISException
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
        Me.lblAction = New System.Windows.Forms.Label
        Me.txtAction = New System.Windows.Forms.TextBox
        Me.lblInstructions = New System.Windows.Forms.Label
        Me.txtInstructions = New System.Windows.Forms.TextBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblAction
        '
        Me.lblAction.Location = New System.Drawing.Point(12, 12)
        Me.lblAction.Size = New System.Drawing.Size(460, 20)
        Me.lblAction.Text = "Action :"
        '
        'txtAction
        '
        Me.txtAction.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.txtAction.Location = New System.Drawing.Point(12, 35)
        Me.txtAction.Name = "txtAction"
        Me.txtAction.ReadOnly = True
        Me.txtAction.Size = New System.Drawing.Size(460, 29)
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(12, 75)
        Me.lblInstructions.Size = New System.Drawing.Size(460, 20)
        Me.lblInstructions.Text = "Instructions :"
        '
        'txtInstructions
        '
        Me.txtInstructions.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.txtInstructions.Location = New System.Drawing.Point(12, 98)
        Me.txtInstructions.Multiline = True
        Me.txtInstructions.Name = "txtInstructions"
        Me.txtInstructions.ReadOnly = True
        Me.txtInstructions.Size = New System.Drawing.Size(460, 120)
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Location = New System.Drawing.Point(382, 230)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(90, 30)
        Me.btnOk.Text = "OK"
        '
        'frmNLISException
        '
        Me.AcceptButton = Me.btnOk
        Me.ClientSize = New System.Drawing.Size(484, 272)
        Me.Controls.Add(Me.lblAction)
        Me.Controls.Add(Me.txtAction)
        Me.Controls.Add(Me.lblInstructions)
        Me.Controls.Add(Me.txtInstructions)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmNLISException"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NLIS Exception"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAction As System.Windows.Forms.Label
    Friend WithEvents txtAction As System.Windows.Forms.TextBox
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents txtInstructions As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
