' Part of the stand-in for SQL Server: the database side of one client session. Each database
' is one SQLite file (<name>.db, lower case) in the data folder; a session keeps one SQLite
' connection, so last_insert_rowid() answers that session's @@Identity. The T-SQL that the
' program and its scripts use and SQLite lacks is rewritten: TOP (n), CONVERT(DATETIME, ..., 102),
' @@Identity, CREATE DATABASE, IDENTITY(1,1) keys, USE and SET.

Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Friend Class StandInSqlException
    Inherits Exception

    Public ReadOnly Number As Integer

    Public Sub New(ByVal intNumber As Integer, ByVal strMessage As String)
        MyBase.New(strMessage)
        Number = intNumber
    End Sub
End Class

Friend Enum ColumnKind
    [String]
    BigInt
    Int
    SmallInt
    TinyInt
    Bit
    Float
    [Decimal]
    DateTime
    Guid
    Binary
End Enum

Friend Class ColumnInfo
    Public Name As String
    Public Kind As ColumnKind
    Public KnownType As Boolean
    Public Precision As Byte = 18
    Public Scale As Byte = 0
End Class

Friend Class StatementResult
    Public Columns As List(Of ColumnInfo)
    Public ReadOnly Rows As New List(Of Object())
    Public HasCount As Boolean
    Public Count As Long
    Public CurCmd As Integer
End Class

Friend Class DatabaseSession

    Private Const RegexOptionsText As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    Private ReadOnly m_strFolder As String
    Private ReadOnly m_strLoginDatabase As String
    Private m_strDatabase As String
    Private m_scConnection As SqliteConnection
    Private m_blnInTransaction As Boolean

    Public Sub New(ByVal strFolder As String, ByVal strDatabase As String)
        m_strFolder = strFolder
        Open(strDatabase)
        m_strLoginDatabase = m_strDatabase
    End Sub

    Public ReadOnly Property DatabaseName As String
        Get
            Return m_strDatabase
        End Get
    End Property

    Private Function FileOf(ByVal strName As String) As String
        If Not Regex.IsMatch(strName, "^\w+$") Then Return Nothing
        Return Path.Combine(m_strFolder, strName.ToLowerInvariant() & ".db")
    End Function

    Private Sub Open(ByVal strName As String)
        Dim strFile As String = FileOf(strName)
        If strFile Is Nothing OrElse Not (File.Exists(strFile) OrElse strName.Equals("master", StringComparison.OrdinalIgnoreCase)) Then
            Throw New StandInSqlException(4060, "Cannot open database """ & strName & """ requested by the login. The login failed.")
        End If
        Dim scConnection As New SqliteConnection("Data Source=" & strFile & ";Version=3;Pooling=False")
        scConnection.Open()
        RunPlain(scConnection, "PRAGMA busy_timeout = 10000")
        If m_scConnection IsNot Nothing Then m_scConnection.Dispose()
        m_scConnection = scConnection
        m_strDatabase = strName
    End Sub

    Private Shared Sub RunPlain(ByVal scConnection As SqliteConnection, ByVal strSql As String)
        Using scCommand As SqliteCommand = scConnection.CreateCommand()
            scCommand.CommandText = strSql
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ' ---- Transactions and session state ----

    Public Sub BeginTransaction()
        If m_blnInTransaction Then Throw New StandInSqlException(50000, "A transaction is already open on this session.")
        RunPlain(m_scConnection, "BEGIN")
        m_blnInTransaction = True
    End Sub

    Public Sub CommitTransaction()
        If Not m_blnInTransaction Then Throw New StandInSqlException(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        m_blnInTransaction = False
        RunPlain(m_scConnection, "COMMIT")
    End Sub

    Public Sub RollbackTransaction()
        If Not m_blnInTransaction Then Throw New StandInSqlException(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        m_blnInTransaction = False
        RunPlain(m_scConnection, "ROLLBACK")
    End Sub

    ' A pooled connection starts over: back to the login database, open transaction rolled back.
    Public Sub Reset(ByVal blnRollback As Boolean)
        If blnRollback AndAlso m_blnInTransaction Then RollbackTransaction()
        If m_strDatabase <> m_strLoginDatabase AndAlso Not m_blnInTransaction Then Open(m_strLoginDatabase)
    End Sub

    Public Sub Close()
        Try
            If m_blnInTransaction Then RollbackTransaction()
        Catch ex As Exception
        End Try
        m_scConnection.Dispose()
    End Sub

    ' ---- Statements ----

    ' Runs every statement of the batch in turn; stops at the first error and returns what ran.
    Public Function Execute(ByVal strSql As String, ByVal dctParams As Dictionary(Of String, Object), ByRef exError As StandInSqlException) As List(Of StatementResult)
        Dim lstResults As New List(Of StatementResult)
        Try
            For Each strStatement As String In SplitStatements(strSql)
                Dim srResult As StatementResult = ExecuteStatement(strStatement, dctParams)
                If srResult IsNot Nothing Then lstResults.Add(srResult)
            Next
        Catch ex As StandInSqlException
            exError = ex
        Catch ex As SqliteException
            exError = New StandInSqlException(50000, CleanMessage(ex.Message))
        Catch ex As Exception
            exError = New StandInSqlException(50000, ex.Message)
        End Try
        Return lstResults
    End Function

    Private Shared Function CleanMessage(ByVal strMessage As String) As String
        Dim astrLines As String() = strMessage.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        If astrLines.Length > 1 AndAlso astrLines(0).StartsWith("SQLite error", StringComparison.OrdinalIgnoreCase) Then
            Return String.Join(" ", astrLines, 1, astrLines.Length - 1)
        End If
        Return String.Join(" ", astrLines)
    End Function

    Private Function ExecuteStatement(ByVal strStatement As String, ByVal dctParams As Dictionary(Of String, Object)) As StatementResult
        Dim strKeyword As String = Regex.Match(strStatement, "^\w+").Value.ToUpperInvariant()

        Dim mDatabase As Match = Regex.Match(strStatement, "^CREATE\s+DATABASE\s+(?:\[([^\]]+)\]|(\w+))", RegexOptionsText)
        If mDatabase.Success Then
            CreateDatabase(mDatabase.Groups(1).Value & mDatabase.Groups(2).Value)
            Return Nothing
        End If
        If strKeyword = "USE" Then
            Open(Regex.Match(strStatement, "^USE\s+\[?([^\]\s]+)\]?", RegexOptionsText).Groups(1).Value)
            Return Nothing
        End If
        If strKeyword = "SET" Then Return Nothing ' session options of SQL Server

        Dim srResult As New StatementResult()
        Using scCommand As SqliteCommand = m_scConnection.CreateCommand()
            scCommand.CommandText = Rewrite(strStatement)
            For Each kvParam As KeyValuePair(Of String, Object) In dctParams
                ' Bound under the spelling the statement uses: names are case-insensitive in T-SQL.
                Dim mName As Match = Regex.Match(scCommand.CommandText, Regex.Escape(kvParam.Key) & "(?!\w)", RegexOptions.IgnoreCase)
                If mName.Success Then scCommand.Parameters.Add(New SqliteParameter(mName.Value, ToSqlite(kvParam.Value)))
            Next
            Using sdrReader As SqliteDataReader = scCommand.ExecuteReader()
                If sdrReader.FieldCount > 0 Then
                    ReadResultSet(sdrReader, srResult)
                    srResult.HasCount = True
                    srResult.Count = srResult.Rows.Count
                    srResult.CurCmd = &HC1
                Else
                    Select Case strKeyword
                        Case "INSERT" : srResult.CurCmd = &HC3
                        Case "DELETE" : srResult.CurCmd = &HC4
                        Case "UPDATE" : srResult.CurCmd = &HC5
                    End Select
                    If srResult.CurCmd <> 0 Then
                        srResult.HasCount = True
                        srResult.Count = sdrReader.RecordsAffected
                    End If
                End If
            End Using
        End Using
        Return srResult
    End Function

    Private Sub CreateDatabase(ByVal strName As String)
        Dim strFile As String = FileOf(strName)
        If strFile Is Nothing Then Throw New StandInSqlException(50000, "Invalid database name '" & strName & "'.")
        If File.Exists(strFile) OrElse strName.Equals("master", StringComparison.OrdinalIgnoreCase) Then
            Throw New StandInSqlException(1801, "Database '" & strName & "' already exists. Choose a different database name.")
        End If
        Using scConnection As New SqliteConnection("Data Source=" & strFile & ";Version=3;Pooling=False")
            scConnection.Open()
            RunPlain(scConnection, "PRAGMA user_version = 1") ' writes the file
        End Using
    End Sub

    ' Column types follow the declared types; columns of expressions take the type of their values.
    Private Shared Sub ReadResultSet(ByVal sdrReader As SqliteDataReader, ByVal srResult As StatementResult)
        srResult.Columns = New List(Of ColumnInfo)
        For i As Integer = 0 To sdrReader.FieldCount - 1
            Dim ciColumn As ColumnInfo = ColumnFromDeclaration(sdrReader.GetDataTypeName(i))
            ciColumn.Name = sdrReader.GetName(i)
            srResult.Columns.Add(ciColumn)
        Next
        While sdrReader.Read()
            Dim aoRow(sdrReader.FieldCount - 1) As Object
            For i As Integer = 0 To sdrReader.FieldCount - 1
                aoRow(i) = sdrReader.GetValue(i)
            Next
            srResult.Rows.Add(aoRow)
        End While
        For i As Integer = 0 To srResult.Columns.Count - 1
            If srResult.Columns(i).KnownType Then Continue For
            For Each aoRow As Object() In srResult.Rows
                If aoRow(i) IsNot Nothing AndAlso Not TypeOf aoRow(i) Is DBNull Then
                    srResult.Columns(i).Kind = KindOfValue(aoRow(i))
                    If srResult.Columns(i).Kind = ColumnKind.Decimal Then srResult.Columns(i).Precision = 38 : srResult.Columns(i).Scale = 10
                    Exit For
                End If
            Next
        Next
    End Sub

    Private Shared Function ColumnFromDeclaration(ByVal strDeclared As String) As ColumnInfo
        Dim ciColumn As New ColumnInfo()
        ciColumn.KnownType = True
        Dim mType As Match = Regex.Match(If(strDeclared, "").Replace("[", "").Replace("]", ""), "^\s*(\w+)\s*(?:\(\s*(\d+)\s*(?:,\s*(\d+))?)?")
        Select Case mType.Groups(1).Value.ToLowerInvariant()
            Case "bigint", "integer" : ciColumn.Kind = ColumnKind.BigInt
            Case "int" : ciColumn.Kind = ColumnKind.Int
            Case "smallint" : ciColumn.Kind = ColumnKind.SmallInt
            Case "tinyint" : ciColumn.Kind = ColumnKind.TinyInt
            Case "bit" : ciColumn.Kind = ColumnKind.Bit
            Case "float", "real", "double" : ciColumn.Kind = ColumnKind.Float
            Case "datetime", "smalldatetime", "date", "datetime2" : ciColumn.Kind = ColumnKind.DateTime
            Case "uniqueidentifier" : ciColumn.Kind = ColumnKind.Guid
            Case "varchar", "nvarchar", "char", "nchar", "text", "ntext" : ciColumn.Kind = ColumnKind.String
            Case "binary", "varbinary", "image", "blob" : ciColumn.Kind = ColumnKind.Binary
            Case "decimal", "numeric"
                ciColumn.Kind = ColumnKind.Decimal
                If mType.Groups(2).Success Then ciColumn.Precision = CByte(Math.Min(38, Integer.Parse(mType.Groups(2).Value)))
                If mType.Groups(3).Success Then ciColumn.Scale = CByte(Math.Min(CInt(ciColumn.Precision), Integer.Parse(mType.Groups(3).Value)))
            Case "money", "smallmoney"
                ciColumn.Kind = ColumnKind.Decimal
                ciColumn.Precision = 19
                ciColumn.Scale = 4
            Case Else
                ciColumn.Kind = ColumnKind.String
                ciColumn.KnownType = False
        End Select
        Return ciColumn
    End Function

    Private Shared Function KindOfValue(ByVal objValue As Object) As ColumnKind
        If TypeOf objValue Is Long OrElse TypeOf objValue Is Integer OrElse TypeOf objValue Is Short OrElse TypeOf objValue Is Byte Then Return ColumnKind.BigInt
        If TypeOf objValue Is Boolean Then Return ColumnKind.Bit
        If TypeOf objValue Is Double OrElse TypeOf objValue Is Single Then Return ColumnKind.Float
        If TypeOf objValue Is Decimal Then Return ColumnKind.Decimal
        If TypeOf objValue Is DateTime Then Return ColumnKind.DateTime
        If TypeOf objValue Is Guid Then Return ColumnKind.Guid
        If TypeOf objValue Is Byte() Then Return ColumnKind.Binary
        Return ColumnKind.String
    End Function

    ' Parameter values as SQLite keeps them: integers, reals, text (datetimes as
    ' 'yyyy-MM-dd HH:mm:ss.fff', uniqueidentifiers upper-case), blobs and NULL.
    Private Shared Function ToSqlite(ByVal objValue As Object) As Object
        If objValue Is Nothing OrElse TypeOf objValue Is DBNull Then Return DBNull.Value
        If TypeOf objValue Is Boolean Then Return If(CBool(objValue), 1L, 0L)
        If TypeOf objValue Is Byte OrElse TypeOf objValue Is Short OrElse TypeOf objValue Is Integer OrElse TypeOf objValue Is Long Then Return Convert.ToInt64(objValue)
        If TypeOf objValue Is Double OrElse TypeOf objValue Is Single OrElse TypeOf objValue Is Decimal Then Return Convert.ToDouble(objValue, CultureInfo.InvariantCulture)
        If TypeOf objValue Is DateTime OrElse TypeOf objValue Is Guid Then Return TokenWriter.ToText(objValue)
        Return objValue
    End Function

    ' ---- T-SQL to SQLite ----

    Private Shared Function Rewrite(ByVal strStatement As String) As String
        Dim strResult As String = Regex.Replace(strStatement, "@@identity\b", "NULLIF(last_insert_rowid(), 0)", RegexOptions.IgnoreCase)
        strResult = Regex.Replace(strResult, "CONVERT\s*\(\s*DATETIME\s*,\s*'([^']*)'\s*(?:,\s*\d+\s*)?\)", AddressOf DateLiteral, RegexOptions.IgnoreCase)
        Dim mTop As Match = Regex.Match(strResult, "^(SELECT\s+(?:DISTINCT\s+)?)TOP\s*(?:\(\s*(\d+)\s*\)|(\d+))\s*", RegexOptionsText)
        If mTop.Success Then
            strResult = mTop.Groups(1).Value & strResult.Substring(mTop.Length) & " LIMIT " & mTop.Groups(2).Value & mTop.Groups(3).Value
        End If
        strResult = Regex.Replace(strResult, _
            "(\[[^\]]+\]|\w+)\s+\[?\w+\]?(?:\s*\(\s*\d+\s*(?:,\s*\d+\s*)?\))?\s+IDENTITY\s*(?:\(\s*\d+\s*,\s*\d+\s*\))?(?:\s+NOT\s+NULL)?(?:\s+PRIMARY\s+KEY)?(?:\s+(?:NON)?CLUSTERED)?", _
            "$1 INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
        Return strResult
    End Function

    ' The date text as stored: 'yyyy-MM-dd HH:mm:ss.fff', so that text comparisons order by time.
    Private Shared Function DateLiteral(ByVal mDate As Match) As String
        Dim dtValue As DateTime
        If DateTime.TryParse(mDate.Groups(1).Value, CultureInfo.InvariantCulture, DateTimeStyles.None, dtValue) Then
            Return "'" & TokenWriter.ToText(dtValue) & "'"
        End If
        Return "'" & mDate.Groups(1).Value & "'"
    End Function

    ' Splits a batch at semicolons outside strings, bracketed names and comments; comments are dropped.
    Private Shared Function SplitStatements(ByVal strSql As String) As List(Of String)
        Dim lstStatements As New List(Of String)
        Dim sbCurrent As New StringBuilder()
        Dim i As Integer = 0
        While i < strSql.Length
            Dim chCurrent As Char = strSql(i)
            Dim chNext As Char = If(i + 1 < strSql.Length, strSql(i + 1), ControlChars.NullChar)
            If chCurrent = "-"c AndAlso chNext = "-"c Then
                While i < strSql.Length AndAlso strSql(i) <> ControlChars.Lf
                    i += 1
                End While
                sbCurrent.Append(" "c)
                Continue While
            End If
            If chCurrent = "/"c AndAlso chNext = "*"c Then
                Dim intEnd As Integer = strSql.IndexOf("*/", i + 2, StringComparison.Ordinal)
                i = If(intEnd < 0, strSql.Length, intEnd + 2)
                sbCurrent.Append(" "c)
                Continue While
            End If
            If chCurrent = "'"c OrElse chCurrent = "["c OrElse chCurrent = """"c Then
                Dim chClose As Char = If(chCurrent = "["c, "]"c, chCurrent)
                Dim intEnd As Integer = i + 1
                Do
                    intEnd = strSql.IndexOf(chClose, intEnd)
                    If intEnd < 0 Then intEnd = strSql.Length - 1 : Exit Do
                    If intEnd + 1 < strSql.Length AndAlso strSql(intEnd + 1) = chClose Then
                        intEnd += 2 ' doubled quote inside the text
                    Else
                        Exit Do
                    End If
                Loop
                sbCurrent.Append(strSql, i, intEnd - i + 1)
                i = intEnd + 1
                Continue While
            End If
            If chCurrent = ";"c Then
                lstStatements.Add(sbCurrent.ToString())
                sbCurrent.Clear()
            Else
                sbCurrent.Append(chCurrent)
            End If
            i += 1
        End While
        lstStatements.Add(sbCurrent.ToString())
        lstStatements = lstStatements.ConvertAll(Function(s) s.Trim())
        lstStatements.RemoveAll(Function(s) s.Length = 0)
        Return lstStatements
    End Function

End Class
