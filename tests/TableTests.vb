''' <summary>
''' The table classes against the database that the setup scripts created.
''' </summary>
<Collection("Database")>
Public Class TableTests

    ''' <summary>
    ''' xUnit constructs this class once per test, so each test starts by selecting the database the
    ''' setup scripts created.
    ''' </summary>
    Public Sub New(ByVal fx As DatabaseFixture)
        fx.UseDatabase()
    End Sub

    Private Shared Function NewTag() As String
        ' "982" plus 12 hex digits of a new GUID gives a 15-character tag, as long as the fixed
        ' tags in the scanner-buffer test, and unique per call so tests never find each other's
        ' rows.
        Return "982" & Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

    Private Shared Function NewKey() As String
        ' "Test" plus the 32 hex digits of a new GUID, so an insert meets an existing key only
        ' where a test repeats one on purpose.
        Return "Test" & Guid.NewGuid().ToString("N")
    End Function

    ''' <summary>
    ''' Fixed values in the order Insert takes them after the tag: sex, dentition, ear tag, notes,
    ''' processed, exception, testing action, testing instructions, date and time, live weight,
    ''' right hook, left hook. Only tag, time and processed vary; the new record's ID is returned.
    ''' </summary>
    Private Shared Function AddAnimal(ByVal strTag As String, ByVal dtWhen As Date?, Optional ByVal blnProcessed As Boolean = False) As Long
        Return clsDbKNOCKINGBOX.Insert(strTag, "F", 2S, "E1", "note", blnProcessed, "True", "Hold", "Call vet", dtWhen, 412.5D, "R1", "L1")
    End Function

    Private Shared Function Column(ByVal dt As DataTable, ByVal strColumn As String) As List(Of String)
        ' CStr fails on a DBNull cell, so this helper is used only on columns the test has filled.
        Return dt.Rows.Cast(Of DataRow)().Select(Function(dr) CStr(dr(strColumn))).ToList()
    End Function

    <Fact>
    Public Sub Config_InsertReadUpdateDelete()
        Dim strKey As String = NewKey()
        ' One key goes through insert, read, update and delete; after the delete GetDataRow gives
        ' Nothing, and GetValue still returns a value instead of throwing.
        clsDbCONFIG.Insert(strKey, "1")
        Assert.Equal("1", clsDbCONFIG.GetValue(strKey))
        clsDbCONFIG.Update(strKey, "2")
        Assert.Equal("2", CStr(clsDbCONFIG.GetDataRow(strKey)("fldConfigValue")))
        clsDbCONFIG.Delete(strKey)
        Assert.Null(clsDbCONFIG.GetDataRow(strKey))
        Assert.Equal("", clsDbCONFIG.GetValue(strKey))
    End Sub

    <Fact>
    Public Sub KnockingBox_InsertReadUpdateDelete()
        Dim strTag As String = NewTag()
        ' The 500 milliseconds are compared exactly after the read, so the column must keep the
        ' time down to that part of a second.
        Dim dtWhen As New Date(2020, 5, 6, 7, 8, 9, 500)
        Dim lngID As Long = AddAnimal(strTag, dtWhen)
        ' A positive value shows Insert returned the generated ID.
        Assert.True(lngID > 0)

        Dim dr As DataRow = clsDbKNOCKINGBOX.GetDataRow(lngID)
        Assert.Equal(strTag, CStr(dr("fldKnockingBoxRFID")))
        Assert.Equal(2S, CShort(dr("fldKnockingBoxDentition")))
        Assert.False(CBool(dr("fldKnockingBoxProcessed")))
        Assert.Equal(dtWhen, CDate(dr("fldKnockingBoxDateTime")))
        Assert.Equal(412.5D, CDec(dr("fldKnockingBoxLiveWgt")))
        Assert.Equal("Call vet", CStr(dr("fldNLISTestingInstructions")))
        Assert.Equal("L1", CStr(dr("RFIDLeftHook")))

        ' Update takes the ID first and then the same order as Insert; only the changed sex and
        ' processed flag are checked.
        clsDbKNOCKINGBOX.Update(lngID, strTag, "M", 4S, "E2", "", True, "False", "", "", dtWhen, 500D, "R2", "L2")
        dr = clsDbKNOCKINGBOX.GetDataRow(lngID)
        Assert.Equal("M", CStr(dr("fldKnockingBoxSex")))
        Assert.True(CBool(dr("fldKnockingBoxProcessed")))

        clsDbKNOCKINGBOX.Delete(lngID)
        Assert.Null(clsDbKNOCKINGBOX.GetDataRow(lngID))
    End Sub

    <Fact>
    Public Sub NLISExceptions_InsertReadUpdateDelete()
        Dim strTag As String = NewTag()
        Dim lngID As Long = clsDbNLISExceptions.Insert("EU", "NLIS1", strTag, "EX1", "PRG", New Date(2021, 1, 2))
        ' A second insert with another tag must get a different ID, so Insert does not hand back a
        ' fixed value.
        Assert.NotEqual(lngID, clsDbNLISExceptions.Insert("EU", "NLIS2", NewTag(), "EX1", "PRG", New Date(2021, 1, 2)))

        Dim dr As DataRow = clsDbNLISExceptions.GetDataRow(lngID)
        Assert.Equal(strTag, CStr(dr("fldNLISExceptionRFID")))
        Assert.Equal("EX1", CStr(dr("fldNLISExceptionStatusCode")))
        Assert.Equal(New Date(2021, 1, 2), CDate(dr("fldNLISExceptionDate")))

        clsDbNLISExceptions.Update(lngID, "EU", "NLIS1", strTag, "EX2", "PRG", New Date(2021, 1, 3))
        Assert.Equal("EX2", CStr(clsDbNLISExceptions.GetDataRow(lngID)("fldNLISExceptionStatusCode")))

        clsDbNLISExceptions.Delete(lngID)
        Assert.Null(clsDbNLISExceptions.GetDataRow(lngID))
    End Sub

    <Fact>
    Public Sub RFiDBuffer_InsertReadUpdateDelete()
        Dim dtWhen As New Date(2022, 3, 4, 5, 6, 7, 500)
        ' This table's key is the Guid returned by Insert, not a numeric ID.
        Dim guidID As Guid = clsDbkbRFiDBuffer.Insert(dtWhen, "982000111222333", True)

        Dim dr As DataRow = clsDbkbRFiDBuffer.GetDataRow(guidID)
        Assert.Equal(dtWhen, CDate(dr("ScannedDateTime")))
        Assert.Equal("982000111222333", CStr(dr("ScannedData")))
        Assert.True(CBool(dr("ScannedIsRFiD")))

        clsDbkbRFiDBuffer.Update(guidID, dtWhen, "982000111222334", False)
        Assert.Equal("982000111222334", CStr(clsDbkbRFiDBuffer.GetDataRow(guidID)("ScannedData")))

        clsDbkbRFiDBuffer.Delete(guidID)
        Assert.Null(clsDbkbRFiDBuffer.GetDataRow(guidID))
    End Sub

    <Fact>
    Public Sub Scanned_InsertReadUpdateDelete()
        ' Whole seconds here, unlike the buffer test, so no fraction of a second is checked.
        Dim dtWhen As New Date(2022, 3, 4, 5, 6, 7)
        Dim guidID As Guid = clsDbkbScanned.Insert(dtWhen, "A1", False)

        Dim dr As DataRow = clsDbkbScanned.GetDataRow(guidID)
        Assert.Equal(dtWhen, CDate(dr("ScannedDateTime")))
        Assert.False(CBool(dr("ScannedIsRFiD")))

        clsDbkbScanned.Update(guidID, dtWhen, "A2", True)
        Assert.Equal("A2", CStr(clsDbkbScanned.GetDataRow(guidID)("ScannedData")))

        clsDbkbScanned.Delete(guidID)
        Assert.Null(clsDbkbScanned.GetDataRow(guidID))
    End Sub

    <Fact>
    Public Sub Nothing_IsStoredAsNull()
        ' Nothing for every optional value; processed stays False and the tag is set, because a
        ' missing tag is refused, as the errors test shows.
        Dim lngID As Long = clsDbKNOCKINGBOX.Insert(NewTag(), Nothing, Nothing, Nothing, Nothing, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Dim dr As DataRow = clsDbKNOCKINGBOX.GetDataRow(lngID)
        ' Each of these columns, text, number and date alike, must come back as DBNull, not as a
        ' default such as 0.
        For Each strColumn As String In {"fldKnockingBoxSex", "fldKnockingBoxDentition", "fldKnockingBoxEarTag", "fldKnockingBoxNotes", "fldNLISException",
                                         "fldNLISTestingAction", "fldNLISTestingInstructions", "fldKnockingBoxDateTime", "fldKnockingBoxLiveWgt", "RFIDRightHook", "RFIDLeftHook"}
            Assert.True(dr.IsNull(strColumn), strColumn)
        Next

        ' The scanned table takes Nothing for all three values, the flag included.
        Dim drScan As DataRow = clsDbkbScanned.GetDataRow(clsDbkbScanned.Insert(Nothing, Nothing, Nothing))
        Assert.True(drScan.IsNull("ScannedDateTime") AndAlso drScan.IsNull("ScannedData") AndAlso drScan.IsNull("ScannedIsRFiD"))

        Dim strKey As String = NewKey()
        clsDbCONFIG.Insert(strKey, Nothing)
        Assert.True(clsDbCONFIG.GetDataRow(strKey).IsNull("fldConfigValue"))
    End Sub

    <Fact>
    Public Sub LikeSearch_MatchesTextByPatternAndOtherValuesExactly()
        Dim strPrefix As String = "LK" & Guid.NewGuid().ToString("N").Substring(0, 10)
        ' Worked case: the pattern prefix% with processed True matches "prefix1" (processed), not
        ' "prefix2" (not processed), and not "Xprefix" (the prefix is not at the start), leaving
        ' one row.
        AddAnimal(strPrefix & "1", Nothing, True)
        AddAnimal(strPrefix & "2", Nothing, False)
        AddAnimal("X" & strPrefix, Nothing, True)

        Dim dt As DataTable = clsDbKNOCKINGBOX.GetDataTableLike(New SqlParameter("@fldKnockingBoxRFID", strPrefix & "%"),
                                                                New SqlParameter("@fldKnockingBoxProcessed", True))
        Assert.Equal({strPrefix & "1"}, Column(dt, "fldKnockingBoxRFID"))
        ' The plain search compares the same text with =, so the pattern finds nothing.
        Assert.Empty(clsDbKNOCKINGBOX.GetDataTable(New SqlParameter("@fldKnockingBoxRFID", strPrefix & "%")).Rows)
    End Sub

    <Fact>
    Public Sub Sort_OrdersByACheckedColumnAndRejectsAnythingElse()
        Dim strPrefix As String = NewKey()
        clsDbCONFIG.Insert(strPrefix & "A", "1")
        clsDbCONFIG.Insert(strPrefix & "B", "2")
        ' The whole table is sorted, then narrowed to this test's two keys; descending puts B
        ' before A.
        Dim lstKeys As List(Of String) = Column(clsDbCONFIG.GetDataTableSort("fldConfigKey DESC"), "fldConfigKey").Where(Function(k) k.StartsWith(strPrefix)).ToList()
        Assert.Equal({strPrefix & "B", strPrefix & "A"}, lstKeys)

        ' A sort text with a second statement after a semicolon.
        Dim strAttack As String = "fldConfigKey; DELETE FROM CONFIG"
        Assert.Throws(Of ApplicationException)(Sub() clsDbCONFIG.GetDataTableSort(strAttack))
        ' A bare number, an unknown column and an expression are refused like the appended
        ' statement, so only the table's column names get through.
        Assert.Throws(Of ApplicationException)(Sub() clsDbCONFIG.GetDataTableSort("1"))
        Assert.Throws(Of ApplicationException)(Sub() clsDbNLISExceptions.GetDataTableSort("fldNLISExceptionID; DELETE FROM NLISExceptions"))
        Assert.Throws(Of ApplicationException)(Sub() clsDbkbRFiDBuffer.GetDataTableSort("ScanTime"))
        Assert.Throws(Of ApplicationException)(Sub() clsDbkbScanned.GetDataTableSort("LEN(ScannedData)"))
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            ' The overload taking an open connection checks the text as well; a trailing "--" is
            ' refused.
            Assert.Throws(Of ApplicationException)(Sub() clsDbKNOCKINGBOX.GetDataTableSort("fldKnockingBoxID --", scConnection))
            AssertRefusedBeforeTheServer(Sub() clsDbKNOCKINGBOX.GetDataTableSort("fldKnockingBoxID DELETE FROM KNOCKINGBOX", scConnection))
        End Using
        ' Words after a column name (another statement) are refused before the command is sent.
        AssertRefusedBeforeTheServer(Sub() clsDbkbScanned.GetDataTableSort("ScannedData DELETE FROM kbScanned"))
        AssertRefusedBeforeTheServer(Sub() clsDbNLISExceptions.GetDataTableSort("fldNLISExceptionID DELETE FROM NLISExceptions"))
        AssertRefusedBeforeTheServer(Sub() clsDbKNOCKINGBOX.GetDataTableSort("fldKnockingBoxID DELETE FROM KNOCKINGBOX"))
        ' A bracketed column with DESC followed by a second column must be accepted without an
        ' exception.
        clsDbKNOCKINGBOX.GetDataTableSort("[fldKnockingBoxDateTime] DESC, fldKnockingBoxID")
        ' The first key still holds "1", so none of the refused sort texts reached the table.
        Assert.Equal("1", clsDbCONFIG.GetValue(strPrefix & "A"))
    End Sub

    ''' <summary>
    ''' Refused before the server means the wrapped cause is itself an ApplicationException; a
    ''' failure at the server carries a SqlException instead, as the errors test shows.
    ''' </summary>
    Private Shared Sub AssertRefusedBeforeTheServer(ByVal action As Action)
        Assert.IsType(Of ApplicationException)(Assert.Throws(Of ApplicationException)(action).InnerException)
    End Sub

    <Fact>
    Public Sub Errors_AreWrappedWithTheMemberAndTheServerError()
        Dim strKey As String = NewKey()
        ' The second insert with the same key fails at the server; the message starts with class
        ' and member, then names the table, then carries the server's text.
        clsDbCONFIG.Insert(strKey, "1")
        Dim ex As ApplicationException = Assert.Throws(Of ApplicationException)(Sub() clsDbCONFIG.Insert(strKey, "2"))
        Assert.StartsWith("clsDbCONFIG.Insert: Error inserting record to table ""CONFIG"": ", ex.Message)
        Assert.IsType(Of SqlException)(ex.InnerException)

        ' A record without a tag is refused.
        ex = Assert.Throws(Of ApplicationException)(Sub() AddAnimal(Nothing, Now))
        ' The SqlException cause shows the missing tag is refused by the database, not by the
        ' class.
        Assert.StartsWith("clsDbKNOCKINGBOX.Insert: ", ex.Message)
        Assert.IsType(Of SqlException)(ex.InnerException)
    End Sub

    <Fact>
    Public Sub TransactionOverloads_RollBackAndCommitWithTheCaller()
        Dim strTag As String = NewTag()
        Dim strKey As String = NewKey()
        Using scConnection As New SqlConnection(g_strConnectionString)
            scConnection.Open()
            Using stTransaction As SqlTransaction = scConnection.BeginTransaction()
                ' The transaction overloads take the caller's connection and transaction; the read
                ' inside the same transaction sees the uncommitted row.
                Dim lngID As Long = clsDbKNOCKINGBOX.Insert(scConnection, stTransaction, strTag, Nothing, Nothing, Nothing, Nothing, False, Nothing, Nothing, Nothing, Now, Nothing, Nothing, Nothing)
                Assert.Equal(strTag, CStr(clsDbKNOCKINGBOX.GetDataRow(scConnection, stTransaction, lngID)("fldKnockingBoxRFID")))
                stTransaction.Rollback()
            End Using
            ' After the rollback, a lookup made without the transaction finds no row with the tag.
            Assert.False(clsDbKNOCKINGBOX.CheckRFiD(strTag))

            Using stTransaction As SqlTransaction = scConnection.BeginTransaction()
                ' Insert and update share one committed transaction, so the value read after the
                ' connection closes is the updated "2".
                clsDbCONFIG.Insert(scConnection, stTransaction, strKey, "1")
                clsDbCONFIG.Update(scConnection, stTransaction, strKey, "2")
                stTransaction.Commit()
            End Using
        End Using
        Assert.Equal("2", clsDbCONFIG.GetValue(strKey))
    End Sub

    <Fact>
    Public Sub DeleteByDate_RemovesThatWholeDayOnly()
        ' Four rows around one day: at its midnight, one second before the next midnight, one
        ' second before the day starts, and at the next midnight.
        Dim dtDay As New Date(2001, 2, 3)
        Dim strFirst As String = NewTag(), strLast As String = NewTag(), strBefore As String = NewTag(), strAfter As String = NewTag()
        AddAnimal(strFirst, dtDay)
        AddAnimal(strLast, dtDay.AddDays(1).AddSeconds(-1))
        AddAnimal(strBefore, dtDay.AddSeconds(-1))
        AddAnimal(strAfter, dtDay.AddDays(1))

        ' Only the day of the argument counts: 15:00 on that day removes the two rows from its
        ' midnight up to but not including the next one, and reports 2.
        Assert.Equal(2, clsDbKNOCKINGBOX.Delete(dtDay.AddHours(15)))
        Assert.False(clsDbKNOCKINGBOX.CheckRFiD(strFirst))
        Assert.False(clsDbKNOCKINGBOX.CheckRFiD(strLast))
        Assert.True(clsDbKNOCKINGBOX.CheckRFiD(strBefore))
        Assert.True(clsDbKNOCKINGBOX.CheckRFiD(strAfter))
    End Sub

    <Fact>
    Public Sub GetCount_CountsTodaysRecords()
        ' Counting before and after makes rows from other tests irrelevant; the row stamped one
        ' second before today began is not counted, so the count grows by one.
        Dim intBefore As Integer = clsDbKNOCKINGBOX.GetCount()
        AddAnimal(NewTag(), Now)
        AddAnimal(NewTag(), Date.Today.AddSeconds(-1))
        Assert.Equal(intBefore + 1, clsDbKNOCKINGBOX.GetCount())
    End Sub

End Class
