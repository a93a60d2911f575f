' Part of the stand-in for SQL Server: writes the TDS response tokens (MS-TDS 2.2.7) that
' System.Data.SqlClient reads: LOGINACK, ENVCHANGE, COLMETADATA, ROW, DONE, ERROR, RETURNSTATUS.

Imports System.Globalization
Imports System.IO
Imports System.Text

''' <summary>
''' Builds a response in memory, token by token. TdsSession calls the token methods in reply order,
''' then sends the result of ToArray.
''' </summary>
Friend Class TokenWriter

    ' SQL_Latin1_General_CP1_CI_AS: LCID 0x0409 with its flags, sort id 52 (code page 1252).
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Private Const MaxStringChars As Integer = 4000
    Private ReadOnly m_msData As New MemoryStream()

    Public Function ToArray() As Byte()
        Return m_msData.ToArray()
    End Function

    Public Sub B(ByVal bytValue As Byte)
        m_msData.WriteByte(bytValue)
    End Sub

    Public Sub Bytes(ByVal abValue As Byte())
        m_msData.Write(abValue, 0, abValue.Length)
    End Sub

    Public Sub U16(ByVal intValue As Integer)
        B(CByte(intValue And &HFF))
        B(CByte((intValue >> 8) And &HFF))
    End Sub

    Public Sub I32(ByVal intValue As Integer)
        Bytes(BitConverter.GetBytes(intValue))
    End Sub

    Public Sub I64(ByVal lngValue As Long)
        Bytes(BitConverter.GetBytes(lngValue))
    End Sub

    ' Text with a one-byte length in characters.
    Public Sub BVarChar(ByVal strValue As String)
        B(CByte(strValue.Length))
        Bytes(Encoding.Unicode.GetBytes(strValue))
    End Sub

    Public Sub EnvChangeString(ByVal bytType As Byte, ByVal strNew As String, ByVal strOld As String)
        B(&HE3)
        U16(3 + 2 * strNew.Length + 2 * strOld.Length)
        B(bytType)
        BVarChar(strNew)
        BVarChar(strOld)
    End Sub

    Public Sub EnvChangeBytes(ByVal bytType As Byte, ByVal abNew As Byte(), ByVal abOld As Byte())
        B(&HE3)
        U16(3 + abNew.Length + abOld.Length)
        B(bytType)
        B(CByte(abNew.Length)) : Bytes(abNew)
        B(CByte(abOld.Length)) : Bytes(abOld)
    End Sub

    ' TDS 7.4 (sent high byte first), server version 11.0.
    Public Sub LoginAck()
        Const strProgram As String = "Microsoft SQL Server"
        B(&HAD)
        U16(1 + 4 + 1 + 2 * strProgram.Length + 4)
        B(1)
        Bytes(New Byte() {&H74, 0, 0, 4})
        BVarChar(strProgram)
        Bytes(New Byte() {11, 0, 0, 0})
    End Sub

    Public Sub Done(ByVal bytToken As Byte, ByVal intStatus As Integer, ByVal intCurCmd As Integer, ByVal lngCount As Long)
        B(bytToken)
        U16(intStatus)
        U16(intCurCmd)
        I64(lngCount)
    End Sub

    Public Sub ErrorToken(ByVal intNumber As Integer, ByVal bytClass As Byte, ByVal strMessage As String)
        Dim strServer As String = Program.InstanceName
        B(&HAA)
        U16(4 + 1 + 1 + 2 + 2 * strMessage.Length + 1 + 2 * strServer.Length + 1 + 4)
        I32(intNumber)
        ' State and line number are always 1, with no procedure name, whereas SQL Server reports
        ' the real ones.
        B(1)
        B(bytClass)
        U16(strMessage.Length)
        Bytes(Encoding.Unicode.GetBytes(strMessage))
        BVarChar(strServer)
        BVarChar("")
        I32(1)
    End Sub

    Public Sub ReturnStatus(ByVal intValue As Integer)
        B(&H79)
        I32(intValue)
    End Sub

    Public Sub ColMetadata(ByVal lstColumns As List(Of ColumnInfo))
        B(&H81)
        U16(lstColumns.Count)
        For Each ciColumn As ColumnInfo In lstColumns
            I32(0)     ' user type
            ' Every column is declared nullable, and every unlisted kind is sent as
            ' nvarchar(4000). SQL Server reports each column's real nullability and declared type.
            U16(1)     ' flags: nullable
            Select Case ciColumn.Kind
                Case ColumnKind.BigInt : B(&H26) : B(8)
                Case ColumnKind.Int : B(&H26) : B(4)
                Case ColumnKind.SmallInt : B(&H26) : B(2)
                Case ColumnKind.Bit : B(&H68) : B(1)
                Case ColumnKind.Decimal : B(&H6A) : B(DecimalLength(ciColumn.Precision)) : B(ciColumn.Precision) : B(ciColumn.Scale)
                Case ColumnKind.DateTime : B(&H6F) : B(8)
                Case ColumnKind.Guid : B(&H24) : B(16)
                Case Else : B(&HE7) : U16(2 * MaxStringChars) : Bytes(Collation)
            End Select
            BVarChar(ciColumn.Name)
        Next
    End Sub

    Public Sub Row(ByVal lstColumns As List(Of ColumnInfo), ByVal aoValues As Object())
        B(&HD1)
        For i As Integer = 0 To lstColumns.Count - 1
            Dim ciColumn As ColumnInfo = lstColumns(i)
            Dim objValue As Object = aoValues(i)
            Dim blnNull As Boolean = (objValue Is Nothing OrElse TypeOf objValue Is DBNull)
            Select Case ciColumn.Kind
                Case ColumnKind.String
                    If blnNull Then
                        U16(&HFFFF)
                    Else
                        Dim abValue As Byte() = Encoding.Unicode.GetBytes(ToText(objValue))
                        U16(abValue.Length)
                        Bytes(abValue)
                    End If
                Case Else
                    If blnNull Then
                        B(0)
                    Else
                        WriteFixed(ciColumn, objValue)
                    End If
            End Select
        Next
    End Sub

    Private Sub WriteFixed(ByVal ciColumn As ColumnInfo, ByVal objValue As Object)
        Dim ciInvariant As CultureInfo = CultureInfo.InvariantCulture
        Select Case ciColumn.Kind
            Case ColumnKind.BigInt : B(8) : I64(Convert.ToInt64(objValue, ciInvariant))
            Case ColumnKind.Int : B(4) : I32(Convert.ToInt32(objValue, ciInvariant))
            Case ColumnKind.SmallInt : B(2) : U16(Convert.ToInt16(objValue, ciInvariant))
            Case ColumnKind.Bit : B(1) : B(CByte(If(Convert.ToBoolean(objValue, ciInvariant), 1, 0)))
            Case ColumnKind.Guid : B(16) : Bytes(DirectCast(objValue, Guid).ToByteArray())
            Case ColumnKind.DateTime
                Dim dtValue As DateTime = Convert.ToDateTime(objValue, ciInvariant)
                ' Days since 1900-01-01 and three-hundredths of a second since midnight.
                Dim lngTicks300 As Long = CLng(Math.Round(dtValue.TimeOfDay.Ticks * 3.0 / 100000.0))
                B(8)
                I32((dtValue.Date - New DateTime(1900, 1, 1)).Days)
                I32(CInt(lngTicks300))
            Case ColumnKind.Decimal
                Dim decValue As Decimal = Math.Round(Convert.ToDecimal(objValue, ciInvariant), ciColumn.Scale, MidpointRounding.AwayFromZero)
                Dim decMagnitude As Decimal = Math.Abs(decValue)
                For i As Integer = 1 To ciColumn.Scale
                    decMagnitude *= 10D
                Next
                Dim aiBits As Integer() = Decimal.GetBits(Decimal.Truncate(decMagnitude))
                Dim bytLength As Byte = DecimalLength(ciColumn.Precision)
                B(bytLength)
                B(CByte(If(decValue < 0D, 0, 1)))
                For i As Integer = 0 To (bytLength - 1) \ 4 - 1
                    I32(If(i < 3, aiBits(i), 0))
                Next
        End Select
    End Sub

    Private Shared Function DecimalLength(ByVal bytPrecision As Byte) As Byte
        If bytPrecision <= 9 Then Return 5
        If bytPrecision <= 19 Then Return 9
        If bytPrecision <= 28 Then Return 13
        Return 17
    End Function

    Public Shared Function ToText(ByVal objValue As Object) As String
        If TypeOf objValue Is DateTime Then Return DirectCast(objValue, DateTime).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
        If TypeOf objValue Is Guid Then Return DirectCast(objValue, Guid).ToString("D").ToUpperInvariant()
        Return Convert.ToString(objValue, CultureInfo.InvariantCulture)
    End Function

End Class
