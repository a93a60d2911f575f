' Shows a dialog when the database connection is lost or on first run, displaying the server and
' database name parsed from the global connection string. The constructor sets the message and
' mode, and Load fills the fields before sizing the layout. In first-run mode the form grows
' taller and offers options to create or configure a database, with file and log path boxes. OK
' asks for a setup password and, if it matches, closes with OK (create new, paths copied to
' globals) or Yes (configure). Cancel closes with No.
Option Explicit On

Imports System.ComponentModel

Public Class frmDatabaseConnectionLost

#Region " Variables "
    Private blnIsConnectionOk As Boolean
    Private WithEvents brsFile As New OpenFileDialog()

    Private m_strServer As String = ""
    Private m_strDBName As String = ""
    Private m_strText As String = ""

    ''' <summary>
    ''' Selects the mode: when True, extra controls are shown and FormValidate checks the paths;
    ''' when False, validation always passes.
    ''' </summary>
    Private m_blnFirstTimeRun As Boolean = False
#End Region

#Region " Form Events "

    ''' <summary>
    ''' Only stores the values here; the controls are filled later in Load, so both must be supplied
    ''' before the form is shown.
    ''' </summary>
    Public Sub New(ByVal strText As String, ByVal blnFirstTimeRun As Boolean)
        ' Call the Designer Code to get everything set up.
        InitializeComponent()

        m_strText = strText
        m_blnFirstTimeRun = blnFirstTimeRun
    End Sub

    Private Sub frmDatabaseConnectionLost_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Populate Form data.

        PopulateFormData()

        'Init Form layout
        InitFormLayout()
    End Sub
#End Region

#Region " Private Functions and Sub Routines "

    ''' <summary>
    ''' The two heights size the form to fit with or without the path controls.
    ''' </summary>
    Private Sub InitFormLayout()
        If m_blnFirstTimeRun Then
            Me.Size = New Size(Me.Size.Width, 458)
            radCreateNewDB.Visible = True
            radConfigDB.Visible = True
            lblDBFilePath.Visible = True
            lblDBLogPath.Visible = True
            txtDBFilePath.Visible = True
            txtDBLogPath.Visible = True
            btnDBFilePath.Visible = True
            btnDBLogPath.Visible = True

            ' Preset paths fill the boxes; FormValidate rejects them while they still contain the
            ' placeholder file names.
            txtDBFilePath.Text = g_strPresetDBFilePath
            txtDBLogPath.Text = g_strPresetDBLogPath

        Else
            Me.Size = New Size(Me.Size.Width, 364)
            radCreateNewDB.Visible = False
            radConfigDB.Visible = False
            lblDBFilePath.Visible = False
            lblDBLogPath.Visible = False
            txtDBFilePath.Visible = False
            txtDBLogPath.Visible = False
            btnDBFilePath.Visible = False
            btnDBLogPath.Visible = False

            ' These start disabled in this mode, while in first-run mode their enabled state is
            ' driven by radCreateNewDB_CheckedChanged.
            lblDBFilePath.Enabled = False
            lblDBLogPath.Enabled = False
            txtDBFilePath.Enabled = False
            txtDBLogPath.Enabled = False
            btnDBFilePath.Enabled = False
            btnDBLogPath.Enabled = False
        End If

        Me.Update()

    End Sub

    ''' <summary>
    ''' Splits the connection string on ';' and accepts only 5 or 3 segments, taking the text after
    ''' the first '=' of segments 0 and 1. For example,
    ''' "Server=S1;Database=D1;Trusted_Connection=True" gives 3 segments, server "S1" and name "D1".
    ''' Any other count leaves all fields, including lblText, unchanged.
    ''' </summary>
    Private Sub PopulateFormData()
        Dim strSplit() As String = Nothing

        Try
            If Not g_strConnectionString Is Nothing Then
                strSplit = g_strConnectionString.Split(";")

                If strSplit.Length = 5 Then
                    m_strServer = strSplit(0).Split("=")(1).Trim()
                    m_strDBName = strSplit(1).Split("=")(1).Trim()

                    txtServerName.Text = m_strServer
                    txtDBName.Text = m_strDBName
                    lblText.Text = m_strText
                ElseIf strSplit.Length = 3 Then
                    m_strServer = strSplit(0).Split("=")(1).Trim()
                    m_strDBName = strSplit(1).Split("=")(1).Trim()

                    txtServerName.Text = m_strServer
                    txtDBName.Text = m_strDBName
                    lblText.Text = m_strText
                End If
            End If
        Catch ex As Exception
            ' A segment without '=' makes index 1 out of range, and that exception is reported
            ' here.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Populate Form Data")
        End Try
    End Sub

    ''' <summary>
    ''' All four checks must pass. "C:\Data\AddDBFileNameHere.mdf" fails on the placeholder, and
    ''' "C:\Data\x.MDF" fails because Contains is case-sensitive. The checks apply whichever radio
    ''' button is chosen.
    ''' </summary>
    Private Function FormValidate() As Boolean
        Dim blnResult As Boolean = True

        If m_blnFirstTimeRun = False Then Return True

        If txtDBFilePath.Text.Contains("AddDBFileNameHere.mdf") Then
            blnResult = False
        End If

        If txtDBFilePath.Text.Contains(".mdf") = False Then
            blnResult = False
        End If

        If txtDBLogPath.Text.Contains("AddDBLogFileNameHere.ldf") Then
            blnResult = False
        End If

        If txtDBLogPath.Text.Contains(".ldf") = False Then
            blnResult = False
        End If

        Return blnResult
    End Function

#End Region

#Region " Control Events "

    ''' <summary>
    ''' Setting DialogResult closes the modal form, so a failed check or wrong password leaves it
    ''' open for another try.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Dim sPassword As String

        If FormValidate() = True Then
            sPassword = InputBox("Please enter DB SetUp Password:", "Password required!")

            If sPassword.Equals(g_stringDBSetUpPass) = True Then
                If radCreateNewDB.Checked = True Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK

                    ' Paths are copied only for the create option, so callers receiving Yes must
                    ' not rely on these globals.
                    gStrDBFilePath = txtDBFilePath.Text
                    gStrDBLogPath = txtDBLogPath.Text
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.Yes
                End If
            Else
                MsgBox("Invalid Password or User Cancelled! Please try again!", MsgBoxStyle.Information, "Invalid Login")
            End If
        Else
            MsgBox("Please check your DB File and DB Log File Paths !", MsgBoxStyle.Information, "Invalid File Path")
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' No is distinct from the OK and Yes results, letting the caller tell a cancel apart.
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub

    ''' <summary>
    ''' Ties the path controls' enabled state to the create option.
    ''' </summary>
    Private Sub radCreateNewDB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radCreateNewDB.CheckedChanged
        If radCreateNewDB.Checked = True Then
            lblDBFilePath.Enabled = True
            lblDBLogPath.Enabled = True
            txtDBFilePath.Enabled = True
            txtDBLogPath.Enabled = True
            btnDBFilePath.Enabled = True
            btnDBLogPath.Enabled = True
        Else
            lblDBFilePath.Enabled = False
            lblDBLogPath.Enabled = False
            txtDBFilePath.Enabled = False
            txtDBLogPath.Enabled = False
            btnDBFilePath.Enabled = False
            btnDBLogPath.Enabled = False
        End If
    End Sub

    Private Sub btnDBFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDBFilePath.Click
        ' If the folder browser is cancelled, the box becomes a backslash followed by the global
        ' file name.
        txtDBFilePath.Text = BrowseFolder() & "\" & gStrDBFileName
    End Sub

    ''' <summary>
    ''' Starts at My Computer, returns "" unless the user confirms, and disposes the dialog before
    ''' returning.
    ''' </summary>
    Private Function BrowseFolder() As String
        Dim dlg As FolderBrowserDialog = New FolderBrowserDialog()
        Dim strFolderPath As String = ""

        dlg.ShowNewFolderButton = True
        dlg.RootFolder = Environment.SpecialFolder.MyComputer
        If (dlg.ShowDialog() = DialogResult.OK) Then
            strFolderPath = dlg.SelectedPath
        End If
        dlg.Dispose()

        Return strFolderPath
    End Function

    Private Sub btnDBLogPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDBLogPath.Click
        ' Same pattern as the data file: the chosen folder plus the global log file name.
        txtDBLogPath.Text = BrowseFolder() & "\" & gStrDBLogName
    End Sub

#End Region

End Class
