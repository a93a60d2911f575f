''' <summary>
''' Shows the operator the action and instructions of an NLIS exception until OK.
''' </summary>
Public Class frmNLISException

    Public Sub New(ByVal strAction As String, ByVal strInstructions As String)
        InitializeComponent()
        txtAction.Text = strAction
        txtInstructions.Text = strInstructions
    End Sub

End Class
