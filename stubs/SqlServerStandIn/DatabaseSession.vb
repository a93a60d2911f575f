' Part of the stand-in for SQL Server: the database side of one client session. Each database
' is one SQLite file (<name>.db, lower case) in the data folder; a session keeps one SQLite
' connection, so last_insert_rowid() answers that session's @@Identity. The T-SQL that the
' program and its scripts use and SQLite lacks is rewritten: TOP (n), CONVERT(DATETIME, ..., 102),
' @@Identity, CREATE DATABASE and IDENTITY(1,1) keys.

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
    Bit
    [Decimal]
    DateTime
    Guid
End Enum

Friend Class ColumnInfo
    Public Name As String
    Public Kind As ColumnKind
    Public KnownType As Boolean
    Public Precision As Byte
    Public Scale As Byte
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
    Private m_strDatabase As String
    Private m_scConnection As SqliteConnection

    Public Sub New(ByVal strFolder As String, ByVal strDatabase As String)
        m_strFolder = strFolder
        Open(strDatabase)
    End Sub

    Public ReadOnly Property DatabaseName As String
        Get
            Return m_strDatabase
        End Get
    End Property

    Private Function FileOf(ByVal strName As String) As String
        ' Only names made of letters, digits and underscores map to a file; any other name, even
        ' one SQL Server accepts in brackets, ends in error 4060 on open.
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
        m_scConnection = scConnection
        m_strDatabase = strName
    End Sub

    Private Shared Sub RunPlain(ByVal scConnection As SqliteConnection, ByVal strSql As String)
        Using scCommand As SqliteCommand = scConnection.CreateCommand()
            scCommand.CommandText = strSql
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ' BEGIN, COMMIT or ROLLBACK of the client's transaction.
    Public Sub Run(ByVal strSql As String)
        RunPlain(m_scConnection, strSql)
    End Sub

    Public Sub Close()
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
        Catch ex As SqliteException
            ' Every SQLite failure is reported as error 50000 with SQLite's text, whatever number
            ' SQL Server would give it; results of statements that ran before the failing one are
            ' still returned.
            exError = New StandInSqlException(50000, CleanMessage(ex.Message))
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
        ' A name whose file already exists is simply opened again without error, unlike SQL
        ' Server, which refuses to create a database that already exists.
        Using scConnection As New SqliteConnection("Data Source=" & FileOf(strName) & ";Version=3;Pooling=False")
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
            Case "bit" : ciColumn.Kind = ColumnKind.Bit
            Case "datetime" : ciColumn.Kind = ColumnKind.DateTime
            Case "uniqueidentifier" : ciColumn.Kind = ColumnKind.Guid
            Case "varchar", "nvarchar" : ciColumn.Kind = ColumnKind.String
            Case "decimal"
                ciColumn.Kind = ColumnKind.Decimal
                ciColumn.Precision = CByte(mType.Groups(2).Value)
                ciColumn.Scale = CByte(mType.Groups(3).Value)
            Case Else
                ciColumn.Kind = ColumnKind.String
                ciColumn.KnownType = False
        End Select
        Return ciColumn
    End Function

    ' The columns of expressions that the program reads are counts.
    Private Shared Function KindOfValue(ByVal objValue As Object) As ColumnKind
        ' Values of any other type, such as reals from SUM or AVG, give a string column here,
        ' where SQL Server would report a numeric type.
        If TypeOf objValue Is Long Then Return ColumnKind.BigInt
        Return ColumnKind.String
    End Function

    ' Parameter values as SQLite keeps them: integers, reals, text (datetimes as
    ' 'yyyy-MM-dd HH:mm:ss.fff', uniqueidentifiers upper-case) and NULL.
    Private Shared Function ToSqlite(ByVal objValue As Object) As Object
        If objValue Is Nothing OrElse TypeOf objValue Is DBNull Then Return DBNull.Value
        If TypeOf objValue Is Boolean Then Return If(CBool(objValue), 1L, 0L)
        If TypeOf objValue Is Short OrElse TypeOf objValue Is Integer OrElse TypeOf objValue Is Long Then Return Convert.ToInt64(objValue)
        If TypeOf objValue Is Double OrElse TypeOf objValue Is Single OrElse TypeOf objValue Is Decimal Then Return Convert.ToDouble(objValue, CultureInfo.InvariantCulture)
        If TypeOf objValue Is DateTime OrElse TypeOf objValue Is Guid Then Return TokenWriter.ToText(objValue)
        Return objValue
    End Function

    ' ---- T-SQL to SQLite ----

    Private Shared Function Rewrite(ByVal strStatement As String) As String
        Dim strResult As String = Regex.Replace(strStatement, "@@identity\b", "NULLIF(last_insert_rowid(), 0)", RegexOptions.IgnoreCase)
        ' The style number is dropped and the date text is read with the invariant culture, not by
        ' the layout that style selects in SQL Server.
        strResult = Regex.Replace(strResult, "CONVERT\s*\(\s*DATETIME\s*,\s*'([^']*)'\s*(?:,\s*\d+\s*)?\)", AddressOf DateLiteral, RegexOptions.IgnoreCase)
        ' Only a parenthesized TOP right after the statement's first SELECT is rewritten, e.g.
        ' SELECT TOP (5) a FROM t ORDER BY a becomes SELECT a FROM t ORDER BY a LIMIT 5; SELECT
        ' TOP 5 and TOP inside subqueries reach SQLite unchanged.
        Dim mTop As Match = Regex.Match(strResult, "^(SELECT\s+)TOP\s*\(\s*(\d+)\s*\)\s*", RegexOptionsText)
        If mTop.Success Then
            strResult = mTop.Groups(1).Value & strResult.Substring(mTop.Length) & " LIMIT " & mTop.Groups(2).Value
        End If
        strResult = Regex.Replace(strResult, _
            "(\[[^\]]+\]|\w+)\s+\[?\w+\]?(?:\s*\(\s*\d+\s*(?:,\s*\d+\s*)?\))?\s+IDENTITY\s*(?:\(\s*\d+\s*,\s*\d+\s*\))?(?:\s+NOT\s+NULL)?(?:\s+PRIMARY\s+KEY)?(?:\s+(?:NON)?CLUSTERED)?", _
            "$1 INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
        Return strResult
    End Function

    ' The date text as stored: 'yyyy-MM-dd HH:mm:ss.fff', so that text comparisons order by time.
    Private Shared Function DateLiteral(ByVal mDate As Match) As String
        Return "'" & TokenWriter.ToText(DateTime.Parse(mDate.Groups(1).Value, CultureInfo.InvariantCulture)) & "'"
    End Function

    ' Splits a batch at semicolons outside strings and bracketed names; line comments are dropped.
    Private Shared Function SplitStatements(ByVal strSql As String) As List(Of String)
        Dim lstStatements As New List(Of String)
        Dim sbCurrent As New StringBuilder()
        Dim i As Integer = 0
        While i < strSql.Length
            Dim chCurrent As Char = strSql(i)
            If chCurrent = "-"c AndAlso i + 1 < strSql.Length AndAlso strSql(i + 1) = "-"c Then
                While i < strSql.Length AndAlso strSql(i) <> ControlChars.Lf
                    i += 1
                End While
                sbCurrent.Append(" "c)
                Continue While
            End If
            If chCurrent = "'"c OrElse chCurrent = "["c Then
                Dim intEnd As Integer = strSql.IndexOf(If(chCurrent = "["c, "]"c, chCurrent), i + 1)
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
