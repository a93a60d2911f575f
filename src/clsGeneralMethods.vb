' Shared and instance helpers for barcode check digits, day-of-year numbers, backing up and
' restoring the application's config file, a daily error log, Excel and delimited-text import into
' DataSets, CSV export, image byte conversion, string cleaning, SQL Server access and a monthly
' depreciation update. RestoreConfig reads the backup written by BackUpConfig through
' GetNodeValueFromXML, tests it with ConnectToDatabase and stores it in g_strConnectionString.
' BackUpConfig and RestoreConfig send their errors to WriteToLogFile. CalculateDepreciation reads
' through returnSQLDataset and writes each row through the parameterized nonquerySQL. The import
' methods show a message box and return Nothing on most failures, and ReadExcelIntoDataset,
' ConvertcsvToDataset, WritetocsvFile and CheckHeader need an instance of the class.
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Environment
Imports System.Reflection
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Net.Mail
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.Linq
Imports System.Data.DataTableExtensions

Public Class clsGeneralMethods

    ''' <summary>
    ''' Appends one check digit to a string of digits, weighting the 1st, 3rd, 5th and later
    ''' odd-placed characters by 3 and the rest by 1, then adding whatever reaches the next multiple
    ''' of ten.
    ''' </summary>
    Public Shared Function AppendCheckDigit(ByVal strBarcodeData As String) As String

        Dim strChars() As String
        Dim intCount As Integer
        Dim intTotal As Integer = 0
        Dim intCheckDigit As Integer

        ' A non-digit character throws, and the exception is passed to the caller. An empty string
        ' gets "0".
        Try
            ReDim strChars(strBarcodeData.Length - 1)

            For intCount = 0 To (strBarcodeData.Length - 1)
                ' Mid is 1-based, so element i holds character i+1; each element is a
                ' one-character string that VB converts to a number in the arithmetic below.
                strChars(intCount) = Mid(strBarcodeData, intCount + 1, 1)
            Next

            For intCount = 0 To (strChars.Length - 1)
                ' Even indexes are the first, third and later characters counted from the left,
                ' and these weigh 3.
                If (intCount Mod 2 = 0) Then
                    intTotal = intTotal + (strChars(intCount) * 3)
                Else
                    intTotal = intTotal + strChars(intCount)
                End If
            Next

            ' Divide by 10
            If intTotal Mod 10 = 0 Then
                ' A total already on a multiple of ten gives 0, which keeps the digit in 0-9
                ' rather than 10.
                intCheckDigit = 0
            Else
                ' For "123": 1*3 + 2 + 3*3 = 14, and 14 Mod 10 = 4, so the digit is 6 and the
                ' result is "1236".
                intCheckDigit = 10 - (intTotal Mod 10)
            End If

        Catch ex As Exception
            Throw
        End Try

        Return strBarcodeData & intCheckDigit.ToString

    End Function

    ''' <summary>
    ''' Returns the day of the year, 1 to 366, by counting days from 1 January of the same year and
    ''' adding one.
    ''' </summary>
    Public Shared Function ConvertDateToJulian(ByVal dtDate As DateTime) As Long
        Dim strStartDate As String

        ' Both day and month are 01, so CDate reads this string the same way whatever the
        ' culture's date order.
        strStartDate = "01/01/" & Format(Year(dtDate), "0000")

        ' The first day of the year gives 0 + 1 = 1, and a day 31 days later gives 32; the padded
        ' text such as "032" is converted back to a Long, so the padding is lost.
        ConvertDateToJulian = Format(DateDiff("d", CDate(strStartDate), dtDate) + 1, "000")

    End Function

    ''' <summary>
    ''' Copies the running assembly's .config file into a folder under the user's local application
    ''' data and overwrites any earlier copy; RestoreConfig reads it back from the same place.
    ''' </summary>
    Public Shared Sub BackUpConfig(ByVal strFolderName As String)
        Dim appPath As String = Assembly.GetExecutingAssembly.Location + ".config"
        Dim backupPath As String

        backupPath = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\" + strFolderName

        Try
            ' create local app data directory
            If Not (Directory.Exists(backupPath)) Then
                Directory.CreateDirectory(backupPath)
            End If

            If File.Exists(appPath) Then
                ' When no config file sits beside the assembly, nothing is copied and no error is
                ' raised.
                File.Copy(appPath, backupPath + "\" + Path.GetFileName(appPath), True)
            End If

        Catch ex As Exception
            ' Failures are logged, not thrown, so callers cannot tell whether the backup was made.
            WriteToLogFile("BackUpConfig", ex.Message)
        End Try
    End Sub

    ' Returns if connection success or failure
    Public Shared Function ConnectToDatabase(ByVal strConnectionString As String) As Boolean
        ' Any exception while building or opening the connection gives False, including one from
        ' an empty or malformed string; the Finally closes the connection in both outcomes, so the
        ' database is only tested for reachability.
        Dim cnx As SqlConnection = Nothing
        Try
            'set connection up
            cnx = New SqlConnection(strConnectionString)
            cnx.Open()
        Catch ex As Exception
            Return False
        Finally
            If cnx IsNot Nothing Then
                cnx.Close()
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Copies the backed-up config beside the executable and reads its ConnectionString appSetting.
    ''' If that string opens a database, it is stored in g_strConnectionString.
    ''' </summary>
    Public Shared Function RestoreConfig(ByVal strApplicationFolderName As String) As Boolean

        Dim blnSuccess As Boolean = True   'start with success, removing as necessary
        Dim appPath As String = ""
        Dim appConnectionString As String = ""

        Try
            ' Grab the backed-up config
            appPath = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\" + strApplicationFolderName + "\" + Path.GetFileName(Assembly.GetExecutingAssembly.Location + ".config")

            ' Without a backup file the connection string stays empty, and the method returns
            ' False.
            If File.Exists(appPath) Then
                ' The copy overwrites the config at the startup path before the connection is
                ' tested, and it stays there even when the test then fails.
                File.Copy(appPath, Application.StartupPath + "\" + Path.GetFileName(appPath), True)
                appConnectionString = clsGeneralMethods.GetNodeValueFromXML("configuration/appSettings", appPath)
            End If

            ' Check if connection string succesfull
            If Not ConnectToDatabase(appConnectionString) Or appConnectionString.Length = 0 Then
                ' Or does not short-circuit, so ConnectToDatabase also runs on an empty string; it
                ' fails there too, and either check alone gives False.
                blnSuccess = False
            Else
                ' assign connection string
                g_strConnectionString = appConnectionString
            End If


        Catch ex As Exception
            ' Errors such as a failed copy or unreadable XML are logged and reported as False
            ' rather than thrown.
            blnSuccess = False
            WriteToLogFile("RestoreConfig", ex.Message)
        End Try

        Return blnSuccess
    End Function

    ''' <summary>
    ''' Parses the file, selects every node matching the XPath in strNode, and returns the value
    ''' attribute of a descendant element whose key attribute is ConnectionString; with no As
    ''' clause, the string is returned as Object.
    ''' </summary>
    Public Shared Function GetNodeValueFromXML(ByVal strNode As String, ByVal strXMLPath As String)

        Dim retVal As String = ""

        Dim settings As New XmlReaderSettings()
        ' DTDs are skipped and no resolver is set, so no external files or URLs are fetched while
        ' parsing.
        settings.DtdProcessing = DtdProcessing.Ignore
        settings.XmlResolver = Nothing

        Dim doc As XPathDocument
        ' The whole document is loaded into a read-only XPathDocument, so the reader can be closed
        ' before navigation starts.
        Using reader As XmlReader = XmlReader.Create(strXMLPath, settings)
            doc = New XPathDocument(reader)
        End Using

        Dim Xnav As XPathNavigator = doc.CreateNavigator()
        Dim iterator As XPathNodeIterator

        iterator = Xnav.Select(strNode)

        While iterator.MoveNext()

            Dim xpn As XPathNavigator = iterator.Current
            Dim itr As XPathNodeIterator = xpn.SelectDescendants(XPathNodeType.Element, False)

            While itr.MoveNext()

                ' The match is case-sensitive and uses the empty namespace; GetAttribute gives an
                ' empty string when the attribute is missing, so elements without a key are passed
                ' over.
                If itr.Current.GetAttribute("key", "").Equals("ConnectionString") Then
                    retVal = itr.Current.GetAttribute("value", "")
                    ' Exit While leaves only the inner loop, so when several selected nodes each
                    ' hold a match, the last one wins; with no match the result is an empty
                    ' string.
                    Exit While
                End If
            End While
        End While

        Return retVal
    End Function

    ''' <summary>
    ''' Appends a timestamped entry to a per-day text file under My Documents\Inventory Logs,
    ''' creating the folder and file as needed; the name holds today's day, month and two-digit
    ''' year, so each day starts a new file.
    ''' </summary>
    Public Shared Sub WriteToLogFile(ByVal location As String, ByVal err As String)
        Dim log As String
        Dim fs As FileStream = Nothing
        Dim fsAppend As FileStream = Nothing
        Dim sw As StreamWriter = Nothing
        Dim swAppend As StreamWriter = Nothing

        ' Every exception is swallowed, so logging never raises an error to the caller, and a
        ' failed write leaves no trace.
        Try

            ' create log directory in My Documents
            If Not (Directory.Exists(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\Inventory Logs")) Then
                Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\Inventory Logs")
            End If

            log = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\Inventory Logs\Log_" & Format(Today(), "dd-MM-yy") & ".txt"

            ' create the file if it does not exist
            fs = New FileStream(log, FileMode.OpenOrCreate, FileAccess.ReadWrite)
            sw = New StreamWriter(fs)
            sw.Close()
            fs.Close()

            fsAppend = New FileStream(log, FileMode.Append, FileAccess.Write)
            swAppend = New StreamWriter(fsAppend)

            ' Each entry is a blank line, the current date and time, then the location and message
            ' between two dashed rules.
            swAppend.WriteLine("")
            swAppend.WriteLine(Now())
            swAppend.WriteLine("--------------------------------------------")
            swAppend.WriteLine(location & ", " & err)
            swAppend.WriteLine("--------------------------------------------")

            swAppend.Close()
            fsAppend.Close()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Passes obj to Marshal.ReleaseComObject and swallows any failure, such as obj being Nothing
    ''' or not a COM object; a full garbage collection is forced in every case.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing

        Catch ex As Exception
            obj = Nothing

        Finally
            GC.Collect()

        End Try
    End Sub

    ''' <summary>
    ''' Loads the worksheet named Sheet1 of an .xls or .xlsx file into a new DataSet through OLE DB.
    ''' It returns Nothing after a message box when the extension is wrong or reading fails.
    ''' </summary>
    Public Function ReadExcelIntoDataset(ByVal strFile As String) As Dataset

        Dim adapter As OleDbDataAdapter
        Dim ds As DataSet
        Dim strSQL As String
        Dim cnx As OleDbConnection
        Dim cmdSelect As OleDbCommand
        Dim strConnectionString As String = ""
        ' The extension is lower-cased, so .XLSX and .xlsx are treated alike.
        Dim strExtension As String = IO.Path.GetExtension(strFile).ToLower
        Dim strSheetName As String = "Sheet1"


        Try
            If strExtension.Trim = ".xls" Or strExtension.Trim = ".xlsx" Then

                If (strExtension.Trim = ".xls") Then
                    ' HDR=Yes takes column names from the first row, and IMEX=1 has the driver
                    ' read mixed-type columns as text; .xls goes through the Jet provider and
                    ' .xlsx through ACE, so the matching provider must be installed.
                    strConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strFile & ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1"""
                ElseIf (strExtension.Trim = ".xlsx") Then
                    strConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFile & ";Extended Properties=""Excel 12.0;HDR=Yes;IMEX=1"""
                End If

                ' A worksheet is addressed as a table by its name followed by $.
                strSQL = "SELECT * FROM [" & strSheetName & "$]"

                cnx = New OleDb.OleDbConnection(strConnectionString)
                If cnx.State = ConnectionState.Closed Then cnx.Open()
                cmdSelect = New OleDb.OleDbCommand(strSQL, cnx)
                adapter = New OleDbDataAdapter(cmdSelect)
                ds = New DataSet

                ' Fill puts the rows into a DataTable named Table, the adapter's default name.
                adapter.Fill(ds)

            Else
                MessageBox.Show("Only excel files allowed", "Error wrong file type", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                ds = Nothing
            End If

        Catch ex As Exception

            MessageBox.Show("ReadExcelIntoDataset : " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ds = Nothing

        Finally
            ' These releases sit in Finally so they run on both the success and failure paths.
            If adapter IsNot Nothing Then
                adapter.Dispose()
            End If
            If cnx IsNot Nothing Then
                cnx.Close()
                cnx.Dispose()
            End If
            releaseObject(cmdSelect)
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Checks a header row: it must hold 8 to 15 names, each non-empty name must match one of eight
    ''' expected titles ignoring case, and all eight must be present. Any breach throws, so the
    ''' method only ever returns True.
    ''' </summary>
    Private Function CheckHeader(ByVal arrNames() As String) As Boolean

        Dim blnSite As Boolean = False
        Dim blnLocation As Boolean = False
        Dim blnDepartment As Boolean = False
        Dim blnCategory As Boolean = False
        Dim blnType As Boolean = False
        Dim blnAssetNumber As Boolean = False
        Dim blnSerialNumber As Boolean = False
        Dim blnAdditionalInformation As Boolean = False
        Dim blnResult As Boolean = True

        'check number of columns first
        If arrNames.Length < 8 Or arrNames.Length >= 16 Then
            Throw New Exception("Number of columns do not match...")
        End If

        Dim column As String
        For intColumn As Integer = 0 To (arrNames.Length - 1)
            column = LCase(arrNames(intColumn))
            ' Empty names are skipped and repeated names are accepted, so the count check above is
            ' the only limit on blank or doubled columns.
            If Not (String.IsNullOrEmpty(column)) Then
                Select Case column
                Case "site"
                    blnSite = True
                Case "location"
                    blnLocation = True
                Case "department"
                    blnDepartment = True
                Case "category"
                    blnCategory = True
                Case "type"
                    blnType = True
                Case "asset number"
                    blnAssetNumber = True
                Case "serial number"
                    blnSerialNumber = True
                Case "additional information"
                    blnAdditionalInformation = True
                Case Else
                    ' One unknown title is enough to fail; for example, a ninth column named Notes
                    ' makes the check throw even with all eight titles present.
                    blnResult = False
                End Select
            End If
        Next

        If (blnResult And blnSite And blnLocation And blnDepartment And blnCategory And blnType _
            And blnAssetNumber And blnSerialNumber And blnAdditionalInformation) Then

        Else
            Throw New Exception("Column names do not match...")
        End If

        Return True

    End Function

    ''' <summary>
    ''' Reads a delimited text file into one DataTable named strTablename: the first line supplies
    ''' the columns, and each later carriage-return-separated line becomes a row. Errors show a
    ''' message box and return Nothing.
    ''' </summary>
    Public Function ConvertcsvToDataset(ByVal strFile As String, ByVal strTablename As String, ByVal delimiter As String) As DataSet

        Dim intMaxColumns As Integer
        Dim ds As DataSet = New DataSet
        ' The file is opened before the Try, so a missing or locked file throws to the caller
        ' instead of reaching the message box.
        Dim reader As StreamReader = New StreamReader(strFile)
        Dim strName As String
        Dim intCount As Integer = 0
        Dim intCount2 As Integer
        Dim strRowData As String

        Try
            ' Each character of delimiter acts as a separator, because Split is given the
            ' characters one by one.
            Dim arrNames As String() = reader.ReadLine().Split(delimiter.ToCharArray())
            Dim line As String
            Dim strRow As String
            Dim tempArry As String()
            Dim fields As String
            Dim blnAdd As Boolean
            Dim strNameTemp As String
            Dim strNameExtra As String
            Dim strCleanName As String

            ds.Tables.Add(strTablename)
            ' intMaxColumns is the raw header count, even when an empty name stops column creation
            ' early.
            intMaxColumns = arrNames.Length

            For Each strName In arrNames
                blnAdd = False
                strNameExtra = ""

                While Not blnAdd
                    strNameTemp = strName + strNameExtra

                    If (String.IsNullOrEmpty(strNameTemp)) Then
                        ' An empty header name ends column creation, so headers after it get no
                        ' column.
                        Exit For
                    End If

                    ' The characters #, ', & and double quote are removed before the uniqueness
                    ' test, so Col#1 and Col1 count as the same name.
                    strCleanName = strNameTemp.Replace("#", "")
                    strCleanName = strCleanName.Replace("'", "")
                    strCleanName = strCleanName.Replace("&", "")
                    strCleanName = strCleanName.Replace(ControlChars.Quote, "")

                    If Not (ds.Tables(strTablename).Columns.Contains(strCleanName)) Then
                        ds.Tables(strTablename).Columns.Add(strCleanName)
                        blnAdd = True
                    Else
                        ' intCount2 is not reset between headers, so suffixes keep counting across
                        ' the whole row; headers A,A,B,B become A, A_1, B, B_2.
                        intCount2 = intCount2 + 1
                        strNameExtra = "_" & intCount2.ToString
                    End If

                End While

            Next

            line = reader.ReadToEnd()
            ' Rows are split on carriage return only, so the line feed of a CR LF pair stays at
            ' the start of the next row until StripControlChars removes it from the first column.
            tempArry = line.Split(vbCr.ToCharArray())

            For Each strRow In tempArry
                intCount = intCount + 1
                fields = strRow
                fields = Trim(fields)

                ' A blank row, or one under 5 characters, ends the import of every remaining row
                ' rather than just that one; a row such as 1,2 stops the reading.
                If (String.IsNullOrEmpty(fields)) Or (fields.Length < 5) Then
                    Exit For
                End If

                ' Check for alternating quotes on each column
                intCount2 = 0
                Dim strTempQuote As String
                Dim arrTempColumn As String()
                Dim strColumn As String
                Dim intSearchStart As Integer
                Dim intStartQuote As Integer
                Dim intEndQuote As Integer
                Dim strCleanQuote As String

                ' Each pass takes the first quoted span, turns its commas into ;; and drops its
                ' quotes, so the delimiter split below cannot cut it; 1,"Smith, J",x becomes
                ' 1,Smith;; J,x. The loop makes at most 51 passes and stops once no quote remains.
                Do

                    strTempQuote = fields
                    ' A string's IndexOf in itself is 0, so every search starts at the beginning
                    ' of the already-rewritten fields.
                    intSearchStart = strTempQuote.IndexOf(fields)
                    intStartQuote = strTempQuote.IndexOf(ControlChars.Quote, intSearchStart)      ' look for a starting quote
                    intEndQuote = strTempQuote.IndexOf(ControlChars.Quote, intStartQuote + 1)     ' look for the next quote

                    If (intStartQuote = -1) Then
                        Exit Do
                    End If

                    ' find first starting quote
                    strColumn = strTempQuote.Substring(intStartQuote + 1, intEndQuote - intStartQuote - 1)
                    strCleanQuote = strTempQuote.Substring(intStartQuote + 1, intEndQuote - intStartQuote - 1).Replace(",", ";;")
                    strCleanQuote = strCleanQuote.Replace(ControlChars.Quote, "")
                    ' Replace changes every copy of the same quoted text in the row at once.
                    fields = fields.Replace(ControlChars.Quote & strColumn & ControlChars.Quote, strCleanQuote)

                    intCount2 = intCount2 + 1

                Loop While (intCount2 <= 50)

                arrTempColumn = fields.Split(delimiter.ToCharArray())

                For intCount2 = 0 To (arrTempColumn.Length - 1)
                    ' Too many fields is caught on the first field, before anything is collected,
                    ' so the row is reported by its 1-based position among the data rows and
                    ' skipped.
                    If (intMaxColumns < arrTempColumn.Length) Then
                        MessageBox.Show("Data error at item " & intCount & ", too many colums", "File Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Exit For
                    End If

                    Dim strColumnFields As String = Trim(arrTempColumn(intCount2))  ' Remove white spaces

                    ' EXIT FOR LOOP, IF FIRST COLUMN IS EMPTY STRING OR NULL
                    If String.IsNullOrEmpty(strColumnFields) And intCount2 = 0 Then
                        Exit For
                    End If

                    ' dont add a delimiter if it is the first column
                    If String.IsNullOrEmpty(strRowData) Then
                        ' Only the first field goes through StripControlChars, which removes the
                        ' leftover line feed and any other control characters from it.
                        strRowData = StripControlChars(arrTempColumn(intCount2), False)
                    Else
                        strRowData = strRowData & delimiter & arrTempColumn(intCount2)
                    End If

                Next

                ' dont read blanks
                If Not (String.IsNullOrEmpty(strRowData)) Then
                    Dim arrData As String()
                    arrData = strRowData.Split(delimiter.ToCharArray())

                    For intCount2 = 0 To (arrData.Length - 1)
                        ' The ;; markers become commas again whatever the delimiter, restoring the
                        ' commas from quoted fields.
                        arrData(intCount2) = arrData(intCount2).Replace(";;", ",")
                    Next
                    ' Rows.Add assigns the values to columns by position.
                    ds.Tables(strTablename).Rows.Add(arrData)
                End If

                ' strRowData must be cleared here, because its empty test decides whether the next
                ' row's first field gets a delimiter in front of it.
                strRowData = ""
            Next

        Catch ex As Exception
            ds = Nothing
            MessageBox.Show(ex.Message, "File Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            reader.Close()
            reader.Dispose()
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Writes the first table of ds as comma-separated text and replaces any existing file: a
    ''' header line of column names, then one line per row, with each value wrapped in double
    ''' quotes.
    ''' </summary>
    Public Sub WritetocsvFile(ByVal strFileName As String, ds As DataSet)
        Dim strLine As String, strTempLine As String
        Try
            Using sw As New StreamWriter(strFileName, False)
                For intColumnCount = 0 To (ds.Tables(0).Columns.Count - 1)
                    If (String.IsNullOrEmpty(strLine)) Then
                        strLine = """" & ds.Tables(0).Columns(intColumnCount).ColumnName & """"
                    Else
                        strLine = strLine & ",""" & ds.Tables(0).Columns(intColumnCount).ColumnName & """"
                    End If
                Next

                sw.WriteLine(strLine)
                For intRowCount = 0 To (ds.Tables(0).Rows.Count - 1)
                    For intColumnCount = 0 To (ds.Tables(0).Columns.Count - 1)
                        ' An empty strTempLine marks the first column; it is reset after each row,
                        ' so the next row starts without a leading comma.
                        If (String.IsNullOrEmpty(strTempLine)) Then
                            strTempLine = """" & ds.Tables(0).Rows(intRowCount).Item(intColumnCount) & """"
                        Else
                            strTempLine = strTempLine & ",""" & ds.Tables(0).Rows(intRowCount).Item(intColumnCount) & """"
                        End If
                    Next
                    ' Write string out to file
                    sw.WriteLine(strTempLine)
                    strTempLine = ""
                Next intRowCount

                sw.Close()
            End Using

        Catch ex As Exception
            ' Errors, including a DataSet with no tables, are shown in a message box and not
            ' thrown.
            MessageBox.Show("WritetocsvFile - " & ex.Message)
        End Try

    End Sub

    ' Read image file from file location and store in a byte array
    Public Shared Function ReadImageToByteArray(ByVal strFileName As String, Optional ByRef intSize As Integer = 0) As Byte()

        ' Reads the whole file in one Read call, and intSize receives the file length in bytes
        ' through ByRef.
        Dim fs As FileStream = Nothing
        Dim data() As Byte

        Try
            'Open a file stream for the image to be read
            fs = New FileStream(strFileName, FileMode.Open)

            Dim len As Long
            Dim fi As New FileInfo(strFileName)
            len = fi.Length

            intSize = len

            ' Convert.ToInt32 throws for files of 2 GB or more; that is caught below, leaving data
            ' as Nothing, which is then returned.
            Dim lenInt As Int64 = Convert.ToInt32(len)

            ' ReDim takes the upper bound, which is the length minus one, so a 0-byte file gives
            ' an empty array.
            ReDim data(lenInt - 1)

            'Read file stream into the data array
            fs.Read(data, 0, lenInt)

        Catch ex As Exception
            ' On any error, the caller gets Nothing after the message box.
            MessageBox.Show("Error reading image to array :" & ex.Message)
        Finally
            If fs IsNot Nothing Then
                fs.Close()
            End If
        End Try

        Return data
    End Function

    ' Convert the byte array that was read from the table back to an image
    Public Shared Function GetImageFromByteArray(ByVal bytePicture() As Byte) As System.Drawing.Image

        ' A Nothing array makes the MemoryStream constructor throw, which is caught and shown, and
        ' the method returns Nothing.
        Dim ms As MemoryStream
        Dim picture As System.Drawing.Image

        Try
            ' Convert the byte array back to drawing image
            ms = New MemoryStream(bytePicture)
            ' Returns Nothing, after showing a message box, when the bytes are not a readable
            ' image. The image reads from the stream for as long as it lives, so the stream is
            ' closed only when no image was made.
            picture = Drawing.Image.FromStream(ms)
        Catch ex As Exception
            MessageBox.Show("GetImageFromByteArray :" & ex.Message)
        Finally
            If ms IsNot Nothing AndAlso picture Is Nothing Then
                ms.Close()
                ms.Dispose()
            End If
        End Try

        Return picture

    End Function

    ''' <summary>
    ''' Removes control characters from source; with KeepCRLF, a CR or LF survives only as part of a
    ''' CR LF pair. For a, CR, b, CR LF, c, KeepCRLF gives ab, CR LF, c, and False gives abc.
    ''' </summary>
    Public Shared Function StripControlChars(ByVal source As String, Optional ByVal KeepCRLF As Boolean = True) As String

        Dim sb As New System.Text.StringBuilder(source.Length)

        For i As Integer = 0 To source.Length - 1
            If Not (Char.IsControl(source, i)) Then
                sb.Append(source(i))
            ElseIf KeepCRLF AndAlso ((i < source.Length - 1 AndAlso source.Substring(i, 2) = vbCrLf) OrElse (i > 0 AndAlso source.Substring(i - 1, 2) = vbCrLf)) Then
                sb.Append(source(i))
            End If
        Next

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Removes &amp;nbsp; and spaces, then every character outside codes 31 to 126, so tabs, line
    ''' breaks, DEL and all non-ASCII letters go; C, a, f, é, a tab and x give Cafx.
    ''' </summary>
    Public Shared Function cleanString(ByVal strEdit As String) As String
        Dim sb As StringBuilder = New StringBuilder(strEdit)

        'Replace common problem elements with blanks
        sb.Replace("&nbsp;", "")
        sb.Replace(" ", "")

        'Replace any remaining invalid characters (based on ASCII character codes) with blanks
        Dim index As Integer = 0
        ' The index moves only on a kept character; a rejected one is removed everywhere in the
        ' builder, so the same index is checked again.
        While index < sb.Length
            Dim srcChar As Char = sb(index)
            ' Code 31 itself passes this test and is kept.
            If (srcChar.CompareTo(ChrW(31)) >= 0 AndAlso srcChar.CompareTo(ChrW(127)) < 0) Then
                'A valid character (based on ASCII character codes) - therefore replace with itself (to enforce Uni-code)
                sb.Replace(srcChar, srcChar)
                index += 1
            Else
                'A invalid character (based on ASCII character codes) - therefore replace with a blank
                sb.Replace(srcChar, "")
            End If
        End While

        sb.Replace(" ", "")
        Return sb.ToString()

    End Function

    Public Shared Function CleanInput(ByVal strIn As String) As String
        ' Replace invalid characters with an empty string.
        Return Regex.Replace(strIn, _
                             "[^\w\s\.@-]", _
                             "")

        '\w	    Matches any letter, digit or underscore.
        '\W	    Matches any character other than a letter, digit, or underscore.
        '[aeiou]	Matches any character included in the specified range.
        '[^aeiou]	Matches any character not included in the specified range.
    End Function

    ''' <summary>
    ''' Runs strQuery as a non-query and returns the affected row count; it reads the connection
    ''' string from the ConnectionString appSetting on each call, independent of
    ''' g_strConnectionString.
    ''' </summary>
    Public Shared Function nonquerySQL(ByVal strQuery As String) As Integer

        ' db connection
        Dim connectionString As String = _
            System.Configuration.ConfigurationManager.AppSettings("ConnectionString")

        Dim rowsAffected As Integer = 0

        Try

            Using myConnection As SqlConnection = New SqlConnection(connectionString)
                Dim myCommand As SqlCommand = New SqlCommand(strQuery, myConnection)

                myCommand.Connection.Open()
                ' ExecuteNonQuery returns -1 for statements that change no rows, such as DDL.
                rowsAffected = myCommand.ExecuteNonQuery()

            End Using

        Catch sx As SqlException

            ' Callers see a SqlException as a plain Exception with the same message; other
            ' exception types propagate as they are.
            Throw New Exception(sx.Message)

        End Try

        Return rowsAffected

    End Function

    Private Shared Function nonquerySQL(ByVal strQuery As String, ByVal parameters As Dictionary(Of String, Object)) As Integer

        ' db connection
        Dim connectionString As String = _
            System.Configuration.ConfigurationManager.AppSettings("ConnectionString")

        Dim rowsAffected As Integer = 0

        Try

            Using myConnection As SqlConnection = New SqlConnection(connectionString)
                Dim myCommand As SqlCommand = New SqlCommand(strQuery, myConnection)

                For Each parameter As KeyValuePair(Of String, Object) In parameters
                    ' AddWithValue infers each SQL type from the value's .NET type.
                    myCommand.Parameters.AddWithValue(parameter.Key, parameter.Value)
                Next

                myCommand.Connection.Open()
                rowsAffected = myCommand.ExecuteNonQuery()

            End Using

        Catch sx As SqlException

            Throw New Exception(sx.Message)

        End Try

        Return rowsAffected

    End Function

    ''' <summary>
    ''' Fills a new DataSet with the query result in a table named strTable, using the connection
    ''' string from the ConnectionString appSetting.
    ''' </summary>
    Public Shared Function returnSQLDataset(ByVal strQuery As String, ByVal strTable As String) As DataSet
        Dim mySQLConnection As SqlConnection
        Dim mySQLAdapter As SqlDataAdapter

        Try

            Dim connectionString As String = _
                System.Configuration.ConfigurationManager.AppSettings("ConnectionString")

            mySQLConnection = New SqlConnection(connectionString)
            Dim myDataSet As DataSet = New DataSet()

            mySQLAdapter = New SqlDataAdapter(strQuery, mySQLConnection)
            ' Fill opens the closed connection itself and closes it again afterwards.
            mySQLAdapter.Fill(myDataSet, strTable)

            Return myDataSet

        Catch sx As SqlException
            Throw New Exception(sx.Message)
        Finally
            If mySQLAdapter IsNot Nothing Then mySQLAdapter.Dispose()
            If mySQLConnection IsNot Nothing Then mySQLConnection.Close()
        End Try

    End Function

    ''' <summary>
    ''' Straight-line monthly decline. For example, cost 1200, salvage 200 and a 10-month term give
    ''' 100 per month, so after 3 months the stored value is 1000 - 300 = 700. Returns the number
    ''' of rows updated.
    ''' </summary>
    Public Shared Function CalculateDepreciation() As Integer
        Dim intRowsAffected As Integer
        Dim strSQL As String, ds As DataSet
        Dim dblPurchaseCost As Double, dblDepreciationRate As Double
        Dim dblSalvageValue As Double, intDepreciationTerm As Integer, dblRateDepreciationperTerm As Double
        Dim lngMonthsDiff As Long, dtToday As Date
        Dim dblRemainingPurchaseCost As Double

        Try

            strSQL = "SELECT DepreciationID, DepreciationPurchaseOrder, DepreciationBeginDate, " & _
                "DepreciationPurchaseDate, DepreciationLastDepreciationDate, DepreciationPurchaseCost, DepreciationSalvageValue, " & _
                "AssetID, DepreciationPeriod, DepreciationCurrentValue FROM eaDepreciation ORDER BY DepreciationPurchaseDate"

            ' Rows come back with the oldest purchase first, and they are updated in that order.
            ds = returnSQLDataset(strSQL, "table")

            For asset As Integer = 0 To (ds.Tables(0).Rows.Count - 1)

                ' A DBNull in these columns throws on conversion; the outer Catch then stops the
                ' loop and passes the error to the caller.
                dblPurchaseCost = ds.Tables(0).Rows(asset)!DepreciationPurchaseCost        ' basis
                dblSalvageValue = ds.Tables(0).Rows(asset)!DepreciationSalvageValue        ' scrap value
                intDepreciationTerm = ds.Tables(0).Rows(asset)!DepreciationPeriod          ' total number of months
                ' Calculate decline from purchase cost, less scrap value and divide by depreciation months.
                dblDepreciationRate = dblPurchaseCost - dblSalvageValue
                ' The division is done in Double, so a term of 0 gives infinity or NaN rather than
                ' an error; DateDiff by month counts calendar month boundaries crossed, so the
                ' last day of one month to the first of the next counts as 1.
                dblRateDepreciationperTerm = dblDepreciationRate / intDepreciationTerm
                ' Calculate the number of months from purchase date to current date
                lngMonthsDiff = DateDiff(DateInterval.Month, ds.Tables(0).Rows(asset)!DepreciationPurchaseDate, DateTime.Now)

                ' Check if assets still needs depreciating
                If intDepreciationTerm > lngMonthsDiff Then
                    ' depreciated amount from current amount multiplied by the number of months from purchase month to date running 
                    dblRemainingPurchaseCost = dblDepreciationRate - Math.Abs(dblRateDepreciationperTerm * lngMonthsDiff)
                    ' Only assets still within their term are written; once the months reach the
                    ' term, the row keeps its last stored value and date.
                    strSQL = "UPDATE eaDepreciation SET DepreciationCurrentValue = @CurrentValue" & _
                        ", DepreciationLastDepreciationDate = @LastDepreciationDate " & _
                        " WHERE DepreciationID = @DepreciationID"

                    Dim parameters As New Dictionary(Of String, Object)
                    parameters.Add("@CurrentValue", dblRemainingPurchaseCost)
                    parameters.Add("@LastDepreciationDate", Date.Now)
                    ' The values go in as parameters rather than being joined into the SQL text.
                    parameters.Add("@DepreciationID", ds.Tables(0).Rows(asset)!DepreciationID)

                    ' Each update opens its own connection with no shared transaction, so rows
                    ' updated before a failure stay updated while the exception reaches the
                    ' caller.
                    intRowsAffected += nonquerySQL(strSQL, parameters)
                End If

            Next

        Catch ex As Exception
            ' Throw on its own rethrows with the original stack trace.
            Throw
        End Try

        Return intRowsAffected
    End Function

End Class
