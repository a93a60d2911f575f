''' <summary>
''' Creates the test database once, through the program's own single-edition setup and the
''' scripts it ships, and points the program at it (the test process's own settings name it too).
''' </summary>
Public Class DatabaseFixture
    ''' <summary>
    ''' Preset paths handed to the single-edition setup through its globals, along with the real
    ''' file paths below.
    ''' </summary>
    Public Const PresetDBFilePath As String = "C:\KnockingBox\AddDBFileNameHere.mdf"
    Public Const PresetDBLogPath As String = "C:\KnockingBox\AddDBLogFileNameHere.ldf"
    ''' <summary>
    ''' The connection string the setup builds is expected to end with this password.
    ''' </summary>
    Public Const SAPassword As String = "TestSAPassword"

    ''' <summary>
    ''' True only if both setup steps succeed. AndAlso skips the table step when the database step
    ''' fails, so ErrorMessage holds the first failure.
    ''' </summary>
    Public ReadOnly TablesCreated As Boolean
    Public ReadOnly ErrorMessage As String
    Public ReadOnly ConnectionString As String

    ''' <summary>
    ''' As a collection fixture, xUnit builds it once for all classes in the "Database" collection.
    ''' The globals are set before either setup call reads them.
    ''' </summary>
    Public Sub New()
        Dim strError As String = ""
        Dim strConnection As String = ""
        ' Script throws on a missing file, so the fixture fails before the setup could show a
        ' message box.
        gStrCreateDBFilePath = Script("CreateDatabase.sql")
        gStrCreateTableFilePath = Script("CreateTables.sql")
        g_strPresetDBFilePath = PresetDBFilePath
        g_strPresetDBLogPath = PresetDBLogPath
        gStrDBFilePath = "C:\KnockingBox\KnockingBox.mdf"
        gStrDBLogPath = "C:\KnockingBox\KnockingBox_log.ldf"
        gStrDatabaseName = "KnockingBox"
        g_strSAPassword = SAPassword

        TablesCreated = CreateDatabaseForSingle(strError) AndAlso CreateTablesForSingle(strError, strConnection)
        ErrorMessage = strError
        ConnectionString = strConnection
    End Sub

    ''' <summary>Every test class sharing the database starts from its connection.</summary>
    Public Sub UseDatabase()
        ' Tests fail with the setup's own error instead of a later connection failure.
        If Not TablesCreated Then Throw New InvalidOperationException("The test database was not created: " & ErrorMessage)
        g_strConnectionString = ConnectionString
    End Sub

    ' GetFileContents shows a message box on a missing file, so the file is checked first.
    Private Shared Function Script(ByVal strName As String) As String
        ' BaseDirectory is the test output folder, where the scripts must have been copied.
        Dim strPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strName)
        If Not File.Exists(strPath) Then Throw New FileNotFoundException("Script not copied to the test output", strPath)
        Return strPath
    End Function
End Class

''' <summary>
''' Ties the collection name to the fixture: classes marked "Database" share one instance and do not
''' run in parallel with each other.
''' </summary>
<CollectionDefinition("Database")>
Public Class DatabaseCollection
    Implements ICollectionFixture(Of DatabaseFixture)
End Class

<Collection("Database")>
Public Class SetupTests
    Private ReadOnly m_fx As DatabaseFixture

    ''' <summary>
    ''' Every table the tables script is expected to create.
    ''' </summary>
    Private Shared ReadOnly s_astrTables As String() = {"CONFIG", "KNOCKINGBOX", "NLISExceptions", "NLISTesting", "kbRFiDBuffer", "kbScanned", "eaDepreciation"}

    Public Sub New(ByVal fx As DatabaseFixture)
        m_fx = fx
    End Sub

    ' Opens every table of the script, then reads the seeded serial number.
    Private Shared Function TablesAndSerialNumber(ByVal strConnection As String) As String
        ' Each COUNT(*) throws if its table is missing, so a result means all seven exist. The
        ' serial number comes back as text.
        Using scConnection As New SqlConnection(strConnection)
            scConnection.Open()
            For Each strTable As String In s_astrTables
                Using scCommand As New SqlCommand("SELECT COUNT(*) FROM [" & strTable & "]", scConnection)
                    scCommand.ExecuteScalar()
                End Using
            Next
            Using scCommand As New SqlCommand("SELECT fldConfigValue FROM CONFIG WHERE fldConfigKey = @Key", scConnection)
                scCommand.Parameters.AddWithValue("@Key", "RFiDSerialNumber")
                Return CStr(scCommand.ExecuteScalar())
            End Using
        End Using
    End Function

    <Fact>
    Public Sub SingleEdition_LogsInWithTheSAPasswordSetting()
        m_fx.UseDatabase()
        Assert.EndsWith(";Password=" & DatabaseFixture.SAPassword, m_fx.ConnectionString)
    End Sub

    <Fact>
    Public Sub Enterprise_CreatesTheNamedDatabase_AndLeavesTheConnectionUnsetWhenTheTablesFail()
        m_fx.UseDatabase()
        ' Host and port in the "address,port" form SqlClient takes; the port is 1433 when
        ' KB_SQL_PORT is unset.
        Dim strServer As String = "127.0.0.1," & If(Environment.GetEnvironmentVariable("KB_SQL_PORT"), "1433")
        ' Eight hex digits give a fresh database name per run.
        Dim strName As String = "KbEnterprise" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The user of another edition edits the database name in a copy of the shipped script.
        Dim strScript As String = Path.Combine(Path.GetTempPath(), strName & ".sql")
        ' Only the bracketed name changes. Finally restores the global and deletes the temporary
        ' copy.
        File.WriteAllText(strScript, File.ReadAllText(gStrCreateDBFilePath).Replace("[KnockingBox]", "[" & strName & "]"))
        Dim strSavedScript As String = gStrCreateDBFilePath
        gStrCreateDBFilePath = strScript
        Try
            Dim strError As String = ""
            Dim strConnection As String = ""
            Assert.True(CreateDatabaseForEnterprise(strError, strServer, strName, "sa", "secret"), strError)
            Assert.True(CreateTablesForEnterprise(strError, strConnection, strServer, strName, "sa", "secret"), strError)
            Assert.Contains("Initial Catalog=" & strName, strConnection)
            ' A new database starts with serial number "0".
            Assert.Equal("0", TablesAndSerialNumber(strConnection))

            Dim strAgain As String = ""
            ' A second table step on the same database is expected to fail, leave the connection
            ' out-parameter empty and fill strError.
            Assert.False(CreateTablesForEnterprise(strError, strAgain, strServer, strName, "sa", "secret"))
            Assert.Equal("", strAgain)
            Assert.NotEqual("", strError)
        Finally
            gStrCreateDBFilePath = strSavedScript
            File.Delete(strScript)
        End Try
    End Sub

    <Fact>
    Public Sub NonquerySQL_AndReturnSQLDataset_UseTheSettingsConnection()
        m_fx.UseDatabase()
        Dim ds As DataSet = clsGeneralMethods.returnSQLDataset("SELECT fldConfigKey, fldConfigValue FROM CONFIG", "cfg")
        Dim intRows As Integer = ds.Tables("cfg").Rows.Count
        Assert.True(intRows >= 1)
        ' Setting each value to itself touches every row, so the affected count equals the row
        ' count: 3 rows give 3.
        Assert.Equal(intRows, clsGeneralMethods.nonquerySQL("UPDATE CONFIG SET fldConfigValue = fldConfigValue"))

        ' A server error comes back as a plain Exception carrying only the message.
        Dim ex As Exception = Assert.Throws(Of Exception)(Sub() clsGeneralMethods.nonquerySQL("UPDATE NoSuchTable SET x = 1"))
        ' Assert.Throws(Of Exception) matches only that exact type, so a SqlException would fail
        ' here.
        Assert.Null(ex.InnerException)
        Assert.NotEqual("", ex.Message)
    End Sub

    ''' <summary>
    ''' Every asset costs 1200 with salvage 200, belongs to asset 1, and has the same begin and
    ''' purchase date.
    ''' </summary>
    Private Shared Sub AddAsset(ByVal strOrder As String, ByVal dtPurchase As Date, ByVal intMonths As Integer)
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using scCommand As New SqlCommand("INSERT INTO eaDepreciation (DepreciationPurchaseOrder, DepreciationBeginDate, DepreciationPurchaseDate, " &
                                              "DepreciationPurchaseCost, DepreciationSalvageValue, AssetID, DepreciationPeriod) " &
                                              "VALUES (@Order, @Date, @Date, @Cost, @Salvage, @Asset, @Months)", scConnection)
                scCommand.Parameters.AddWithValue("@Order", strOrder)
                scCommand.Parameters.AddWithValue("@Date", dtPurchase)
                scCommand.Parameters.AddWithValue("@Cost", 1200D)
                scCommand.Parameters.AddWithValue("@Salvage", 200D)
                scCommand.Parameters.AddWithValue("@Asset", 1L)
                scCommand.Parameters.AddWithValue("@Months", intMonths)
                scCommand.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The adapter opens and closes the connection itself. Rows(0) throws if the order has no row.
    ''' </summary>
    Private Shared Function Asset(ByVal strOrder As String) As DataRow
        Using scConnection As New SqlConnection(g_strConnectionString)
            Using scCommand As New SqlCommand("SELECT DepreciationCurrentValue, DepreciationLastDepreciationDate FROM eaDepreciation WHERE DepreciationPurchaseOrder = @Order", scConnection)
                scCommand.Parameters.AddWithValue("@Order", strOrder)
                Dim dt As New DataTable()
                Using sdaAdapter As New SqlDataAdapter(scCommand)
                    sdaAdapter.Fill(dt)
                End Using
                Return dt.Rows(0)
            End Using
        End Using
    End Function

    <Fact>
    Public Sub CalculateDepreciation_WritesTheStraightLineValueOfAssetsStillInTerm()
        m_fx.UseDatabase()
        Dim strRunning As String = "PO" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Dim strEnded As String = "PO" & Guid.NewGuid().ToString("N").Substring(0, 10)
        ' Three months into a ten-month term. The next asset is five months into a two-month term,
        ' so already past it.
        AddAsset(strRunning, Date.Today.AddMonths(-3), 10)
        AddAsset(strEnded, Date.Today.AddMonths(-5), 2)

        ' Only the asset still in its term is counted.
        Assert.Equal(1, clsGeneralMethods.CalculateDepreciation())

        ' (1200 - 200) - 3 * (1000 / 10)
        Dim drRunning As DataRow = Asset(strRunning)
        ' 100 a month for 3 months leaves 700; salvage is not added back.
        Assert.Equal(700D, CDec(drRunning("DepreciationCurrentValue")))
        Assert.Equal(Date.Today, CDate(drRunning("DepreciationLastDepreciationDate")).Date)
        ' The ended asset's value is left NULL.
        Assert.True(Asset(strEnded).IsNull("DepreciationCurrentValue"))

        ' An asset without a term stops the run, and the caller is told.
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using scCommand As New SqlCommand("UPDATE eaDepreciation SET DepreciationPeriod = NULL WHERE DepreciationPurchaseOrder = @Order", scConnection)
                scCommand.Parameters.AddWithValue("@Order", strEnded)
                scCommand.ExecuteNonQuery()
            End Using
        End Using
        ' ThrowsAny accepts any exception type.
        Assert.ThrowsAny(Of Exception)(Sub() clsGeneralMethods.CalculateDepreciation())
    End Sub
End Class
