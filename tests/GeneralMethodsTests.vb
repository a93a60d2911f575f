''' <summary>
''' Exercises clsGeneralMethods and the form's copy of its string cleaner through xUnit facts. Calls
''' that open a modal message box run inside DialogAnswerer.OnUiThread, where a DialogAnswerer
''' clicks OK and counts the dialog. Each instance works in its own new temporary folder.
''' </summary>
Public Class GeneralMethodsTests

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "kbtests-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
    End Sub

    <Fact>
    Public Sub CheckDigitAndJulianDay()
        Assert.Equal("12342", clsGeneralMethods.AppendCheckDigit("1234"))
        Assert.Throws(Of InvalidCastException)(Sub() clsGeneralMethods.AppendCheckDigit("12a"))
        ' The expected numbers are days of the year: 31 January days plus 1 gives 32, and 31
        ' December of leap year 2024 gives 366.
        Assert.Equal(32L, clsGeneralMethods.ConvertDateToJulian(New Date(2023, 2, 1)))
        Assert.Equal(366L, clsGeneralMethods.ConvertDateToJulian(New Date(2024, 12, 31)))
    End Sub

    <Fact>
    Public Sub ConfigBackupIsReadBackAndAFailingRestoreIsReported()
        Dim strBefore As String = clsAppConfigSettings.ReadSetting("ConnectionString")
        Try
            clsAppConfigSettings.WriteSetting("ConnectionString", "Data Source=nowhere;Initial Catalog=none")
            clsGeneralMethods.BackUpConfig("KnockingBoxTests")
            Dim strBackup As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & _
                "\KnockingBoxTests\" & Path.GetFileName(GetType(clsGeneralMethods).Assembly.Location) & ".config"
            Assert.Equal("Data Source=nowhere;Initial Catalog=none", clsGeneralMethods.GetNodeValueFromXML("configuration/appSettings", strBackup))

            clsAppConfigSettings.WriteSetting("ConnectionString", "")
            clsGeneralMethods.BackUpConfig("KnockingBoxTests")
            ' A backup holding an empty connection string is expected to make RestoreConfig report
            ' failure.
            Assert.False(clsGeneralMethods.RestoreConfig("KnockingBoxTests"))
        Finally
            ' The real application setting was changed above, so it is put back even when an
            ' assertion fails.
            clsAppConfigSettings.WriteSetting("ConnectionString", strBefore)
        End Try
    End Sub

    <Fact>
    Public Sub CsvImportKeepsQuotedCommasAndSkipsLongRowsAndExportQuotesAll()
        Dim strIn As String = Path.Combine(m_strFolder, "in.csv")
        ' Of the three data rows, the one with an extra field should raise one validation dialog
        ' and be dropped. The quoted comma stays inside the name, and Qty stays the text 45.
        File.WriteAllText(strIn, "Name,Qty" & vbCrLf & """Smith, J"",12" & vbCrLf & "Jones,3,extra" & vbCrLf & "Brown,45" & vbCrLf)
        Dim ds As DataSet = Nothing
        ' The modal dialog's loop runs on the calling thread, so the answerer's timer must be
        ' created on that same thread.
        DialogAnswerer.OnUiThread(Sub()
                                       Using answer As New DialogAnswerer("File Validation Error", "OK")
                                           ds = New clsGeneralMethods().ConvertcsvToDataset(strIn, "Stock", ",")
                                           Assert.Equal(1, answer.Answered)
                                       End Using
                                   End Sub)
        Dim rows = ds.Tables("Stock").Rows
        Assert.Equal(2, rows.Count)
        Assert.Equal("Smith, J", rows(0)("Name"))
        Assert.Equal("45", rows(1)("Qty"))

        Dim strOut As String = Path.Combine(m_strFolder, "out.csv")
        Call New clsGeneralMethods().WritetocsvFile(strOut, ds)
        Assert.Equal({"""Name"",""Qty""", """Smith, J"",""12""", """Brown"",""45"""}, File.ReadAllLines(strOut))
    End Sub

    <Fact>
    Public Sub ExcelImportRefusesOtherFileTypes()
        DialogAnswerer.OnUiThread(Sub()
                                       Using answer As New DialogAnswerer("Error wrong file type", "OK")
                                           ' No stock.csv is ever created; the extension alone is
                                           ' expected to bring up the dialog and give Nothing.
                                           Assert.Null(New clsGeneralMethods().ReadExcelIntoDataset(Path.Combine(m_strFolder, "stock.csv")))
                                           Assert.Equal(1, answer.Answered)
                                       End Using
                                   End Sub)
    End Sub

    <Fact>
    Public Sub ImageBytesRoundTrip()
        Dim strImage As String = Path.Combine(m_strFolder, "tag.png")
        Using bmp As New Bitmap(3, 2)
            bmp.Save(strImage, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim intSize As Integer
        Dim data() As Byte = clsGeneralMethods.ReadImageToByteArray(strImage, intSize)
        Assert.Equal(New FileInfo(strImage).Length, CLng(intSize))
        Assert.Equal(3, clsGeneralMethods.GetImageFromByteArray(data).Width)
    End Sub

    <Fact>
    Public Sub StringCleaners()
        Dim strDirty As String = "A&nbsp;B 1" & vbTab & ChrW(233) & "-2"
        ' The expected text drops the &nbsp; entity, the space, the tab and the accented e, and
        ' both cleaners must agree.
        Assert.Equal("AB1-2", clsGeneralMethods.cleanString(strDirty))
        Assert.Equal("AB1-2", frmKnockingBoxAuto_Adam.CleanString(strDirty))
        Assert.Equal("OBrien  Co.", clsGeneralMethods.CleanInput("O'Brien & Co."))
        ' By default CR and LF are kept and the tab removed; passing False removes CR and LF too.
        Assert.Equal("a" & vbCrLf & "b", clsGeneralMethods.StripControlChars("a" & vbCrLf & "b" & vbTab))
        Assert.Equal("ab", clsGeneralMethods.StripControlChars("a" & vbCrLf & "b", False))
    End Sub

End Class
